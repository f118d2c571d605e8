' Drives a step-by-step setup wizard from its form events. The step number in intSelectStepNumber
' is validated and advanced by Next, lowered by Previous, and read by the timer to choose between
' the component install process and the main setup process. The handlers share several flags.
' blnChanged makes closing ask for confirmation, blnSuccess makes closing demand an execution log,
' and blnRebootStop suppresses the question. Before any install run starts, SetInit must reset the
' run state, and after each Next ReVariableList rebuilds the path and instance variables. Most
' handlers catch unexpected errors by showing frmMessage, clearing blnChanged and closing the
' form.
Imports System.ComponentModel
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' フォーム　表示イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Defaults to False, so when Step1 has no CheckStartUpFramework35 child the .NET 3.5 check
        ' below is skipped. Boolean.Parse accepts only True or False text, ignoring case.
        Dim blnStartUpFramework35 As Boolean = False
        Dim NdStartUp As Xml.XmlNode

        'Framework3.5読み込み
        For Each NdStartUp In XmlNode_Step1.ChildNodes
            ' Each matching child overwrites the flag, so if there are several, the last one
            ' decides.
            If NdStartUp.LocalName = "CheckStartUpFramework35" Then
                blnStartUpFramework35 = Boolean.Parse(NdStartUp.InnerText)
            End If
        Next

        ' With the second group panel shown, the SQL path box is 170 high and the notice label
        ' sits at y=336. Otherwise the panel is docked to the bottom, the box shrinks to 120 and
        ' the label moves up to y=300.
        If Me.pnlグループ2.Visible = True Then
            Me.gpbSQLSetupPath.Size = New Size(621, 170)
            Me.lblAlreadyInstalled.Location = New Point(26, 336)
        Else
            Me.pnlグループ2.Dock = DockStyle.Bottom
            Me.gpbSQLSetupPath.Size = New Size(621, 120)
            Me.lblAlreadyInstalled.Location = New Point(26, 300)
        End If

        ' The check runs only when the setting asks for it and
        ' clsPs.CheckAboveOsVersion_SystemManagement(6, 2) returns True. AndAlso skips the OS call
        ' when the setting is False.
        If blnStartUpFramework35 AndAlso clsPs.CheckAboveOsVersion_SystemManagement(6, 2) Then
            Dim strProductName As String = ".Net Framework"
            Dim strProductVersion As String = "3.5"
            Dim strClassName As String = ""
            Dim strMethodName As String = ""
            Dim strResult As String = ""
            Dim strWarning As String = ""

            ' TargetValueCheck looks up the product name and version; a False result sends the
            ' user into the frmDriveSelector dialog.
            Dim blnShow As Boolean

            'アプリケーションインストール状態確認処理
            blnShow = TargetValueCheck(strProductName, strProductVersion, _
                                       "", strClassName, strMethodName, _
                                       strResult, strWarning)
            '.net3.5が未インストールなら
            If blnShow = False Then
                'Net3.5設定画面を表示
                Dim Dialog As New frmDriveSelector
                ' The dialog gets the ExitCode nodes of the '.Net Framework 3.5' item from the
                ' Step4 list, plus the shared settings document. Its result then replaces this
                ' form's blnSuccess, which the closing handler reads to decide whether a log must
                ' be written.
                Dialog.NdList = XmlNode_Step4.SelectNodes("ListView/Item[@Name='.Net Framework 3.5']/ExitCode")
                Dialog.docSettingXml = Me.docSettingXml
                Dialog.ShowDialog()
                Me.blnSuccess = Dialog.blnSuccess
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' explicitly here.
                Dialog.Dispose()
            End If

        End If

        'ドラッグを可能とする
        txtSQLSetupFilePath.AllowDrop = True
    End Sub

    ''' <summary>
    ''' フォーム　クロースイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' The flag is cleared on every close attempt. As a result, the log check below
            ' succeeds only if it is set to True during the programmatic log button click in this
            ' same call.
            blnErrorLogOutput = False

            '全てのステップに対してチェックで終了しようとしていないか
            If blnChanged = True And blnRebootStop = False _
                AndAlso blnSuccess = True Then
                ' The question is asked only after a step was advanced, with no reboot stop and no
                ' failure so far. Answering No cancels the close and leaves the wizard where it
                ' was.
                If clsFm.MessageShowQuestion("セットアップの途中ですが、終了してもよいですか？", "終了の確認") = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            '正常終了せずにフォームが閉じられようとしていないか
            If blnSuccess = False And blnErrorLogOutput = False Then
                ' Because the flag was cleared at the top of this handler, entering this branch
                ' depends only on blnSuccess being False. The user is warned and then the log
                ' button is clicked in code.
                clsFm.MessageShowWarning("処理の途中でエラーが発生しています。実行状況ログを出力してください。" & vbCrLf & _
                                        "ログファイル出力後、セットアップツールは終了します。", "実行状況ログの出力")
                '実行状況ログの作成処理へ遷移
                Me.cmdOutputLog.PerformClick()

                '実行状況ログ出力でのview実行していない
                If blnErrorLogOutput = False Then
                    'ツールを終了しない
                    e.Cancel = True
                    ' The log was not produced, so the form stays open until a log is written.
                    Exit Sub
                End If
            End If

            'Tempフォルダ削除処理
            If Directory.Exists(clsDirectory.Temp_Directory) = True Then
                ' The recursive delete runs only once closing is certain. It removes everything
                ' copied into the temp folder, including the .bat copies made by the component
                ' install menu.
                Directory.Delete(clsDirectory.Temp_Directory, True)
            End If

            'SQLフォルダ削除処理
            If Directory.Exists(clsDirectory.App_Directory & "\SQLEXPR_x86_JPN") = True Then
                ' The extracted SQL Server folder under the application directory is removed as
                ' well. Any failure in either delete goes to the Catch below.
                Directory.Delete(clsDirectory.App_Directory & "\SQLEXPR_x86_JPN", True)
            End If

        Catch ex As Exception '予期せぬエラーの場合
            ' The form is already closing, and e.Cancel is left False, so it closes after the
            ' message.
            ShowMessageForm("終了処理でエラーが発生しました。", "frmMain_FormClosing", _
                            "Warning", ex)
            ' Clearing blnChanged means any later close attempt skips the confirmation question.
            blnChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' [キャンセル]ボタン　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'フォーム閉じるイベントへ移行する
        Me.Close()
    End Sub

    ''' <summary>
    ''' [次へ]ボタン　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' Validation runs only when leaving step 2, because the step is compared before it is
        ' incremented. Each failed check warns the user and returns with the step unchanged.
        Try
            If intSelectStepNumber = 2 Then '選択されているStep番号が[処理を開始する(2)]なら
                '製品インストール場所の設定が未設定なら
                If clsFm.CheckEditTextBox(txtSetupPath) = False Then
                    clsFm.MessageShowWarning(strProduct_Name & "のインストール先が設定されていません。" & vbCrLf & _
                                             "選択してください。", "インストール先の確認")
                    Exit Sub
                End If

                'SQLServerインストール場所の設定が未設定なら
                If gpbSQLSetupPath.Visible = True And _
                    rgbAutoInstall.Checked = True AndAlso _
                    clsFm.CheckEditTextBox(txtSQLSetupPath) = False Then
                    clsFm.MessageShowWarning("SQLServerのインストール先が設定されていません。" & vbCrLf & _
                                             "選択してください。", "インストール先の確認")
                    Exit Sub
                End If
                'ドライブレターのチェック
                '製品インストール場所の確認処理
                Dim strDeviceName As String = System.IO.Path.GetPathRoot(txtSetupPath.Text)
                If CheckInstallDrive(strDeviceName, strProduct_Name) = False Then
                    Exit Sub
                End If

                'SQLServerインストール場所の確認処理
                If gpbSQLSetupPath.Visible = True And _
                    rgbAutoInstall.Checked = True And _
                    gpbSQLSetupPath.Enabled = True Then
                    Dim strDeviceName_SQL As String = System.IO.Path.GetPathRoot(txtSQLSetupPath.Text)
                    If CheckInstallDrive(strDeviceName_SQL, "SQLServer") = False Then
                        Exit Sub
                    End If
                End If

                '書き込み権限の確認処理
                If CheckWriteTest(txtSetupPath.Text, strProduct_Name) = False Then
                    Exit Sub
                End If


                ' フォルダ名が格納されてなかったら付加する
                If blnVersionUp = False Then
                    If txtSetupPath.Text.IndexOf(strProduct_Name) = -1 Then
                        txtSetupPath.Text = txtSetupPath.Text & "\" & strProduct_Name

                        '上記で付加して作成されるフォルダがなければ作成
                        If Directory.Exists(txtSetupPath.Text) = False Then
                            Directory.CreateDirectory(txtSetupPath.Text)
                        End If
                    End If
                End If


                '書き込み権限の確認処理
                If gpbSQLSetupPath.Visible = True And _
                    rgbAutoInstall.Checked = True And _
                    gpbSQLSetupPath.Enabled = True Then
                    ' The SQL Server write test uses the same visible, auto-install and enabled
                    ' conditions as the SQL drive check.
                    If CheckWriteTest(txtSQLSetupPath.Text, "SQLServer") = False Then
                        Exit Sub
                    End If
                End If

                'SQLインスタンスが未選択なら
                If gpbSQLSetupPath.Visible = True And _
                    rgbSelectInstance.Checked = True AndAlso _
                    cmbInstance.SelectedValue = "" Then
                    clsFm.MessageShowWarning("SQLServerのインスタンスが未選択です。使用するインスタンスを選択してください。", _
                                             "警告")
                    Exit Sub
                End If

                'ライセンス設定が未設定なら
                If gpbLicense.Visible = True Then
                    ' The license is validated only while the license group is shown; the path
                    ' comes from cmdSelectLicensePath_Click.
                    If LicenseSettingCheck() = False Then
                        Exit Sub
                    End If
                End If


                'SQL設定の設定なら
                If txtSQLSetupFilePath.Visible = True And gpbSQLSetupPath.Enabled = True Then

                    'SQL設定の設定なら
                    '①未設定
                    If txtSQLSetupFilePath.Text = "" Then
                        clsFm.MessageShowWarning("MicrosoftSQLServerファイルの参照が未設定です。", "警告")
                        Exit Sub
                    End If

                    '②設定に設定したファイルが誤っていれば
                    If Path.GetExtension(txtSQLSetupFilePath.Text).ToLower <> ".ssi" Then
                        clsFm.MessageShowWarning("MicrosoftSQLServerファイルの参照に設定したファイルが誤っています。" & _
                                                 "「.ssi」の拡張子のファイルを設定してください。", "警告")
                        Exit Sub
                    End If
                End If
            End If

            '選択されているStep番号の増加処理
            intSelectStepNumber = intSelectStepNumber + 1
            blnChanged = True

            'パネル表示変更処理
            ChangePanelControl("Next")

            '置換変数再構築処理
            ReVariableList()

            ' Reaching step 2 here means the user came from step 1. In instance-selection mode the
            ' handler always returns at this point; when no instances exist, the wizard is also
            ' frozen.
            If intSelectStepNumber = 2 Then '選択されているStep番号が[処理を開始する(2)]なら
                'SQLSERVERの場合
                If gpbSQLSetupPath.Visible = True And _
                    rgbSelectInstance.Checked = True Then

                    'インスタンスが未選択
                    If Me.cmbInstance.Items.Count = 0 Then
                        '終了
                        Dim strMessageList As String
                        ' Same text appears in the warning box and in the on-form label, so the
                        ' reason stays visible after the box is closed.
                        strMessageList = "指定のSQLServerのインスタンスがありません。" & vbCrLf & _
                                         "指定のSQLServerのインスタンスをインストールしてから再度セットアップを開始してください。"

                        clsFm.MessageShowWarning(strMessageList, "警告")

                        Me.lblAlreadyInstalled.Text = strMessageList
                        Me.lblAlreadyInstalled.Visible = True

                        ' With Next and Previous both disabled the user can only leave. Clearing
                        ' blnChanged lets that close go through without the confirmation question.
                        Me.blnChanged = False
                        Me.cmdNext.Enabled = False
                        Me.cmdPrevious.Enabled = False
                    End If
                    Exit Sub
                End If
            End If

            ' Entering step 3 builds the install target list. On failure only Previous stays
            ' usable, and strStep3_Result records "Error".
            If intSelectStepNumber = 3 Then  '選択されているStep番号が[インストール対象の確認(3)]なら

                'インストール対象一覧設定処理
                If SetListViewStep3() = False Then
                    cmdNext.Enabled = False
                    cmdPrevious.Enabled = True
                    blnChanged = False
                    strStep3_Result = "Error"
                    Exit Sub
                Else
                    strStep3_Result = "Success"
                End If
                Exit Sub
            End If

            ' Entering step 4 builds the component list; strStep4_Result records the outcome as
            ' "Error" or "Success".
            If intSelectStepNumber = 4 Then  '選択されているStep番号が[インストール開始(4)]なら
                Dim blnManualInstall As Boolean = False

                ' SetListViewStep4 sets blnManualInstall by reference. On failure, False keeps the
                ' component install button enabled and True hides it. On success, Next opens and
                ' the install button is disabled.
                If SetListViewStep4(blnManualInstall) = False Then
                    cmdNext.Enabled = False
                    If blnManualInstall = False Then
                        cmdStartComponent.Enabled = True
                    Else
                        cmdStartComponent.Visible = False
                    End If
                    strStep4_Result = "Error"
                    Exit Sub
                Else
                    cmdNext.Enabled = True
                    cmdStartComponent.Enabled = False
                    strStep4_Result = "Success"
                End If
                Exit Sub
            End If

            ' Step 5 is the last step, so Next is switched off there.
            If intSelectStepNumber = 5 Then  '選択されているStep番号が[インストール完了(5)]なら
                Me.cmdNext.Enabled = False
            End If

        Catch ex As Exception '予期せぬエラーの場合
            ' Any unexpected error here closes the wizard. blnChanged is cleared first so no
            ' confirmation question is asked, but blnSuccess is left as it is.
            ShowMessageForm("[次へ]ボタンの処理でエラーが発生しました。", "cmdNext_Click", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' [戻る]ボタン　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        ' The step is lowered without any checks, and, unlike Next, the substitution variables are
        ' not rebuilt.
        Try
            '選択されているStep番号の減少処理
            intSelectStepNumber = intSelectStepNumber - 1

            'パネル表示変更処理
            ChangePanelControl("Previous")

        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("[戻る]ボタンの処理でエラーが発生しました。", "cmdPrevious_Click", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the main setup. It locks Cancel, Next and the log button, resets the run state with
    ''' SetInit, and sizes the progress display from Step5 settings. FrontProcess runs only for a
    ''' new install, BackupMasterFile always runs, and then StartSetup continues the work.
    ''' conDatabase starts as Nothing and is handed to FrontProcess. If it is not Nothing when the
    ''' handler ends, it is closed and disposed in Finally, whether the run succeeded, failed or
    ''' threw.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim conDatabase As SqlConnection = Nothing
        Try
            Me.lblErrorMessage.Visible = False

            '[キャンセル]ボタン、[次へ]ボタンの制御処理
            cmdCancel.Enabled = False
            cmdNext.Enabled = False
            cmdOutputLog.Enabled = False

            '変数の初期化処理
            SetInit()

            '進捗率状況、状況メッセージの表示制御処理
            PgbProgress.Visible = Boolean.Parse(XmlNode_Step5.SelectSingleNode("ProgressVisible").InnerText)
            ' SelectSingleNode returns Nothing for a missing ProgressVisible or TotalTimeVisible
            ' node. Reading InnerText then throws, which lands in the Catch and closes the form.
            lblTotalTime.Visible = Boolean.Parse(XmlNode_Step5.SelectSingleNode("TotalTimeVisible").InnerText)

            'インストール対象件数取得処理
            intProcessCount = lvwProgress.Items.Count

            '下記のセットアッププロセスの前半処理
            If blnVersionUp = False Then
                ' SetInit has just set blnSuccess to True, so after this failure the closing
                ' handler asks for a log only if the failing routine cleared blnSuccess.
                If FrontProcess(conDatabase) = False Then
                    blnChanged = False
                    Me.Close()
                    Exit Sub
                End If
            End If

            'バックアップ作成処理
            If BackupMasterFile() = False Then
                blnChanged = False
                Me.Close()
                Exit Sub
            End If

            'セットアップ処理開始
            StartSetup()

        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("[セットアップ開始ボタン]ボタンの処理でエラーが発生しました。", _
                            "cmdStart_Click", "Warning", ex)
            blnChanged = False
            Me.Close()
        Finally
            ' This runs on every exit path, including the Exit Sub branches above, because they
            ' are inside the Try.
            If conDatabase IsNot Nothing Then
                conDatabase.Close()
                conDatabase.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' コンポーネントインストールメニュー　表示イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmsComponentInstall_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsComponentInstall.Opening
        Try
            '選択中の行の文字色が青(インストール済)ならメニュー表示を抑止する
            ' lvwComponent_SelectedIndexChanged clears every selection, so the clicked row is read
            ' as the focused one; with no row clicked yet there is nothing to install.
            If Me.lvwComponent.FocusedItem Is Nothing OrElse Me.lvwComponent.FocusedItem.ForeColor = Color.Blue Then
                ' The selection handler clears every selection, which is why the focused row is
                ' used. A blue row is already installed, so the menu is suppressed for it.
                e.Cancel = True
            End If

        Catch ex As Exception  '予期せぬエラーの場合
            ShowMessageForm("メニュー表示の処理でエラーが発生しました。", _
                                                       "cmsComponentInstall_Opening", _
                                                       "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' コンポーネントインストールメニュー　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmsComponentInstall_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmsComponentInstall.ItemClicked

        Try

            Me.cmsComponentInstall.Visible = False

            ' Column 2 holds the component name.
            Dim strName As String = Me.lvwComponent.FocusedItem.SubItems(2).Text

            If clsFm.MessageShowQuestion(strName & " のインストールを開始します。よろしいですか？", _
                                         "インストール開始") = True Then

                ' And evaluates both sides, so the OS check runs for every component. Only ".Net
                ' Framework 3.5" on a matching OS goes through frmDriveSelector, whose result
                ' replaces blnSuccess.
                If clsPs.CheckAboveOsVersion_SystemManagement(6, 2) And strName = ".Net Framework 3.5" Then

                    Dim Dialog As New frmDriveSelector
                    Dialog.NdList = XmlNode_Step4.SelectNodes("ListView/Item[@Name='" & strName & "']/ExitCode")
                    Dialog.docSettingXml = Me.docSettingXml
                    Dialog.ShowDialog()
                    Me.blnSuccess = Dialog.blnSuccess
                    Dialog.Dispose()
                Else

                    ' The item's Id attribute names a file in the application folder. It is copied
                    ' into the temp folder with ".bat" added, overwriting any earlier copy; for
                    ' example, Id "Setup1" becomes "<Temp>\Setup1.bat".
                    Dim strFile As String = clsDirectory.App_Directory & "\" & XmlNode_Step4.SelectSingleNode("ListView/Item[@Name='" & strName & "']").Attributes("Id").Value

                    'コピー処理
                    Dim strTempFile As String
                    strTempFile = clsDirectory.Temp_Directory & "\" & XmlNode_Step4.SelectSingleNode("ListView/Item[@Name='" & strName & "']").Attributes("Id").Value & ".bat"
                    File.Copy(strFile, strTempFile, True)

                    'フラグ 
                    Dim blnResult As Boolean = False
                    Dim strErrMessage As String = ""
                    Dim strErrNumber As String = ""

                    Dim ndExitCodeList As Xml.XmlNodeList

                    ndExitCodeList = XmlNode_Step4.SelectNodes("ListView/Item[@Name='" & strName & "']/ExitCode")

                    ' The batch copy runs hidden and its ExitCode nodes are passed along.
                    ' blnResult, strErrMessage and strErrNumber are read after the call: True from
                    ' the call means completed, and blnResult True then means a reboot is needed.
                    If clsPs.CmdFileProcessStart(strTempFile, ProcessWindowStyle.Hidden, ndExitCodeList, blnResult, strErrMessage, strErrNumber) = True Then
                        clsFm.MessageShowInfo(strName & " のインストールが完了しました。", "正常完了")

                        If blnResult = True Then
                            clsFm.MessageShowInfo("コンピュータの再起動が必要です。" & _
                            "セットアップガイドは終了します。" & vbCrLf & _
                            "再起動後、再度セットアップを開始してください。", "再起動")
                            ' A reboot requirement ends the wizard here, and the closing handler
                            ' then runs its usual checks.
                            Me.Close()
                        End If
                    Else
                        '失敗なら
                        clsFm.MessageShowError(strName & " のインストールが失敗しました。" & vbCrLf & _
                                               "【エラー番号 " & strErrNumber & "】" & vbCrLf & clsPs.ReplaceVariable(strErrMessage, dictVariableList), _
                                               "失敗")
                    End If
                End If

                ' After any attempt the user confirmed, the Step 4 list is rebuilt to show the new
                ' state. Its return value and blnManualInstall are ignored here.
                Dim blnManualInstall As Boolean = False
                SetListViewStep4(blnManualInstall)

            End If

        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("メニュー表示のアイテムクリックの処理でエラーが発生しました。", _
                                                       "cmsComponentInstall_ItemClicked", _
                                                       "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' [フォルダ選択]ボタン　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSelectSetupPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectSetupPath.Click
        Try
            ' The browser starts at My Computer; cancelling it leaves the current path text
            ' unchanged.
            Dim FbdSetupPath As New System.Windows.Forms.FolderBrowserDialog

            'ダイアログのタイトルを指定する
            FbdSetupPath.Description = strProduct_Name & "のインストール先の場所を選択してください。"

            'デフォルトの選択状態(ルートフォルダ)を指定する
            FbdSetupPath.RootFolder = System.Environment.SpecialFolder.MyComputer

            '[新しいフォルダ]ボタンを表示する
            FbdSetupPath.ShowNewFolderButton = True

            'ダイアログを表示する
            If FbdSetupPath.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Only the raw selection is stored. The product folder name is appended later, in
                ' the Next handler.
                txtSetupPath.Text = FbdSetupPath.SelectedPath
            End If
            FbdSetupPath.Dispose()

        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("[フォルダ選択]ボタンの処理でエラーが発生しました。", "cmdSelectSetupPath_Click", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' [フォルダ選択]ボタン　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSelectSQLSetupPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectSQLSetupPath.Click
        Try
            Dim FbdSetupPath As New System.Windows.Forms.FolderBrowserDialog

            'ダイアログのタイトルを指定する
            FbdSetupPath.Description = "SQLSERVERのインストール先の場所を選択してください。"

            'デフォルトの選択状態(ルートフォルダ)を指定する
            FbdSetupPath.RootFolder = System.Environment.SpecialFolder.MyComputer

            '[新しいフォルダ]ボタンを表示する
            FbdSetupPath.ShowNewFolderButton = True

            'ダイアログを表示する
            If FbdSetupPath.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The SQL Server path is checked for drive and write access only when Next leaves
                ' step 2.
                txtSQLSetupPath.Text = FbdSetupPath.SelectedPath
            End If
            FbdSetupPath.Dispose()

        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("[フォルダ選択]ボタンの処理でエラーが発生しました。", "cmdSelectSQLSetupPath_Click", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' [ファイル変更]ボタン　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSelectLicensePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectLicensePath.Click
        Try
            Dim OfdLicense As New System.Windows.Forms.OpenFileDialog

            'はじめのファイル名を指定する
            OfdLicense.FileName = ""
            '「ファイルの種類」として表示する文字列を指定する
            OfdLicense.Filter = "ライセンスファイル(*.lns)|*.lns"
            '前回のフォルダを記憶するようにする
            OfdLicense.RestoreDirectory = True
            '複数選択を不可にする
            OfdLicense.Multiselect = False

            'ダイアログを表示する
            If OfdLicense.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The chosen .lns path is validated later by LicenseSettingCheck, when Next leaves
                ' step 2 with the license group shown.
                txtLicense.Text = OfdLicense.FileName
            End If

        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("[ファイル変更]ボタンの処理でエラーが発生しました。", "cmdSelectLicensePath_Click", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' タイマー　ティックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub timSetupStart_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timSetupStart.Tick
        Try
            ' Each tick dispatches by step: step 4 runs the component install process, and every
            ' other step runs the main setup process.
            If intSelectStepNumber = 4 Then
                'コンポーネントセットアッププロセス処理
                StartComponentSetupProcess()
            Else

                'セットアッププロセス処理
                StartSetupProcess()

            End If
        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("タイマーの処理でエラーが発生しました。", "timSetupStart_Tick", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' 実行対象一覧　列ドラッグイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lvwProgress_ColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles lvwProgress.ColumnWidthChanging
        Try

            '列幅の変更を許可しない
            If e.ColumnIndex <> 3 Then
                e.NewWidth = Me.lvwProgress.Columns(e.ColumnIndex).Width
                e.Cancel = True
            End If

        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("列幅の制御処理でエラーが発生しました。", "lvwProgress_ColumnWidthChanging", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' [インストール開始]ボタン　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdStartComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartComponent.Click
        ' Unlike the main start handler, this one leaves Next as it is and disables only Cancel
        ' and the log button.
        Try
            Me.lblErrorMessage.Visible = False

            '[キャンセル]ボタンの制御処理
            cmdCancel.Enabled = False
            cmdOutputLog.Enabled = False


            '変数の初期化処理
            SetInit()

            '進捗率状況、状況メッセージの表示制御処理
            PgbProgressComponent.Visible = Boolean.Parse(XmlNode_Step4.SelectSingleNode("ProgressVisible").InnerText)
            lblTotalTimeComponent.Visible = Boolean.Parse(XmlNode_Step4.SelectSingleNode("TotalTimeVisible").InnerText)


            'インストール対象件数取得処理
            intProcessCount = lvwComponent.Items.Count

            Dim i As Integer
            ' Column 2 holds the component name and column 0 its status text for every row.
            For i = 0 To lvwComponent.Items.Count - 1

                Dim strProductName As String = Me.lvwComponent.Items(i).SubItems(2).Text
                Dim strProductStatus As String = Me.lvwComponent.Items(i).SubItems(0).Text

                ' With And, all three conditions are evaluated. The dialog opens only for .NET 3.5
                ' on a matching OS, and is skipped when the status is already "設定済".
                If clsPs.CheckAboveOsVersion_SystemManagement(6, 2) And strProductName = ".Net Framework 3.5" And strProductStatus <> "設定済" Then

                    Dim Dialog As New frmDriveSelector
                    Dialog.NdList = XmlNode_Step4.SelectNodes("ListView/Item[@Name='" & strProductName & "']/ExitCode")
                    Dialog.docSettingXml = Me.docSettingXml
                    Dialog.ShowDialog()
                    Me.blnSuccess = Dialog.blnSuccess
                    Dialog.Dispose()

                    ' Records that the .NET 3.5 dialog was shown, whatever its outcome.
                    blnShow_net35 = True

                    If Me.blnSuccess = True Then
                        ' Only the local status entry is changed; the list view row keeps its old
                        ' text.
                        strProductStatus = "インストール済み"
                    End If
                End If

                ''インストール済み対象リストに追加
                Dim lvwItem() As String = {strProductName, strProductStatus}
                ' Keys are 1-based row numbers, so row 0 is stored under key 1. Because the table
                ' is new, the keys 1 to n never collide.
                Me.hasComponentList.Add(i + 1, lvwItem)

            Next i


            ' SetInit sets blnSuccess to True, and only the .NET dialog can turn it False here. In
            ' that case no component setup starts, the buttons disabled above are enabled again,
            ' and a later close demands a log.
            If blnSuccess = True Then
                'コンポーネントセットアップ処理開始
                StartComponentSetup()
            Else
                ' Cancel and the log button are handed back so the user can write the log that the
                ' closing handler will ask for.
                cmdCancel.Enabled = True
                cmdOutputLog.Enabled = True
            End If


        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("[インストール開始]ボタンの処理でエラーが発生しました。", "cmdStartComponent_Click", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub


    ''' <summary>
    ''' 実行対象一覧　列ドラッグイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lvwComponent_ColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles lvwComponent.ColumnWidthChanging
        Try

            '列幅の変更を許可しない
            If e.ColumnIndex <> 3 Then
                ' Same rule as the progress list: only column index 3 can be resized.
                e.NewWidth = Me.lvwComponent.Columns(e.ColumnIndex).Width
                e.Cancel = True
            End If

        Catch ex As Exception '予期せぬエラーの場合
            ShowMessageForm("列幅の制御処理でエラーが発生しました。", "lvwComponent_ColumnWidthChanging", _
                            "Warning", ex)
            blnChanged = False
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' CheckedChanged also fires when the button is unchecked. Acting only on Checked = True means
    ''' each new choice calls SQLServerPanelChange once, from the button that became checked. Errors
    ''' are swallowed.
    ''' </summary>
    Private Sub rgbAutoInstall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rgbAutoInstall.CheckedChanged
        Try
            If rgbAutoInstall.Checked = True Then
                'SQL選択時の画面表示制御処理
                SQLServerPanelChange()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the automatic-install handler for "select existing instance" mode; errors are
    ''' swallowed.
    ''' </summary>
    Private Sub rgbSelectInstance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rgbSelectInstance.CheckedChanged
        Try
            If rgbSelectInstance.Checked = True Then
                'SQL選択時の画面表示制御処理
                SQLServerPanelChange()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbInstance_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbInstance.SelectionChangeCommitted
        Try
            ' SelectionChangeCommitted fires only for user choices, so setting cmbInstance in code
            ' does not update this index.
            intSelectCmbInstanceNo = cmbInstance.SelectedIndex
        Catch ex As Exception
        End Try
    End Sub


    Private Sub lvwPcComposition_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwPcComposition.SelectedIndexChanged

        Try
            ' Clearing the first selected row on each change keeps the list without a visible
            ' selection.
            If Me.lvwPcComposition.SelectedIndices.Count > 0 Then

                Dim intIndex As Integer = Me.lvwPcComposition.SelectedIndices.Item(0)

                'インデックスを取得し行の選択を解除
                Me.lvwPcComposition.Items(intIndex).Selected = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub lvwComponent_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwComponent.SelectedIndexChanged

        Try
            ' Because selections are always cleared here, the component menu relies on FocusedItem
            ' to know which row was clicked.
            If Me.lvwComponent.SelectedIndices.Count > 0 Then

                Dim intIndex As Integer = Me.lvwComponent.SelectedIndices.Item(0)

                'インデックスを取得し行の選択を解除
                Me.lvwComponent.Items(intIndex).Selected = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub lvwProgress_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwProgress.SelectedIndexChanged

        Try

            ' The progress list is display-only; any selection is cleared at once.
            If Me.lvwProgress.SelectedIndices.Count > 0 Then

                Dim intIndex As Integer = Me.lvwProgress.SelectedIndices.Item(0)

                'インデックスを取得し行の選択を解除
                Me.lvwProgress.Items(intIndex).Selected = False
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' [保存場所設定]ボタン　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSelectSQLSetupFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectSQLSetupFilePath.Click
        Try
            Dim strTitle As String = "MicrosoftSQLServerファイルを選択してください..."
            Dim strFilter As String = "MicrosoftSQLServerファイル(*.ssi)|*.ssi"

            'ダイアログを表示する
            Dim strFilePath As String = clsPs.SetFilePath(strTitle, "", strFilter, True, False)

            ' Any non-Nothing result replaces the text, including an empty string; the Next
            ' handler then rejects empty or non-.ssi values.
            If strFilePath Is Nothing = False Then
                txtSQLSetupFilePath.Text = strFilePath
            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' 変数の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInit()
        ' Resets every per-run flag and counter. Both start handlers call this before they count
        ' items and read settings, so it must run first.
        blnAllSetupSuccess = True   '処理結果監視用変数(全体)
        blnSetupComplete = False   '処理結果監視用変数(全体)
        blnSkip = False   '処理結果監視用変数(単一)
        blnSuccess = True   '処理結果監視用変数(単一)
        intProcessCount = 0  '処理件数
        intCurrentProcess = 0  '現在処理件数
        blnProcessing = False    '進行中フラグ
        blnRebootStop = False
        strSetupErrMessage = ""   '処理結果メッセージ(全体)
        strSetupErrNumber = ""   '処理結果メッセージ(全体)

        ' The dummy list is emptied so rows from a previous run do not carry over.
        lvwDummy.Items.Clear()    '一覧オブジェクト

        ' A fresh table is needed because the component loop adds keys 1 to n, and reusing the old
        ' table would clash with the earlier run's keys.
        hasComponentList = New Hashtable    'インストール済みコンポーネント情報
    End Sub
    ''' <summary>
    ''' メッセージ表示画面の生成
    ''' </summary>
    ''' <param name="_strMessage"></param>
    ''' <param name="_strTitle"></param>
    ''' <param name="_strStatus"></param>
    ''' <param name="_exExcept"></param>
    ''' <remarks></remarks>
    Private Sub ShowMessageForm(ByVal _strMessage As String, ByVal _strTitle As String, _
                                ByVal _strStatus As String, ByVal _exExcept As Exception)

        ' The dialog is modal, gets the settings document, and is disposed once the user closes
        ' it.
        Dim frmMessageDialog As New frmMessage(_strMessage, _strTitle, _strStatus, _exExcept, docSettingXml)
        frmMessageDialog.ShowDialog()
        frmMessageDialog.Dispose()

    End Sub

    ''' <summary>
    ''' 置換変数の定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateVariableList()
        '製品名
        dictVariableList.Add("%ProductName%", strProduct_Name)
        '改行
        dictVariableList.Add("%vbCrLf%", vbCrLf)
        'コンピュータ名
        dictVariableList.Add("%ComputerName%", System.Environment.MachineName)
        'MircrosoftsSQLServerインスタンス名
        dictVariableList.Add("%InstanceName%", strSQLServerInstanceName)
        '一時処理ディレクトリパス
        dictVariableList.Add("%TempPath%", clsDirectory.Temp_Directory)
        'アプリケーション保持ディレクトリパス
        dictVariableList.Add("%AppPath%", clsDirectory.App_Directory)
        'Windows保持ディレクトリパス
        dictVariableList.Add("%WINDIR%", System.Environment.ExpandEnvironmentVariables("%windir%"))
        'Windowsインストール先ボリューム
        dictVariableList.Add("%WindowsVolume%", System.Environment.ExpandEnvironmentVariables("%windir%").Substring(0, 1))
        'Frameworkバージョン
        dictVariableList.Add("%FrameWorkVersion%", strFrameWorkVersion)

    End Sub

    ''' <summary>
    ''' 置換変数の再定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReVariableList()
        '製品インストール状態パス
        dictVariableList.Remove("%ProductInstallPath%")
        ' The key is removed and added again on every call, so it always holds the current path
        ' text, including the product folder appended by Next.
        dictVariableList.Add("%ProductInstallPath%", txtSetupPath.Text)

        'SQLServerインストール状態パス
        dictVariableList.Remove("%SQLServerInstallPath%")
        ' Holds the SQL Server path text as it is, even when automatic installation is not
        ' selected.
        dictVariableList.Add("%SQLServerInstallPath%", txtSQLSetupPath.Text)

        'SQLServerインスタンス名
        Dim strSetInstanceName As String = ""
        ' In instance-selection mode the part after the first '$' in the selected value is used;
        ' for example, "HOST$INST" gives "INST", and "A$B$C" gives "B". A value without '$', or an
        ' empty list, leaves the name empty.
        If pnlSelectInstance.Visible = True Then
            If cmbInstance.Items.Count <> 0 Then
                If cmbInstance.SelectedValue.ToString.Split("$"c).Length > 1 Then
                    strSetInstanceName = cmbInstance.SelectedValue.ToString.Split("$"c)(1)
                End If
            End If
        Else
            ' With the instance panel hidden, the configured instance name is used unchanged.
            strSetInstanceName = strSQLServerInstanceName
        End If
        dictVariableList.Remove("%SetInstanceName%")
        ' Re-added on every call, so the name follows the latest combo box choice each time Next
        ' is pressed.
        dictVariableList.Add("%SetInstanceName%", strSetInstanceName)

    End Sub

End Class
