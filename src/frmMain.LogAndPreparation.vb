' Builds an XML run-status log from the setup screen, switches the SQL Server panel between a
' new-install path and an existing-instance list, and prepares for setup by backing up master
' files and running a pre-processing module loaded by reflection. Shared form fields carry
' settings and results between these methods: docSettingXml, XmlNode_Step5, dictCustomDllList,
' dictVariableList and strAutoInstalledPath. cmdOutputLog_Click builds the log with
' CreateResultXmlDocument and passes it to clsPs.WriteProcedureLog. BackupMasterFile and
' FrontProcess show a message and return False when they fail.
Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Reflection
Imports System.Management
Imports System.ServiceProcess

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "ログの出力"

    ''' <summary>実施状況ログファイル作成のためのXmlDocumentオブジェクトを作成します。</summary>
    Private Function CreateResultXmlDocument() As XmlDocument

        '(1)	docオブジェクトの初期化
        Dim enc As Encoding = Encoding.UTF8
        ' The declaration is created here with the UTF-8 body name, but it is only attached at the
        ' end, just before the root.
        Dim myDoc As XmlDocument = New XmlDocument()
        '(2)	宣言の作成
        Dim myXmlDeclaration As XmlDeclaration = myDoc.CreateXmlDeclaration("1.0", enc.BodyName, Nothing)
        '(3)	Rootノードの作成
        Dim myRoot As XmlElement = myDoc.CreateElement("Root")

        ' These scratch variables are reused by every section below, so each one is reassigned
        ' before it is used.
        Dim myChildNode As XmlElement
        Dim myEleTitle As XmlElement
        Dim myXmlElement As XmlElement
        Dim strTmp As String

        '----ヘッダー部
        myChildNode = myDoc.CreateElement("ProductName")
        myChildNode.InnerText = strProduct_Name
        myRoot.AppendChild(myChildNode)

        myChildNode = myDoc.CreateElement("VersionNumber")
        myChildNode.InnerText = lblVersionNumber.Text
        myRoot.AppendChild(myChildNode)

        myChildNode = myDoc.CreateElement("ProductSetupPath")
        myChildNode.InnerText = txtSetupPath.Text
        myRoot.AppendChild(myChildNode)

        myChildNode = myDoc.CreateElement("SQLServerOption")
        strTmp = "新規自動インストール"
        If rgbSelectInstance.Checked = True Then
            strTmp = "既存インスタンスを使用"
        End If
        myChildNode.InnerText = strTmp
        myRoot.AppendChild(myChildNode)

        ' Exactly one of SQLServerSelectInstance or SQLServerSetupPath is written, and it follows
        ' the same radio button that chose the SQLServerOption text above.
        If rgbSelectInstance.Checked = True Then
            myChildNode = myDoc.CreateElement("SQLServerSelectInstance")
            myChildNode.InnerText = cmbInstance.Text
            myRoot.AppendChild(myChildNode)
        Else
            myChildNode = myDoc.CreateElement("SQLServerSetupPath")
            myChildNode.InnerText = txtSQLSetupPath.Text
            myRoot.AppendChild(myChildNode)
        End If

        ' myChildNode is not reassigned after this point, so every Step element below is appended
        ' under this Process element.
        myChildNode = myDoc.CreateElement("Process")
        myRoot.AppendChild(myChildNode)

        '---STEP3)PCの診断処理
        myEleTitle = myDoc.CreateElement("Step")
        myEleTitle.SetAttribute("Number", "3")
        myEleTitle.SetAttribute("Name", "コンピュータの診断")
        myEleTitle.SetAttribute("Result", strStep3_Result)
        myChildNode.AppendChild(myEleTitle)

        '一覧データ
        For intLVLNo = 0 To lvwPcComposition.Items.Count - 1
            ' Each ListView row becomes one Item element, and its subitems become the attributes
            ' Col1, Col2 and so on. For example, a row with three subitems gives Col1 to Col3.
            myXmlElement = myDoc.CreateElement("Item")
            For intCNo = 0 To lvwPcComposition.Items.Item(intLVLNo).SubItems.Count - 1
                Dim strColNoTitle As String = "Col" & (intCNo + 1).ToString
                Dim strColNoData As String = lvwPcComposition.Items.Item(intLVLNo).SubItems(intCNo).Text
                myXmlElement.SetAttribute(strColNoTitle, strColNoData)
                ' This append runs once per subitem, but appending a node that is already the last
                ' child of the same parent only moves it, so each row still yields a single Item.
                myEleTitle.AppendChild(myXmlElement)
            Next
        Next

        '---STEP4)コンポーネントのチェック
        myEleTitle = myDoc.CreateElement("Step")
        myEleTitle.SetAttribute("Number", "4")
        myEleTitle.SetAttribute("Name", "コンポーネントの確認")
        myEleTitle.SetAttribute("Result", strStep4_Result)
        myChildNode.AppendChild(myEleTitle)

        '一覧データ
        For intLVLNo = 0 To lvwComponent.Items.Count - 1
            myXmlElement = myDoc.CreateElement("Item")
            For intCNo = 0 To lvwComponent.Items.Item(intLVLNo).SubItems.Count - 1
                Dim strColNoTitle As String = "Col" & (intCNo + 1).ToString
                Dim strColNoData As String = lvwComponent.Items.Item(intLVLNo).SubItems(intCNo).Text
                myXmlElement.SetAttribute(strColNoTitle, strColNoData)
                myEleTitle.AppendChild(myXmlElement)
            Next
        Next

        '---STEP5)コンポーネントのセットアップ
        myEleTitle = myDoc.CreateElement("Step")
        myEleTitle.SetAttribute("Number", "5")
        myEleTitle.SetAttribute("Name", "セットアップ")
        myEleTitle.SetAttribute("Result", strStep5_Result)
        myChildNode.AppendChild(myEleTitle)

        '一覧データ
        For intLVLNo = 0 To lvwProgress.Items.Count - 1
            myXmlElement = myDoc.CreateElement("Item")
            For intCNo = 0 To lvwProgress.Items.Item(intLVLNo).SubItems.Count - 1
                Dim strColNoTitle As String = "Col" & (intCNo + 1).ToString
                Dim strColNoData As String = lvwProgress.Items.Item(intLVLNo).SubItems(intCNo).Text
                myXmlElement.SetAttribute(strColNoTitle, strColNoData)
                myEleTitle.AppendChild(myXmlElement)
            Next
        Next

        ' The declaration must be appended before the root because XmlDocument requires the
        ' declaration to be the first node. Appending it after the root would throw.
        myDoc.AppendChild(myXmlDeclaration)
        myDoc.AppendChild(myRoot)

        Return myDoc

    End Function

#End Region

#Region "フォーム制御"

    ''' <summary>SQLServerのパネルの表示を制御します。</summary>
    Private Sub SQLServerPanelChange()

        Try

            ' Both branches pass the same location, size and window background color to
            ' clsPs.PanelControlPoint for whichever panel they make visible.
            Dim docBasePoint As New System.Drawing.Point(3, 19)
            Dim docBaseSize As New System.Drawing.Size(607, 25)
            Dim colBackColor As System.Drawing.Color = System.Drawing.Color.FromName("Window")
            '---自動インストールオプションが選択された場合
            If rgbAutoInstall.Checked = True Then
                clsPs.PanelControlPoint(Me.pnlSQLPath, docBasePoint, docBaseSize, colBackColor)
                Me.pnlSelectInstance.Visible = False
                Me.pnlSQLPath.Visible = True
                Me.lblSQLDescription.Text = "▸ SQLServerのインストール先を選択してください。"

                '---インスタンスを選択して使用する場合
            Else
                clsPs.PanelControlPoint(Me.pnlSelectInstance, docBasePoint, docBaseSize, colBackColor)
                Me.pnlSQLPath.Visible = False
                Me.pnlSelectInstance.Visible = True
                Me.lblSQLDescription.Text = "▸ 使用するSQLServerのインスタンスを選択してください。"

                Dim dt_SVC As DataTable
                Dim Dv_SVC As DataView
                Dim row As DataRow
                Dim lstSQLServerInstances As List(Of String())
                Dim strInstanceName As String

                ' The two-column table is the combo box data source: Id holds the service id and
                ' Name holds the displayed text, matching the members set in SetCombobox.
                dt_SVC = New DataTable

                dt_SVC.Columns.Add("Id", GetType(String))
                dt_SVC.Columns.Add("Name", GetType(String))

                '---レジストリからインストールされているSQLServerのインスタンス一覧を取得
                lstSQLServerInstances = clsPs.GetServiceList("MSSQL$")

                ' Each entry is read as a string array, with the id at index 0 and the name at
                ' index 1.
                For Each SqlInstance In lstSQLServerInstances
                    row = dt_SVC.NewRow
                    row("Id") = SqlInstance(0)
                    row("Name") = SqlInstance(1)

                    ' The instance name is the text after the first "$". For example, "MSSQL$ABC"
                    ' gives "ABC". An id without "$" makes index 1 throw, and the Catch below
                    ' handles it.
                    strInstanceName = SqlInstance(0).Split("$"c)(1)
                    ' A row is added only if lstSelectableInstanceList contains the instance name.
                    ' When that list is empty, no rows are added and the combo box stays empty.
                    If lstSelectableInstanceList.Count > 0 Then
                        If lstSelectableInstanceList.Contains(strInstanceName) Then
                            dt_SVC.Rows.Add(row)
                        End If
                    End If

                Next

                Dv_SVC = dt_SVC.DefaultView
                Dv_SVC.Sort = "[Id] Asc"
                SetCombobox(cmbInstance, Dv_SVC.Table)
                'データ件数が０でない場合に初期フォーカスをセットする
                If Me.cmbInstance.Items.Count <> 0 Then
                    ' intSelectCmbInstanceNo must be a valid index for the loaded items; an
                    ' out-of-range value throws and ends in the Catch.
                    Me.cmbInstance.SelectedIndex = intSelectCmbInstanceNo
                End If
                Me.cmbInstance.Select()
            End If

        Catch ex As Exception
            ' Any failure in switching panels or loading instances shows a warning and then closes
            ' the whole form.
            ShowMessageForm("パネルの変更処理でエラーが発生しました。", "StartComponentSetupProcess", "Warning", ex)
            Me.Close()
        End Try

    End Sub

    ''' <summary>データソースをコンボボックスにセットします。</summary>
    ''' <param name="Mycombobox">コンボボックスコントロール</param>
    ''' <param name="Dt_item">データソース　データテーブル</param>
    Private Sub SetCombobox(ByVal Mycombobox As ComboBox, ByVal Dt_item As DataTable)

        ' DisplayMember and ValueMember are set after the DataSource. The user sees the Name
        ' column, while SelectedValue returns the Id column.
        Mycombobox.FlatStyle = clsFm.ChangeComboboxFlatStyle(6, 2)
        Mycombobox.DataSource = Dt_item
        Mycombobox.DisplayMember = "Name"
        Mycombobox.ValueMember = "Id"

    End Sub

    ''' <summary>自動インストール時のインストール先について前回のセットアップ結果と同一の結果が入るかどうかのチェックを行います。</summary>
    ''' <param name="DisplayName">製品のDisplayName</param>
    ''' <returns>True 前回セットアップした結果と一致（前回インストール先を使用可能） , False 前回セットアップした結果が異なるため新規インストール</returns>
    Private Function InstallFileCheck(ByVal DisplayName As String) As Boolean

        'XPath書式でチェックファイルのノードを取得する
        Dim nodeList As XmlNodeList = docSettingXml.SelectNodes("Root/Registry/CheckFile/Item")
        ' strPathList is an ArrayList passed by reference to
        ' clsPs.CheckProductInstalledGetInstallPath, which can add install paths to it for each
        ' check file.
        Dim strItemName As String = ""
        Dim strPathList As New ArrayList
        Dim blnGetResult As Boolean = False

        '---レジストリに登録されているインストールパスを取得する
        For Each docNode As XmlNode In nodeList
            ' Comment nodes are skipped. Every other node must have a File attribute, or
            ' Attributes("File") is Nothing and reading .Value throws.
            If docNode.Name = "#comment" Then
                Continue For
            End If

            strItemName = docNode.Attributes("File").Value
            ' blnGetResult keeps only the result of the last lookup, and this value later decides
            ' error number 1.
            blnGetResult = clsPs.CheckProductInstalledGetInstallPath(strItemName, DisplayName, strPathList)
        Next

        '---レジストリに登録されたインストールパスに対してセットアップ済みかの確認を行う
        Dim blnCheckResult As Boolean = True

        ' The first path that contains every check file is stored in strAutoInstalledPath. For
        ' example, with paths C:\A and C:\B and check files x.dll and y.exe, if C:\A lacks y.exe
        ' and C:\B has both, the result is C:\B.
        For Each path As String In strPathList

            For Each docNode As XmlNode In nodeList
                If docNode.Name = "#comment" Then
                    Continue For
                End If

                strItemName = docNode.Attributes("File").Value
                Dim strCheckFilePath As String = path & "\" & strItemName

                Dim bxExist As Boolean = System.IO.File.Exists(strCheckFilePath)
                If bxExist = False Then
                    blnCheckResult = False
                    Exit For
                End If
            Next
            If blnCheckResult = True Then
                strAutoInstalledPath = path
                Exit For
            Else
                ' The flag is reset after a failed path so that the next path is checked from a
                ' clean state.
                blnCheckResult = True
            End If
        Next

        ' This check relies on strAutoInstalledPath being empty before the call, because a value
        ' from an earlier run is never cleared here. The error numbers mean: 1, the last registry
        ' lookup failed; 2, no paths were found; 3, paths were found but none held all the check
        ' files.
        If strAutoInstalledPath = "" Then
            If blnGetResult = False Then
                intAutoInstalledPathErrNumber = 1
            ElseIf strPathList.Count = 0 Then
                intAutoInstalledPathErrNumber = 2
            Else
                intAutoInstalledPathErrNumber = 3
            End If
        End If

        Return blnCheckResult

    End Function

