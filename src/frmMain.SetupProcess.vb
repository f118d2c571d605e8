' Builds the setup wizard's component-check list and its install progress list inside the main
' form, both from XML node lists, and drives the step-by-step install behind them.
' SetListViewStep4 and SetListViewStep5 fill the lists. StartSetup or StartComponentSetup records
' the start time, resets a progress bar and enables timSetupStart. StartSetupProcess or
' StartComponentSetupProcess then refreshes the screen, ends the run on failure or completion, or
' starts StepProcess on a background thread. StepProcess adds a status row to lvwDummy, invokes
' the step method named in strStepName, marks the row from the shared flags blnSuccess, blnSkip
' and blnRebootStop, and advances intCurrentProcess; the refresh methods copy lvwDummy rows onto
' the visible list by index.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml
Imports ExButton
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    '''リストビュー書き込み　Step4　コンポーネント画面
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetListViewStep4(ByRef blnManualInstall As Boolean) As Boolean
        ' Rebuilds lvwComponent and returns True only when every shown row passes
        ' TargetValueCheck, so an empty or fully filtered list also returns True. blnManualInstall
        ' is only ever set to True here, when no shown row needs an install this screen can do, so
        ' the caller must pass False in. On any exception the Catch shows a message and closes the
        ' form, and the function then returns False, the Boolean default.
        Dim blnCheckOSParameter As Boolean
        Dim blnCheckArchParameter As Boolean
        Try

            ' Starts True and is flipped to False by any failing shown row; it also chooses
            ' between ResultMessage and NGResultMessage at the end.
            Dim blnPcComResult As Boolean
            '初期処理
            blnPcComResult = True
            ' PC、コンポーネントインストールは成功しているという前提でこの関数を実行する

            Dim strArchParameter() As String
            Dim strOsParameter() As String

            '既存のアイテムを消去
            lvwComponent.Items.Clear()

            'テーブル構成用番号
            Dim intNo As Integer = 1

            ' Set only by a failing row outside the CheckOnly case below, so it stays False when
            ' every shown row passes and blnManualInstall then becomes True as well.
            Dim InstallTargetExist As Boolean = False
            'インストール先が存在するか(OSバージョンアップで消すツールは飛ばす)

            'メッセージ構成用変数
            Dim strClassName As String
            Dim strMethodName As String

            Dim strCurrentArchitecture As String

            ' Each child of ListView except comment nodes is one candidate row, kept in XML order;
            ' a missing ListView node throws and ends in the Catch.
            For Each node_each As XmlNode In XmlNode_Step4.SelectSingleNode("ListView")
                If node_each.Name = "#comment" Then
                    '" "コメントアウトの場合
                    Continue For
                End If
                ' These five attributes are read without a null check, so every ListView item must
                ' carry all of them.
                Dim strType As String = node_each.Attributes("Type").Value
                Dim strName As String = node_each.Attributes("Name").Value
                Dim strTargetValue As String = node_each.Attributes("TargetValue").Value
                Dim strTargetCategory As String = node_each.Attributes("TargetCategory").Value
                Dim strExcCategory As String = node_each.Attributes("ExcCategory").Value

                strClassName = ""
                If Not IsNothing(node_each.Attributes("ClassName")) Then
                    strClassName = node_each.Attributes("ClassName").Value
                End If
                strMethodName = ""
                If Not IsNothing(node_each.Attributes("MethodName")) Then
                    strMethodName = node_each.Attributes("MethodName").Value
                End If
                ' クラス名、メソッド名がない場合は、""をセットする


                '対象外の可能性もあり
                blnCheckOSParameter = False
                blnCheckArchParameter = False

                ' Every item needs a Condition child with Architecture and OS attributes, each a
                ' semicolon list; for example "x86;x64" splits into two entries matched against
                ' the current value.
                Dim node_Condition As XmlNode = node_each.SelectSingleNode("Condition")
                '条件分岐

                strArchParameter = node_Condition.Attributes("Architecture").Value.Split(";")
                strCurrentArchitecture = clsPs.GetArchitecture()
                blnCheckArchParameter = CheckAddListViewArchitectureItem(strArchParameter, strCurrentArchitecture)

                strOsParameter = node_Condition.Attributes("OS").Value.Split(";")
                ' The OS match uses both the version name and the service pack version held in
                ' clsGlobal.
                blnCheckOSParameter = CheckAddListViewOsItem(strOsParameter, clsGlobal.MyOsVersionName, clsGlobal.MyServicePackVersion)

                ' Only rows whose Architecture and OS conditions both match are shown, and intNo
                ' counts only the shown rows.
                If blnCheckArchParameter And blnCheckOSParameter Then
                    Dim strRefValue As String = ""
                    Dim objColor As Color = Color.Red
                    Dim strAdditionalText As String = ""
                    Dim strMessage As String
                    ' True marks the row blue as already in place; False marks it red and makes
                    ' the whole screen report failure.
                    If TargetValueCheck(strType, strTargetValue, strTargetCategory, strClassName, strMethodName, strRefValue, Nothing) Then
                        'レジストリからターゲットのバージョン取得 成功時（成功＝設定済み）
                        strMessage = "設定済"
                        objColor = Color.Blue
                        strAdditionalText = "インストール済み"
                    Else
                        'レジストリからターゲットのバージョン取得 失敗時（失敗＝設定がない＝インストールが必要）
                        strMessage = "未設定"
                        blnPcComResult = False
                        objColor = Color.Red
                        ' When the 6.2 version check returns False and ExcCategory is CheckOnly,
                        ' the row asks for a manual install and does not set InstallTargetExist,
                        ' because this screen cannot install it.
                        If clsPs.CheckAboveOsVersion_SystemManagement(6, 2) = False And strExcCategory = "CheckOnly" Then
                            ' ない場合でチェックのみの場合で8.1を使っている場合
                            strAdditionalText = "手動インストールしたうえで、再度実行してください"
                        Else
                            ' ない場合で8.1を使っていない場合
                            strAdditionalText = "インストールが必要です"
                            InstallTargetExist = True
                        End If
                    End If
                    Dim objNotActiveColor As Color = Color.White
                    Dim item As New ListViewItem(strMessage)
                    item.ForeColor = objColor
                    ' With UseItemStyleForSubItems False each subitem keeps the color and font
                    ' given in its own Add call instead of the item's style.
                    item.UseItemStyleForSubItems = False

                    Dim objFont As New Font("MS UI Gothic", 9, FontStyle.Regular)

                    ' Layout is status text, No, name, extra text and three blank columns, seven
                    ' in all, matching the six subitems StepProcess adds to its dummy row so the
                    ' refresh copy lines up by index.
                    item.SubItems.Add(intNo.ToString(), objColor, objNotActiveColor, objFont) 'No
                    item.SubItems.Add(strName, objColor, objNotActiveColor, objFont) '名称
                    item.SubItems.Add(strAdditionalText, objColor, objNotActiveColor, objFont) 'その他
                    item.SubItems.Add("", objColor, objNotActiveColor, objFont)
                    item.SubItems.Add("", objColor, objNotActiveColor, objFont)
                    item.SubItems.Add("", objColor, objNotActiveColor, objFont)
                    'ListViewに1行追加
                    lvwComponent.Items.Add(item)
                    '番号カウントアップ
                    intNo = intNo + 1
                End If
            Next

            ' Example: two shown rows, one passing and one failing with ExcCategory CheckOnly
            ' under the 6.2 check, leave InstallTargetExist False, so blnManualInstall becomes
            ' True while the function returns False.
            If InstallTargetExist = False Then
                ' 画面に表示されているコンポーネントのいずれもインストールが必要でない場合
                blnManualInstall = True
            End If


            lblPcComResult.Visible = True
            'インストールステータスラベルを表示
            If blnPcComResult Then
                '成功の場合
                lblComponentResult.Text = clsPs.ReplaceVariable(XmlNode_Step4.SelectSingleNode("ResultMessage").InnerText, dictVariableList)
                clsPs.SetLabelFont(Me.lblComponentResult, 11, FontStyle.Bold, Color.Blue)
            Else
                '失敗の場合
                lblComponentResult.Text = clsPs.ReplaceVariable(XmlNode_Step4.SelectSingleNode("NGResultMessage").InnerText, dictVariableList)
                clsPs.SetLabelFont(Me.lblComponentResult, 11, FontStyle.Bold, Color.Red)
            End If

            '処理終了 

            Return (blnPcComResult)
        Catch ex As Exception
            ShowMessageForm("Step4コンポーネント画面の構成処理でエラーが発生しました。", "SetListViewStep4", "Warning", ex)
            blnChanged = False 'この時点では値は変わっていない
            Me.Close()
        End Try
    End Function

    ''' <summary>
    ''' 進捗画面用リストビュー構築
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetListViewStep5()
        '初期処理
        '既存のアイテムを消去
        lvwProgress.Items.Clear()
        ' One waiting row per Step5 item in XML order; StartSetupProcess later writes lvwDummy row
        ' i onto row i here, and StepN runs Number 1, 2, 3 in turn, so the XML order must follow
        ' the Number values.
        For Each node_each As XmlNode In XmlNode_Step5.SelectSingleNode("ListView")
            If node_each.Name = "#comment" Then
                '" "コメントアウトの場合
                Continue For
            End If
            ' 中項目として何かを突っ込む必要がある場合、当コマンドで対応
            Dim strNumber As String = node_each.Attributes("Number").Value
            ' Only Name goes through ReplaceVariable; Number is shown exactly as written in the
            ' XML.
            Dim strName As String = clsPs.ReplaceVariable(node_each.Attributes("Name").Value, dictVariableList)

            Dim objColor As Color = Color.Black
            ' Rows start as 待機 in black; columns 3 to 6 stay blank for the step result and the
            ' start time, end time and elapsed seconds that StepN writes.
            Dim item As New ListViewItem("待機")
            item.ForeColor = objColor
            item.UseItemStyleForSubItems = False

            Dim objFont As New Font("MS UI Gothic", 9, FontStyle.Regular)

            '' Step番号表示記入より
            item.SubItems.Add(strNumber, objColor, Color.White, objFont)
            item.SubItems.Add(strName, objColor, Color.White, objFont)

            '' 目標バージョン、結果
            item.SubItems.Add("", objColor, Color.White, objFont)
            '' 各パッケージに対す処理結果
            item.SubItems.Add("", objColor, Color.White, objFont)
            item.SubItems.Add("", objColor, Color.White, objFont)
            item.SubItems.Add("", objColor, Color.White, objFont)

            'ListViewに1行追加
            lvwProgress.Items.Add(item)
        Next

    End Sub


    ''' <summary>
    '''セットアップ開始時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartSetup()
        '処理開始日時
        dateStartDateTime = Date.Now
        '前処理
        cmdStart.Enabled = False

        ' Refresh paints the disabled start button before the run begins.
        Refresh()
        Focus()

        '進捗設定（最初はからっぽ）
        PgbProgress.Minimum = 0
        ' One bar unit per progress row; StartSetupProcess assigns intCurrentProcess to Value, so
        ' the counter must stay between 0 and this count or the setter throws and the Catch closes
        ' the form.
        PgbProgress.Maximum = lvwProgress.Items.Count
        PgbProgress.Value = 0
        '実行時間ラベル
        lblTotalTime.Text = ""
        '開始時刻指定
        timSetupStart.Enabled = True
        ' This timer is shared with the component run and is switched off by StartSetupProcess and
        ' StartComponentSetupProcess when a run ends.
        timSetupStart.Interval = 500
    End Sub

    ''' <summary>
    '''セットアップ開始時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartComponentSetup()
        '処理開始日時
        dateStartDateTime = Date.Now

        '前処理
        cmdStartComponent.Enabled = False
        ' cmdPrevious is also disabled during the component run; StartComponentSetupProcess
        ' enables it again on success.
        cmdPrevious.Enabled = False
        Refresh()
        Focus()

        '進捗設定（最初はからっぽ）
        PgbProgressComponent.Minimum = 0
        ' Same range rule as the setup bar, counted over lvwComponent rows.
        PgbProgressComponent.Maximum = lvwComponent.Items.Count
        PgbProgressComponent.Value = 0
        '実行時間ラベル
        lblTotalTimeComponent.Text = ""
        '開始時刻指定
        timSetupStart.Enabled = True
        timSetupStart.Interval = 500
    End Sub


    ''' <summary>
    '''セットアップ開始時の処理チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartSetupProcess()
        ' The failure check comes before the completion check, so a run whose last step failed or
        ' asked for a reboot is reported as a failure even when intCurrentProcess has reached
        ' intProcessCount.
        Dim objThread As Thread
        Try
            '時間表示
            Dim tsElapseTime As TimeSpan = Date.Now - dateStartDateTime
            ' Format ###### shows whole seconds rounded with no decimals, e.g. 12.6 becomes "13";
            ' a value that rounds to 0 prints as an empty string.
            lblTotalTime.Text = "実行時間 : " & tsElapseTime.TotalSeconds.ToString("######") & "秒"

            '各行（item)ごとにフォントカラーを変更する
            If lvwDummy.Items.Count > 0 Then
                ' Row i of lvwDummy is the status row StepProcess made for the i-th step, so
                ' lvwProgress must have at least as many rows as lvwDummy.
                For intLoopNum As Integer = 0 To lvwDummy.Items.Count - 1
                    'リストアイテムに1行追加
                    lvwProgress.Items(intLoopNum).Text = lvwDummy.Items(intLoopNum).Text
                    lvwProgress.Items(intLoopNum).BackColor = lvwDummy.Items(intLoopNum).BackColor
                    lvwProgress.Items(intLoopNum).ForeColor = lvwDummy.Items(intLoopNum).ForeColor
                    '各SubItem印字
                    For intSubItemNum As Integer = 0 To lvwDummy.Items(intLoopNum).SubItems.Count - 1
                        lvwProgress.Items(intLoopNum).SubItems(intSubItemNum).BackColor = lvwDummy.Items(intLoopNum).BackColor
                        lvwProgress.Items(intLoopNum).SubItems(intSubItemNum).ForeColor = lvwDummy.Items(intLoopNum).ForeColor
                        ' Subitems 1 and 2 keep the number and name written by SetListViewStep5,
                        ' since the dummy row leaves them blank; their colors are still copied.
                        If intSubItemNum >= 1 And intSubItemNum <= 2 Then
                            Continue For
                        Else
                            lvwProgress.Items(intLoopNum).SubItems(intSubItemNum).Text = lvwDummy.Items(intLoopNum).SubItems(intSubItemNum).Text
                        End If
                    Next
                Next
            End If
            '進捗
            PgbProgress.Value = intCurrentProcess
            Refresh()
            Focus()

            '終了処理チェック
            If blnAllSetupSuccess = False Then
                '失敗終了
                timSetupStart.Enabled = False

                ' StepProcess clears blnAllSetupSuccess when a step asks for a reboot, so a reboot
                ' arrives through this failure branch and closes the form instead of showing an
                ' error.
                If blnRebootStop Then
                    clsFm.MessageShowInfo("コンピュータの再起動が必要です。セットアップガイドは終了します。" & vbCrLf &
                                                     "PCを再起動して、再度セットアップツールを開始してください。", "再起動")
                    cmdOutputLog.Enabled = True
                    Me.Close()
                    Exit Sub
                End If
                lblErrorMessage.Visible = True
                cmdCancel.Enabled = True

                ' strSetupErrNumber and strSetupErrMessage hold what the failing step left;
                ' CompErrMsg then adds a second dialog for a few known numbers.
                clsFm.MessageShowError("セットアップの途中でエラーが発生しました。" & vbCrLf &
                                       "【エラー番号 " & strSetupErrNumber & "】" & vbCrLf &
                                        clsPs.ReplaceVariable(strSetupErrMessage, dictVariableList), "セットアップ 失敗")
                CompErrMsg(strSetupErrNumber)
                PgbProgress.Visible = False
                lblTotalTime.Visible = False
                cmdOutputLog.Enabled = True


                Exit Sub
            End If

            '終了処理チェック
            If intCurrentProcess >= intProcessCount Then
                '正常終了
                'タイマーを無効に
                timSetupStart.Enabled = False
                ' blnSetupComplete is set before cmdNext is clicked in code to open the next
                ' screen.
                blnSetupComplete = True
                cmdNext.Enabled = True
                cmdCancel.Enabled = True
                cmdOutputLog.Enabled = True
                PgbProgress.Visible = False
                lblTotalTime.Visible = False

                clsFm.MessageShowInfo("セットアップが正常に完了しました。", "セットアップ 完了")

                ' 次の画面へ移行する
                cmdNext.PerformClick()
                ' ディレクトリをごっそり削除するか決定
                If blnVersionUp Then
                    ' On a version-up run only, a shortcut is made by a method of a custom DLL
                    ' named under Root/Shortcut in the settings XML.
                    Dim xmlNode_Shortcut As XmlNode = docSettingXml.SelectSingleNode("Root/Shortcut")
                    If xmlNode_Shortcut IsNot Nothing Then
                        Dim strDllName = xmlNode_Shortcut.Attributes("DllName").Value
                        ' The type name is namespace plus DllName: with DllName "Setup" and a
                        ' loaded file named "Custom.dll" the instance is "Custom.Setup"; an
                        ' unknown key in dictCustomDllList throws and ends in the Catch.
                        Dim asm As Assembly = dictCustomDllList(strDllName).Asm
                        Dim strNameSpace As String = dictCustomDllList(strDllName).Name.Replace(".dll", "")
                        Dim classInstance = asm.CreateInstance(strNameSpace + "." + strDllName)
                        ' The method named by CreateShortcutMethod receives strInstallPath as its
                        ' only argument.
                        Dim strShortcutMethod As String = xmlNode_Shortcut.Attributes("CreateShortcutMethod").Value
                        Dim t As Type = classInstance.GetType()
                        Dim objMethod As MethodInfo = t.GetMethod(strShortcutMethod)
                        '' ショートカットの作成はエラーハンドラーは用意しない値に変更
                        Dim errMsg As Exception = objMethod.Invoke(classInstance, New Object() {strInstallPath})
                    End If
                End If

                Exit Sub

            End If


            'While文で無限ループに入ろうとした場合、Trueのままならスルーする(ダブルクリックしたとき等）
            '処理中は次の処理を開始しない
            If blnProcessing Then Exit Sub

            '次の処理の開始準備
            strStepName = "StepN"

            ' strStepName tells StepProcess which method to call; as a background thread it does
            ' not keep the process alive once the form closes.
            objThread = New Thread(AddressOf StepProcess)
            objThread.IsBackground = True
            objThread.Start()

        Catch ex As Exception
            ShowMessageForm("セットアップ開始処理でエラーが発生しました。", "StartSetupProcess", "Warning", ex)
            Me.Close()
        End Try

    End Sub


    ''' <summary>
    '''セットアップ開始時の処理チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartComponentSetupProcess()


        ' Same cycle as StartSetupProcess for the component screen, using lvwComponent, its own
        ' bar and label and the step name StepC, and on success it re-checks the components
        ' instead of moving on.
        Dim objThread As Thread
        Try
            '時間表示
            Dim tsElapseTime As TimeSpan = Date.Now - dateStartDateTime
            lblTotalTimeComponent.Text = "実行時間 : " & tsElapseTime.TotalSeconds.ToString("######") & "秒"


            '各行（item)ごとにフォントカラーを変更する
            If lvwDummy.Items.Count > 0 Then
                ' The lvwComponent layout from SetListViewStep4 has the same seven columns, so
                ' rows and subitems are copied by index as on the progress screen.
                For intLoopNum As Integer = 0 To lvwDummy.Items.Count - 1
                    'リストアイテムに1行追加
                    lvwComponent.Items(intLoopNum).Text = lvwDummy.Items(intLoopNum).Text
                    lvwComponent.Items(intLoopNum).BackColor = lvwDummy.Items(intLoopNum).BackColor
                    lvwComponent.Items(intLoopNum).ForeColor = lvwDummy.Items(intLoopNum).ForeColor
                    '各SubItem印字
                    For intSubItemNum As Integer = 0 To lvwDummy.Items(intLoopNum).SubItems.Count - 1
                        lvwComponent.Items(intLoopNum).SubItems(intSubItemNum).BackColor = lvwDummy.Items(intLoopNum).BackColor
                        lvwComponent.Items(intLoopNum).SubItems(intSubItemNum).ForeColor = lvwDummy.Items(intLoopNum).ForeColor
                        If intSubItemNum >= 1 And intSubItemNum <= 2 Then
                            Continue For
                        Else
                            lvwComponent.Items(intLoopNum).SubItems(intSubItemNum).Text = lvwDummy.Items(intLoopNum).SubItems(intSubItemNum).Text
                        End If
                    Next
                Next
            End If
            '進捗
            PgbProgressComponent.Value = intCurrentProcess
            Refresh()
            Focus()

            '終了処理チェック
            If blnAllSetupSuccess = False Then
                '失敗終了
                timSetupStart.Enabled = False
                If blnRebootStop Then
                    clsFm.MessageShowInfo("コンピュータの再起動が必要です。セットアップガイドは終了します。" & vbCrLf &
                                                     "PCを再起動して、、再度セットアップを開始してください。", "再起動")
                    cmdOutputLog.Enabled = True
                    Me.Close()
                    Exit Sub
                End If

                lblErrorMessage.Visible = True
                cmdCancel.Enabled = True
                clsFm.MessageShowError("セットアップの途中でエラーが発生しました。" & vbCrLf &
                                       "【エラー番号 " & strSetupErrNumber & "】" & vbCrLf &
                                        clsPs.ReplaceVariable(strSetupErrMessage, dictVariableList), "セットアップ 失敗")
                CompErrMsg(strSetupErrNumber)
                PgbProgressComponent.Visible = False
                lblTotalTimeComponent.Visible = False
                cmdOutputLog.Enabled = True
                Exit Sub
            End If

            '終了処理チェック
            If intCurrentProcess >= intProcessCount Then
                '正常終了
                'タイマーを無効に
                timSetupStart.Enabled = False
                blnSetupComplete = True
                cmdPrevious.Enabled = True
                cmdCancel.Enabled = True
                clsFm.MessageShowInfo("コンポーネントのインストールが正常に完了しました。", "セットアップ 完了")
                ' Must start False, because SetListViewStep4 only ever sets it to True.
                Dim blnManualInstall As Boolean = False
                ' The list is rebuilt and re-checked after the install; if any shown row still
                ' fails, cmdStartComponent is offered again only when some failing row can be
                ' installed here. Example: one row still missing with ExcCategory CheckOnly under
                ' the 6.2 check leaves blnManualInstall True, so both buttons stay disabled.
                If Not SetListViewStep4(blnManualInstall) Then
                    '' セットアップが全て失敗の場合
                    cmdNext.Enabled = False
                    If Not blnManualInstall Then
                        cmdStartComponent.Enabled = True
                    Else
                        cmdStartComponent.Enabled = False
                    End If
                Else
                    ' 全てのセットアップが成功の場合
                    cmdNext.Enabled = True
                    cmdStartComponent.Enabled = False
                End If

                PgbProgressComponent.Visible = False
                lblTotalTimeComponent.Visible = False
                cmdOutputLog.Enabled = True
                Exit Sub

            End If


            'While文で無限ループに入ろうとした場合、Trueのままならスルーする(ダブルクリックしたとき等）
            '処理中は次の処理を開始しない
            If blnProcessing Then Exit Sub

            '次の処理の開始準備
            strStepName = "StepC"

            objThread = New Thread(AddressOf StepProcess)
            objThread.IsBackground = True
            objThread.Start()

        Catch ex As Exception
            ShowMessageForm("コンポーネントのインストール開始処理でエラーが発生しました。", "StartComponentSetupProcess", "Warning", ex)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' exe実行の場合に、エラーコードにおいて追加のメッセージを表示する
    ''' </summary>
    ''' <param name="lsErrNumber"></param>
    ''' <remarks></remarks>
    Private Sub CompErrMsg(lsErrNumber As String)
        ' Codes are compared as exact strings, sign included, against strSetupErrNumber; other
        ' codes show nothing, and any exception here is discarded so the failure report continues.
        Try
            Select Case lsErrNumber
                Case "5100"
                    '15	.netFrameWork4 ClientProfileがすでにインストールされている場合
                    clsFm.MessageShowError("Windows7において.netFrameWork4のClientProfileが既にインストールされているため.netFrameWork4のFullパッケージをインストールできません。一度、現在インストールされている.netFrameWork4をアンインストールしてください。", "セットアップ 失敗")
                Case "-2067922335"
                    '16	.netFrameWork4　をインストールする際にエラーの場合
                    clsFm.MessageShowError("Windows7における.netFrameWork4 がSQLServer2014で要求している条件を満足していない可能性があります。一度、現在インストールされている.netFrameWork4をアンインストールしてください。", "セットアップ 失敗")
                Case "-2067529676"
                    '17	SQLServer2014Expressインストール時
                    clsFm.MessageShowError("SQLServer2014Expressのインストール時に予期せぬ例外が発生しました。手動によるSQLServer2014Expressのインストールが必要な可能性があります。詳細はインストールマニュアルをご参照ください。", "セットアップ 失敗")
                Case "-2068052700"
                    '18	SQLServer2014Expressインストール失敗の場合
                    clsFm.MessageShowError("SQLServer2014Expressのインストール時に予期せぬ例外が発生しました。SQLBrowserの起動に失敗している可能性があります。一度、現在インストールされているSQLServerのプログラム類全てをアンインストール後に実行すると解決する可能性があります。", "セットアップ 失敗")
                Case Else
            End Select
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    '''セットアップのステップ処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StepProcess()
        ' Runs on the worker thread; blnProcessing is set first so a refresh during the step
        ' starts no second thread.
        Try
            'ダブルクリックイベント抑止
            blnProcessing = True

            '画面をリフレッシュするために次の処理予定項目を表示
            Dim item As ListViewItem = New ListViewItem

            ' 排他制御用に一度ダミーに入れる
            lvwDummy.Items.Add(item)

            ' Six subitems plus the item text give the seven columns of the visible lists, which
            ' the step method fills by index 3 to 6.
            item.SubItems.Add(New ListViewItem.ListViewSubItem)
            item.SubItems.Add(New ListViewItem.ListViewSubItem)
            item.SubItems.Add(New ListViewItem.ListViewSubItem)
            item.SubItems.Add(New ListViewItem.ListViewSubItem)
            item.SubItems.Add(New ListViewItem.ListViewSubItem)
            item.SubItems.Add(New ListViewItem.ListViewSubItem)
            item.BackColor = Color.LightGoldenrodYellow   '件名の背色
            item.ForeColor = Color.DarkGreen              '件名の色
            '一旦行状態を変更
            item.Text = "実行中"


            '次の処理メソッドを実行する
            If strStepName <> "" Then
                ' The method is found by the name in strStepName and called with the row and the
                ' current counter; StepN has no access modifier and is therefore Public, and
                ' renaming it breaks this lookup by string.
                Dim objType As Type = Me.GetType()
                objType.InvokeMember(strStepName,
                                BindingFlags.InvokeMethod,
                                Nothing,
                                Me, New Object() {item, intCurrentProcess})
            End If

            ' The outcome comes from flags the step method leaves. Example: blnSuccess True,
            ' blnSkip False and blnRebootStop True mark the row 再起動 and clear blnAllSetupSuccess,
            ' so the next refresh ends the run.
            If blnSuccess = True Then
                If blnSkip = True Then
                    item.BackColor = Color.FromKnownColor(KnownColor.Window)
                    item.ForeColor = Color.FromKnownColor(KnownColor.DarkGreen)
                    item.Text = "スキップ"
                Else
                    If blnRebootStop Then
                        item.BackColor = Color.FromKnownColor(KnownColor.Window)
                        item.ForeColor = Color.FromKnownColor(KnownColor.DarkOrange)
                        item.Text = "再起動"
                        blnAllSetupSuccess = False
                    Else
                        item.BackColor = Color.FromKnownColor(KnownColor.Window)
                        item.ForeColor = Color.FromKnownColor(KnownColor.Blue)
                        item.Text = "成功"
                    End If

                End If
                strStep5_Result = "Success"
                ' Reset after a success so the next StepN starts without a skip carried over;
                ' StepN only ever sets it to True.
                blnSkip = False
            Else
                item.BackColor = Color.FromKnownColor(KnownColor.Window)
                item.ForeColor = Color.FromKnownColor(KnownColor.Red)
                item.Text = "失敗"
                ' Nothing in these methods sets blnAllSetupSuccess back to True, so one failure
                ' ends the run at the next refresh.
                blnAllSetupSuccess = False
                strStep5_Result = "Error"
            End If
            ' The tick compares this counter with intProcessCount to detect completion, and StepN
            ' uses it to pick the next XML item. The step methods leave blnProcessing set, so the
            ' tick starts no next step before this count.
            intCurrentProcess = intCurrentProcess + 1

            '実行中フラグを落とす
            blnProcessing = False
        Catch ex As Exception
            ShowMessageForm("セットアップ処理でエラーが発生しました。", "StepProcess", "Warning", ex)
            ' Environment.Exit ends the whole process with exit code 0, not only the form, after
            ' the message is shown.
            System.Environment.Exit(0)
        End Try
    End Sub


    ''' <summary>
    ''' Runs one install step for the counter from StepProcess: finds the XML item, decides whether
    ''' to skip it, runs StepExecution and writes the result into columns 3 to 6 of the row.
    ''' </summary>
    Sub StepN(Item As ListViewItem, ProcessNumber As Integer)
        ' XML Number values start at 1 while the counter starts at 0, e.g. ProcessNumber 0 selects
        ' Item[@Number='1']; a missing item throws, and StepProcess then exits the process.
        Dim intNumber As Integer = ProcessNumber + 1
        Dim xmlItem As XmlNode

        '該当連番のXmlNodeを探してえる
        xmlItem = XmlNode_Step5.SelectSingleNode("ListView/Item[@Number='" & intNumber.ToString & "']")
        '" アップグレードのみ、インストール対象外とするか
        Dim blnVersionUpSkip As Boolean = Boolean.Parse(xmlItem.Attributes("VersionUpSkip").Value)
        ' VersionUpSkip above goes through Boolean.Parse, so it must read True or False in any
        ' letter case or the step throws.
        Dim strType As String = xmlItem.Attributes("Type").Value

        'バージョンアップ用
        Dim blnInstallExist As Boolean = False
        Dim blnSkipInstall As Boolean
        blnSkipInstall = CheckSystemInstalled(xmlItem, blnInstallExist)
        ' Decision order: Custom items always run; otherwise blnInstallExist skips the item;
        ' otherwise an installed version is upgraded on a version-up run unless VersionUpSkip is
        ' True, and skipped in every other case. With neither flag set, the item falls through as
        ' a clean install with blnSkip still False.
        If strType = "Custom" Then
            Item.SubItems(3).Text = "実行対象"
            Item.SubItems(4).Text = "-"
            Item.SubItems(5).Text = "-"
            Item.SubItems(6).Text = "-"
        ElseIf blnInstallExist Then
            '既存の場合
            Item.SubItems(3).Text = "インストール対象外"
            Item.SubItems(4).Text = "-"
            Item.SubItems(5).Text = "-"
            Item.SubItems(6).Text = "-"
            ' blnSkip True keeps StepExecution from running below and makes StepProcess mark the
            ' row スキップ.
            blnSkip = True
        ElseIf blnSkipInstall Then
            'バージョンがインストールされている場合
            If Not blnVersionUpSkip And blnVersionUp Then
                'バージョンアップ対象の場合
                Item.SubItems(3).Text = "バージョンアップ"
                Item.SubItems(4).Text = "-"
                Item.SubItems(5).Text = "-"
                Item.SubItems(6).Text = "-"
            Else
                'すでに存在する場合
                Item.SubItems(3).Text = "インストール済み"
                Item.SubItems(4).Text = "-"
                Item.SubItems(5).Text = "-"
                Item.SubItems(6).Text = "-"
                blnSkip = True
                'なき場合はでクリーンインストールへ（下に通す)

            End If
        End If

        If blnSkip = False Then

            Dim blnRebootRequire As Boolean

            Dim dateStartTime As Date = Date.Now
            blnRebootRequire = False
            ' The outcome is read from blnSuccess and strSetupErrNumber right after this call.
            Call StepExecution(xmlItem, blnRebootRequire)

            ' Only blnSuccess True with strSetupErrNumber "Skip" or "0" counts as success; any
            ' other number, or blnSuccess False, takes the error branch.
            If blnSuccess = True And strSetupErrNumber = "Skip" Then
                Item.SubItems(3).Text = "実行対象外"
            ElseIf blnSuccess = True And strSetupErrNumber = "0" Then
                Item.SubItems(3).Text = "正常完了"
                'マスタ書き込みを行う
                If strType = "ProductMsi" Then
                    Dim xmlNodeSetMasterFile As XmlNode
                    xmlNodeSetMasterFile = XmlNode_Step5.SelectSingleNode("SetMasterFile")
                    If Not xmlNodeSetMasterFile Is Nothing Then
                        If xmlNodeSetMasterFile.InnerText <> "" Then

                            '変数の置き換えを記述
                            Try
                                ' SetMasterFile lists file names separated by ";": each is copied
                                ' from the application directory over the same name under
                                ' strInstallPath, then its .bak copy is removed. For example,
                                ' "a.ini;b.ini" copies two files, and File.Delete does not throw
                                ' when no .bak exists.
                                Dim strReplaceFileData() As String = xmlNodeSetMasterFile.InnerText.Split(";")
                                For Each setBackupItem As String In strReplaceFileData
                                    Dim strAppFilePath As String = clsDirectory.App_Directory & "\" & setBackupItem
                                    Dim strDestFilePath As String = strInstallPath & "\" & setBackupItem
                                    File.Copy(strAppFilePath, strDestFilePath, True)
                                    File.Delete(strDestFilePath + ".bak")
                                Next
                            Catch ex As Exception
                                ' A failure here shows a warning, but the row keeps 正常完了 and the
                                ' step still counts as a success.
                                ShowMessageForm("マスタファイルの配置処理でエラーが発生しました。", "StepN", "Warning", ex)
                            End Try
                        End If
                    End If
                End If

            Else
                Item.SubItems(3).Text = "エラー終了 (No." & strSetupErrNumber & ")" & clsPs.ReplaceVariable(strSetupErrMessage, dictVariableList)
                ' Disabling cmdNext keeps the wizard from advancing past a failed step.
                cmdNext.Enabled = False

                ' The error hook runs only on a fresh install and only when the item names
                ' ErrorProcessDllName. Its class is found the same way as the shortcut DLL, and
                ' its ErrorProcess method gets the product display name and the link name, which
                ' falls back to the display name when Root/LinkName is absent.
                If blnVersionUp = False Then
                    If xmlItem.Attributes("ErrorProcessDllName") IsNot Nothing AndAlso xmlItem.Attributes("ErrorProcessDllName").Value <> "" Then
                        Dim strErrorProcessDllName = xmlItem.Attributes("ErrorProcessDllName").Value
                        Dim asm As Assembly = dictCustomDllList(strErrorProcessDllName).Asm
                        Dim strNameSpace As String = dictCustomDllList(strErrorProcessDllName).Name.Replace(".dll", "")
                        Dim classInstance = asm.CreateInstance(strNameSpace + "." + strErrorProcessDllName)
                        Dim strProductName As String = docSettingXml.SelectSingleNode("Root/Registry/DisplayName").InnerText
                        Dim strLinkName As String = strProductName
                        If docSettingXml.SelectSingleNode("Root/LinkName") IsNot Nothing Then
                            strLinkName = docSettingXml.SelectSingleNode("Root/LinkName").InnerText
                        End If
                        Dim t As Type = classInstance.GetType()
                        Dim objMethod As MethodInfo = t.GetMethod("ErrorProcess")
                        '' セットアップのエラーを失わせないため、今回はセットアップエラーを無視して後処理が失敗した場合は
                        ' ユーザーを起こしてあげるという処理に仕込んだ
                        Dim errMsg As Exception = objMethod.Invoke(classInstance, New Object() {strProductName, strLinkName})
                        ' A returned Exception means the hook itself failed and is shown as a
                        ' warning without changing the step result.
                        If Not errMsg Is Nothing Then
                            ShowMessageForm("セットアップの後エラー処理でエラーが発生しました。", "ErrorProcess", "Warning", errMsg)
                        End If
                    End If
                End If
                'マスタロールバック処理を行う
                If strType = "ProductMsi" Then
                    ' On a failed ProductMsi step, each listed file under strInstallPath is
                    ' restored from its .bak copy when one exists, and the .bak is then removed.
                    Dim xmlNodeSetMasterFile As XmlNode
                    xmlNodeSetMasterFile = XmlNode_Step5.SelectSingleNode("SetMasterFile")
                    If Not xmlNodeSetMasterFile Is Nothing Then
                        If xmlNodeSetMasterFile.InnerText <> "" Then
                            '変数の置き換えを記述
                            Try
                                Dim strReplaceFileData() As String = xmlNodeSetMasterFile.InnerText.Split(";")
                                For Each setBackupItem As String In strReplaceFileData
                                    Dim strDestFilePath As String = strInstallPath & "\" & setBackupItem
                                    If File.Exists(strDestFilePath + ".bak") Then
                                        File.Copy(strDestFilePath + ".bak", strDestFilePath, True)
                                        File.Delete(strDestFilePath + ".bak")
                                    End If
                                Next
                            Catch ex As Exception
                                ShowMessageForm("マスタファイルのロールバック処理でエラーが発生しました。", "StepN", "Warning", ex)
                            End Try
                        End If
                    End If
                End If
            End If

            ' Columns 4 to 6 get the start time, end time and elapsed seconds for every executed
            ' step, replacing any "-" set above; skipped steps keep "-".
            Dim dateEndTime As Date = Date.Now
            Dim tsWorkingTime As TimeSpan = dateEndTime - dateStartTime
            Item.SubItems(4).Text = dateStartTime.ToString("yyyy/MM/dd HH:mm:ss")
            Item.SubItems(5).Text = dateEndTime.ToString("yyyy/MM/dd HH:mm:ss")
            Item.SubItems(6).Text = tsWorkingTime.TotalSeconds.ToString("######") & "秒"

            '再起動の必要がある場合はフラグ設定
            If blnRebootRequire Then
                ' Setting blnRebootStop makes StepProcess mark the row 再起動 and clear
                ' blnAllSetupSuccess, so the next refresh closes the form with a reboot message.
                blnRebootStop = True
            End If
        End If

    End Sub

End Class