#End Region

#Region "フォームイベント"

    ''' <summary>フォームイベント  cmdOutputLog</summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">ExButtonのClickイベントのイベントデータを格納しているオブジェクト</param>
    Private Sub cmdOutputLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOutputLog.Click

        Dim dlgFolder As New FolderBrowserDialog

        Try
            '---実施状況ログの出力先を選択させる
            dlgFolder.Description = "実行状況ログファイルの出力先を選択してください。"
            ' The folder dialog starts at the Desktop and lets the user create a new folder for
            ' the log.
            dlgFolder.RootFolder = Environment.SpecialFolder.Desktop
            dlgFolder.ShowNewFolderButton = True
            If dlgFolder.ShowDialog(Me) = DialogResult.OK Then
                '---ログファイルの出力
                Dim myDoc As XmlDocument = CreateResultXmlDocument()
                clsPs.WriteProcedureLog(myDoc, dlgFolder.SelectedPath)

                '---情報ダイアログの表示

                clsFm.MessageShowInfo("実行状況ログファイルが出力されました。" & vbCrLf & "出力先：" & dlgFolder.SelectedPath, "実行状況ログの出力")

                ' blnErrorLogOutput is set only when the log is written while blnSuccess is False.
                If blnSuccess = False Then
                    blnErrorLogOutput = True
                End If
            End If
        Catch ex As Exception
            ShowMessageForm("'実行状況ログの出力処理でエラーが発生しました。", "cmdOutputLog_Click", "Warning", ex)
            '---出力処理を行った時点で、失敗が起こったかどうかにかかわらず、このあとSetUpTool全体を終了するので変更フラグとのぼし
            blnChanged = False
            Me.Close()
        Finally
            ' The Finally block disposes the dialog on every path, including after Me.Close in the
            ' error branch.
            dlgFolder.Dispose()
        End Try

    End Sub

#End Region

#Region "セットアップ処理"

    ''' <summary>セットアップ実行の前処理としてマスタファイルのバックアップを取ります。</summary>
    ''' <returns>True　成功、False　失敗</returns>
    Private Function BackupMasterFile() As Boolean

        Dim xsn_SetMasterFile As XmlNode = XmlNode_Step5.SelectSingleNode("SetMasterFile")
        If xsn_SetMasterFile IsNot Nothing Then
            If xsn_SetMasterFile.InnerText <> "" Then

                '---Settingファイルに記述されたバックアップファイルリストのスプリット
                Dim tmpArray As String()
                Dim tmpFileName As String
                Dim tmpPath As String

                Try
                    ' SetMasterFile lists file names separated by semicolons, relative to
                    ' strInstallPath. For example, "a.xml;b.xml" copies each existing file to
                    ' a.xml.bak and b.xml.bak and overwrites older backups. A missing file is
                    ' skipped.
                    tmpArray = xsn_SetMasterFile.InnerText.Split(";"c)
                    '---SetupToolのセットアップ先フォルダにmasterファイルのバックアップを作成する
                    For Each tmpFileName In tmpArray
                        tmpPath = strInstallPath & "\" & tmpFileName
                        ' An empty name, such as one left by a trailing semicolon, produces a path
                        ' ending in "\". File.Exists returns False for it, so it is skipped.
                        If System.IO.File.Exists(tmpPath) Then
                            System.IO.File.Copy(tmpPath, tmpPath & ".bak", True)
                        End If
                    Next

                Catch ex As Exception
                    ShowMessageForm("マスタファイルのバックアップ処理でエラーが発生しました。", "BackupMasterFile", "Warning", ex)
                    Return False
                End Try
            End If
        End If

        ' True is also returned when SetMasterFile is absent or empty, meaning no backup was
        ' required.
        Return True

    End Function

    ''' <summary>セットアップ実行の前処理を行います。</summary>
    ''' <param name="FrontConn">SQLServerに接続済みのConnectionオブジェクト</param>
    ''' <returns>True　成功、False　失敗</returns>
    Private Function FrontProcess(ByVal FrontConn As SqlConnection) As Boolean

        Dim xsn_FrontProcess As XmlNode = XmlNode_Step5.SelectSingleNode("FrontProcess")

        If xsn_FrontProcess IsNot Nothing Then
            If xsn_FrontProcess.InnerText <> "" Then

                Dim strConnectionString As String

                '---前処理を行うモジュールのインスタンスを生成
                Dim myAsm As Assembly = dictCustomDllList(xsn_FrontProcess.InnerText).Asm
                Dim strNameSpace As String = dictCustomDllList(xsn_FrontProcess.InnerText).Name.Replace(".dll", "")

                ' The full type name is the DLL file name without ".dll", then a dot, then the
                ' class. For example, Name "Foo.dll" with text "Pre" gives "Foo.Pre".
                Dim objInstance As Object = myAsm.CreateInstance(strNameSpace & "." + xsn_FrontProcess.InnerText)
                Dim retsql As Integer = 0
                Dim MethodException As Exception = Nothing

                '---前処理を行う前にインスタンス停止していた場合は自動で再度起動する
                Dim strMessage As String = Nothing
                ' The service name comes from the settings XML, with variables replaced from
                ' dictVariableList.
                Dim strServiceName As String = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Service/ServiceName").InnerText, dictVariableList)

                Dim target As New ServiceProcess.ServiceController(strServiceName)

                Dim errMessage As String = ""
                ''---SQLServer起動中に前処理を行うケースの対処
                Try
                    ' Only a Stopped service is started; other states are left alone.
                    ' TimeSpan(300000000) is 30 seconds in ticks. WaitForStatus throws on timeout,
                    ' and the general Catch handles that. After a further 2-second pause the
                    ' status is checked again.
                    If target.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        target.Start()
                        target.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, New TimeSpan(300000000))
                        Thread.Sleep(2000)
                        If target.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                            errMessage = "セットアップの前処理でSQLServerのサービスを開始できませんでした。"
                        End If
                    End If

                Catch ex As InvalidOperationException
                    '---エラー発生時の処理（サービスが見つからない場合に対処）
                    errMessage = "セットアップの前処理でSQLServerのサービスが存在しません。"
                Catch ex As Exception
                    '---エラー発生時の処理（サービス再起動に失敗した場合に対処
                    errMessage = "セットアップの前処理でSQLServerのサービス起動確認に失敗しました。"
                End Try

                ' All three service failures end the same way: a warning is shown and False is
                ' returned before any connection is tried.
                If errMessage <> "" Then
                    clsFm.MessageShowWarning(errMessage, "サービスの確認処理")
                    Return False
                End If

                '---接続可能可否の確認　Winsdows認証でつなげないケースの場合にSAユーザーでの接続を試みる処理を追加
                strConnectionString = clsPs.GetConnectionString(clsFile.Setting_Xml)
                strConnectionString = clsPs.ReplaceVariable(strConnectionString, dictVariableList)

                ' The connection string from the settings file is tried first. Only if it fails
                ' does the code fall back to the sa account.
                If clsPs.ConnectionOpen(FrontConn, strConnectionString, retsql, strMessage) Then
                Else

                    '---winsdows認証でつなげないので、SAユーザーで接続をして、接続パスワードの変更を試みる　1)saユーザーでの接続 2)パスワードの変更　をSQLからの処理から実施する

                    'パスワードの取得
                    Dim GetSQLServerPassword As MethodInfo = objInstance.GetType().GetMethod("GetSQLServerPassword")
                    Dim password As String = ""

                    ' The sa password comes from the module's GetSQLServerPassword method through
                    ' reflection, called with no arguments.
                    password = GetSQLServerPassword.Invoke(objInstance, Nothing)

                    '----sa連結文字列の設定
                    Dim strSA_ConnectionString As String = strConnectionString.Replace("Integrated Security=SSPI;", "") & "User ID = sa;PWD = " & password & ";"

                    If clsPs.ConnectionOpen(FrontConn, strSA_ConnectionString, retsql, strMessage) Then
                    Else
                        clsFm.MessageShowWarning("セットアップの前処理でSQLServerに接続できませんでした。", "セットアップ前処理")
                        Return False
                    End If

                End If

                Dim FrontProcessMethod As MethodInfo = objInstance.GetType().GetMethod("FrontProcess")

                ' The module's FrontProcess method receives the connection that is now open. Its
                ' return value is treated as an Exception: Nothing means success, and any other
                ' value is reported as a failure. An exception thrown inside the method arrives
                ' wrapped by reflection and is not caught here.
                MethodException = FrontProcessMethod.Invoke(objInstance, New Object() {FrontConn})

                If MethodException IsNot Nothing Then
                    ShowMessageForm("セットアップの前処理でエラーが発生しました。", "FrontProcess", "Warning", MethodException)
                    Return False
                End If
            End If
        End If

        Return True

    End Function

#End Region

#Region "構造体の定義"

    ''' <summary>
    ''' Holds one loaded custom assembly together with its file name. FrontProcess uses Name and Asm
    ''' to build the type name and create the instance.
    ''' </summary>
    Public Structure CustomDllInfo
        Public Name As String
        Public ClassName As String
        Public Asm As Assembly
    End Structure

#End Region

End Class
