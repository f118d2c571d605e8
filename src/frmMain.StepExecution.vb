' Runs the configured setup steps one list row at a time and records each outcome in the row.
' StepC reads the component's name and status, finds the matching step node under XmlNode_Step4,
' and either marks the row as already installed or calls StepExecution and times it. StepExecution
' dispatches on the node's Type and ExcCategory attributes: it invokes methods of custom DLL
' classes by reflection, backs up files, uninstalls, launches an installer, or runs a generated
' batch file. It reports back through the form fields blnSuccess, blnSkip, strSetupErrNumber and
' strSetupErrMessage, which StepC reads right after the call. CheckSystemInstalled is the only
' method here that sets blnSqlServerInstanceInstalled, which the FrontProcess step reads to decide
' whether to skip. The remaining helpers build the SQL Server instance-directory argument, match
' architecture and OS lists, and check install drives and write access, warning the user by
' message box.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one list row's step and writes its outcome into columns 3 to 6, so the row must already
    ''' have at least seven subitems. StepProcess clears blnProcessing once it has counted the step.
    ''' </summary>
    Public Sub StepC(ByVal Item As ListViewItem, ByVal ProcessNumber As Integer)

        Dim XmlDocumentNode As XmlNode

        ' The list is indexed with ProcessNumber + 1. Element 0 is taken as the component name and
        ' element 1 as its status.
        Dim PDItemList() As String = hasComponentList(ProcessNumber + 1)
        Dim PDItemName As String = PDItemList(0)
        Dim PDStatus As String = PDItemList(1)

        ' If no Item has this Name, the node is Nothing, and StepExecution's first attribute read
        ' throws into its Catch, which closes the form.
        XmlDocumentNode = XmlNode_Step4.SelectSingleNode("ListView/Item[@Name='" + PDItemName + "']")

        ' A component already marked as set up is not run. Its time columns show "-" and blnSkip
        ' is raised.
        If PDStatus = "設定済" Then
            Item.SubItems.Item(3).Text = "インストール済み"
            Item.SubItems.Item(4).Text = "-"
            Item.SubItems.Item(5).Text = "-"
            Item.SubItems.Item(6).Text = "-"

            blnSkip = True

        Else
            Dim startTime As DateTime = DateTime.Now
            Dim blnReboot As Boolean = False

            ' While blnShow_net35 is set, nothing runs and column 3 keeps its previous text, but
            ' the start, end and duration columns are still written.
            If Not blnShow_net35 Then
                StepExecution(XmlDocumentNode, blnReboot)
                ' Success needs both the flag and an error number of "0". A step that
                ' StepExecution skipped leaves strSetupErrNumber as "Skip", so it takes the Else
                ' branch.
                If blnSuccess = True And strSetupErrNumber = "0" Then
                    Item.SubItems.Item(3).Text = "正常完了"
                Else
                    Item.SubItems.Item(3).Text = "エラー終了 (No." + strSetupErrNumber + ")" + clsPs.ReplaceVariable(strSetupErrMessage, dictVariableList)
                End If
            End If
            Dim endTime As DateTime = DateTime.Now
            Dim tsWorkingTime As TimeSpan = endTime - startTime

            Item.SubItems.Item(4).Text = startTime.ToString("yyyy/MM/dd HH:mm:ss")
            Item.SubItems.Item(5).Text = endTime.ToString("yyyy/MM/dd HH:mm:ss")
            ' The "######" format rounds to whole seconds and prints no digit for zero. For
            ' example, 12.6 s shows "13秒", and a run under half a second shows only "秒".
            Item.SubItems.Item(6).Text = tsWorkingTime.TotalSeconds.ToString("######") + "秒"

            ' Nothing in this file ever resets blnRebootStop, so once any step asks for a reboot,
            ' the flag stays set for every later row.
            If blnReboot Then
                blnRebootStop = True
            End If

            ' This overwrites any True that StepExecution's skip branches put in blnSkip, so after
            ' StepC the flag reflects only the already-installed case.
            blnSkip = False
        End If

    End Sub

    ''' <summary>
    ''' Reports whether the step's target is already present. Only Type "SQLServer" is examined, and
    ''' every other Type returns False. blnNoInstall is only ever set to True here, so the caller
    ''' must clear it beforehand.
    ''' </summary>
    Public Function CheckSystemInstalled(ProcessNd As XmlNode, ByRef blnNoInstall As Boolean) As Boolean

        Dim blnReturnInstalled As Boolean = False

        ' The Type attribute is required. A missing attribute gives Nothing, and reading its Value
        ' throws.
        Dim ProcessType As String = ProcessNd.Attributes("Type").Value

        If ProcessType = "SQLServer" Then
            ' When the user chose an existing instance, it counts as installed and installation is
            ' suppressed, without checking the service.
            If rgbSelectInstance.Checked Then
                blnReturnInstalled = True
                blnNoInstall = True
            Else
                Dim strIniServiceName As String = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Service/ServiceName").InnerText, dictVariableList)
                If clsPs.CheckService(strIniServiceName) Then
                    ' SqlServerがインストール済み
                    blnReturnInstalled = True
                End If
            End If
            ' This cached result is what the FrontProcess step later tests. Other Types leave it
            ' untouched.
            blnSqlServerInstanceInstalled = blnReturnInstalled
        ElseIf ProcessType = "ProductMsi" Then
            '省略
        End If

        Return blnReturnInstalled
    End Function

    ''' <summary>
    ''' Returns nothing directly. The outcome goes to blnSuccess, blnSkip, blnReboot,
    ''' strSetupErrNumber and strSetupErrMessage. Type values Custom, FileBackup and UnInstall are
    ''' tested before ExcCategory App or Cmd. Any other combination runs nothing, leaves blnSuccess
    ''' as it was, and stores empty strings as the error number and message.
    ''' </summary>
    Public Sub StepExecution(ByVal ProcessNd As XmlNode, ByRef blnReboot As Boolean)

        Dim strFilepath As String
        Dim strCommand As String

        Dim blnZipDevelopment As Boolean

        Dim strFile As String
        Dim strExeName As String
        Dim strType As String
        Dim strExcCategory As String
        Dim strId As String

        Dim XmlNodeListExitCode As XmlNodeList

        Dim strResult As String = ""
        Dim strErrNumber As String = ""

        ' Any exception shows a warning and closes the form. strSetupErrNumber and
        ' strSetupErrMessage then keep the values from the previous step.
        Try
            ' Type, ExcCategory, Id and ZipDevelopment are required, while File and ExeName are
            ' optional. ZipDevelopment must parse as True or False; letter case and surrounding
            ' spaces are ignored.
            strType = ProcessNd.Attributes("Type").Value
            strExcCategory = ProcessNd.Attributes("ExcCategory").Value
            strId = ProcessNd.Attributes("Id").Value
            strFile = ""
            If (Not ProcessNd.Attributes("File") Is Nothing) Then
                strFile = ProcessNd.Attributes("File").Value
            End If
            strExeName = ""
            If Not IsNothing(ProcessNd.Attributes("ExeName")) Then
                strExeName = clsPs.ReplaceVariable(ProcessNd.Attributes("ExeName").Value, dictVariableList)
            End If
            blnZipDevelopment = Boolean.Parse(ProcessNd.Attributes("ZipDevelopment").Value)
            ' These are the default paths: the program is named by File and its argument text file
            ' by Id, both under App_Directory. The App branch may redirect either path to
            ' Temp_Directory.
            strFilepath = clsDirectory.App_Directory + "\" + strFile
            strCommand = clsDirectory.App_Directory + "\" + strId

            strResult = ""
            strErrNumber = ""

            ' The ExitCode children are handed to the process-start helpers to interpret the
            ' process's exit code.
            XmlNodeListExitCode = ProcessNd.SelectNodes("ExitCode")

            ' For custom steps, ExcCategory is both the dictionary key and the class name, the DLL
            ' file name without ".dll" is the namespace, and Id is the method to call. For
            ' example, a DLL named "Foo.dll" with key "Bar" gives the type "Foo.Bar".
            If strType = "Custom" Then

                Dim CustomDLLInstNm = strExcCategory

                Dim asmDll As [Assembly] = dictCustomDllList.Item(CustomDLLInstNm).Asm
                Dim strDllName As String = dictCustomDllList.Item(CustomDLLInstNm).Name.Replace(".dll", "")

                ' Assembly.CreateInstance returns Nothing when no such type exists, so the GetType
                ' call below then throws into the Catch.
                Dim newObject = asmDll.CreateInstance(strDllName + "." + CustomDLLInstNm)
                Dim newMethod As MethodInfo = newObject.[GetType]().GetMethod(strId)
                ' Each known Id passes its own arguments. A returned empty string means success;
                ' any other text is appended to the Fail ExitCode message and shown to the user.
                If strId = "SQLServerConnectionCheck" Then
                    Dim strConString As String
                    Dim strMessage As String
                    Dim strServiceName As String = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Service/ServiceName").InnerText, dictVariableList)
                    strConString = clsPs.GetConnectionString(clsFile.Setting_Xml)
                    strConString = clsPs.ReplaceVariable(strConString, dictVariableList)

                    ' SQLServerへの接続チェック
                    strMessage = newMethod.Invoke(newObject, New Object() {strServiceName, strConString})

                    If strMessage <> "" Then
                        ' The node must have an ExitCode child with Result='Fail' that carries
                        ' both Message and Value attributes; otherwise this line throws.
                        strResult = clsPs.ReplaceVariable(ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Message").Value, dictVariableList)
                        strErrNumber = ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Value").Value
                        blnSuccess = False
                        clsFm.MessageShowWarning(strResult + strMessage, "警告 [StepExecution]")
                    Else
                        strErrNumber = "0"
                        blnSuccess = True
                    End If

                ElseIf strId = "FrontProcess" Then
                    ' When CheckSystemInstalled found the SQL Server service, the pre-processing
                    ' is skipped and reported as a success.
                    If blnSqlServerInstanceInstalled Then
                        strErrNumber = "Skip"
                        blnSuccess = True
                        blnSkip = True
                    Else
                        '前処理を実行するのに必要な接続文字列に戻す。
                        Dim blnConnectionOK As Boolean = True
                        Dim connServer As SqlConnection = Nothing
                        Dim nSqlError As Integer = 0
                        Dim strConString As String
                        strConString = clsPs.GetConnectionString(clsFile.Setting_Xml)
                        strConString = clsPs.ReplaceVariable(strConString, dictVariableList)
                        ' The settings connection string is tried first. Only if it fails is the
                        ' password requested from the same custom object and a second attempt made
                        ' with the sa login.
                        If clsPs.ConnectionOpen(connServer, strConString, nSqlError, strResult) = False Then

                            Dim EncryptMethod As MethodInfo = newObject.[GetType]().GetMethod("GetSQLServerPassword")
                            Dim strSQLServerConPassword As String = ""

                            strSQLServerConPassword = EncryptMethod.Invoke(newObject, Nothing)
                            ' Only the exact text "Integrated Security=SSPI;" is removed before
                            ' the sa credentials are appended.
                            Dim strSAConString As String = strConString.Replace("Integrated Security=SSPI;", "") + "User ID = sa;PWD = " + strSQLServerConPassword + ";"

                            ' 一度SAアカウントで接続して、Windows認証でアカウントを作成する必要もある
                            If clsPs.ConnectionOpen(connServer, strSAConString, nSqlError, strResult) = False Then
                                ' When both attempts fail, strErrNumber stays empty, and strResult
                                ' holds whatever the last ConnectionOpen call put there.
                                blnSuccess = False
                                blnConnectionOK = False
                                clsFm.MessageShowWarning("セットアップの前処理でSQLServerに接続できませんでした。", "セットアップ前処理")
                            End If
                        End If

                        If blnConnectionOK Then

                            Dim ret As Exception
                            ' This method reports failure by returning an Exception object rather
                            ' than throwing one. Nothing means success.
                            ret = newMethod.Invoke(newObject, New Object() {connServer})
                            If Not ret Is Nothing Then
                                ' エラーが発生した場合
                                strResult = clsPs.ReplaceVariable(ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Message").Value, dictVariableList)
                                strErrNumber = ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Value").Value
                                blnSuccess = False
                                clsFm.MessageShowWarning(strResult + ret.Message, "警告 [StepExecution]")
                            Else
                                strErrNumber = "0"
                                blnSuccess = True
                            End If
                        End If
                        ' This runs whether the pre-processing succeeded, failed, or never ran
                        ' because no connection opened.
                        clsPs.ConnectionClose(connServer)

                    End If
                ElseIf strId = "SQLServerServiceCheck" Then

                    Dim strMessage As String

                    Dim strTargetService As String = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Service/ServiceName").InnerText, dictVariableList)

                    strMessage = newMethod.Invoke(newObject, New Object() {strTargetService})

                    If strMessage <> "" Then
                        ' エラーが発生した場合
                        strResult = clsPs.ReplaceVariable(ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Message").Value, dictVariableList)
                        strErrNumber = ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Value").Value
                        blnSuccess = False
                        clsFm.MessageShowWarning(strResult + strMessage, "警告 [StepExecution]")
                    Else
                        strErrNumber = "0"
                        blnSuccess = True
                    End If
                ElseIf strId = "SQLServerConnectionSetting" Then

                    Dim strMessage As String
                    Dim strConString As String
                    ' The XPath is case-sensitive, so the settings file must use the element name
                    ' "SQLserver" exactly as written here.
                    Dim strInstanceName As String = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/SQLserver/InstanceName").InnerText, dictVariableList)
                    strConString = clsPs.GetConnectionString(clsFile.Setting_Xml)
                    strConString = clsPs.ReplaceVariable(strConString, dictVariableList)
                    strMessage = newMethod.Invoke(newObject, New Object() {strConString, strInstanceName})

                    If strMessage <> "" Then
                        ' エラーが発生した場合
                        strResult = clsPs.ReplaceVariable(ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Message").Value, dictVariableList)
                        strErrNumber = ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Value").Value
                        blnSuccess = False
                        clsFm.MessageShowWarning(strResult + strMessage, "警告 [StepExecution]")
                    Else
                        strErrNumber = "0"
                        blnSuccess = True
                    End If

                Else
                    ' An unknown Id fails with the fixed number "9999", and no message box is
                    ' shown.
                    strResult = "カスタムDLLの対応したクラスが存在しません。"
                    strErrNumber = "9999"
                    blnSuccess = False
                End If
            ElseIf strType = "FileBackup" Then
                ' A backup is made only during a version upgrade. A fresh install reports the step
                ' as skipped.
                If blnVersionUp = False Then
                    strErrNumber = "Skip"
                    blnSuccess = True
                    blnSkip = True
                Else
                    Dim CustomDLLInstNm = strExcCategory

                    Dim asmDll As [Assembly] = dictCustomDllList.Item(CustomDLLInstNm).Asm
                    Dim strDllName As String = dictCustomDllList.Item(CustomDLLInstNm).Name.Replace(".dll", "")

                    Dim newObject = asmDll.CreateInstance(strDllName + "." + CustomDLLInstNm)

                    Dim newMethod As MethodInfo = newObject.[GetType]().GetMethod(strId)

                    Dim Message As String = newMethod.Invoke(newObject, New Object() {strAutoInstalledPath})

                    If Message <> "" Then

                        ' The DLL's detail text is added before variable replacement, so
                        ' placeholders inside it are replaced too.
                        strResult = clsPs.ReplaceVariable(ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Message").Value + "(" + Message + ")", dictVariableList)
                        strErrNumber = ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Value").Value
                        blnSuccess = False
                        clsFm.MessageShowWarning(strResult + "(" + Message + ")", "警告 [StepExecution]")
                    Else
                        strErrNumber = "0"
                        blnSuccess = True
                    End If
                End If

            ElseIf strType = "UnInstall" Then
                ' The uninstall runs only during an upgrade. When TargetMaxVersion and
                ' strDisplayVersion are both non-empty, it runs only if the target is strictly
                ' newer than the installed version.
                Dim blnCheck As Boolean = True
                If blnVersionUp = False Then
                    blnCheck = False
                Else
                    If Not ProcessNd.Attributes("TargetMaxVersion") Is Nothing Then

                        Dim strTarget As String = ProcessNd.Attributes("TargetMaxVersion").Value

                        If strTarget <> "" And strDisplayVersion <> "" Then
                            ' Both versions need at least three dot-separated integer parts, and
                            ' any further parts are ignored. Fewer parts, or parts that are not
                            ' numbers, throw into the Catch.
                            Dim arrDisplayVersion As String() = strDisplayVersion.Split(".")

                            Dim intDisplayVersionMajor As Integer = Integer.Parse(arrDisplayVersion(0))
                            Dim intDisplayVersionMinor As Integer = Integer.Parse(arrDisplayVersion(1))
                            Dim intDisplayVersionBuild As Integer = Integer.Parse(arrDisplayVersion(2))

                            Dim arrNumber As String() = strTarget.Split(".")

                            Dim intMajor As Integer = Integer.Parse(arrNumber(0))
                            Dim intMinor As Integer = Integer.Parse(arrNumber(1))
                            Dim intBuild As Integer = Integer.Parse(arrNumber(2))

                            ' The parts are compared in order: major, then minor, then build. For
                            ' example, target "2.1.0" against installed "2.0.5" gives "New" and
                            ' the uninstall runs. Target "2.0.5" against "2.0.5" gives "Equal" and
                            ' the step is skipped.
                            Dim strIsMax As String = "Equal"

                            If intMajor < intDisplayVersionMajor Then
                                strIsMax = "Old"
                            ElseIf intMajor > intDisplayVersionMajor Then
                                strIsMax = "New"
                            ElseIf intMinor < intDisplayVersionMinor Then
                                strIsMax = "Old"
                            ElseIf intMinor > intDisplayVersionMinor Then
                                strIsMax = "New"
                            ElseIf intBuild < intDisplayVersionBuild Then
                                strIsMax = "Old"
                            ElseIf intBuild > intDisplayVersionBuild Then
                                strIsMax = "New"
                            End If

                            If strIsMax <> "New" Then
                                blnCheck = False
                            End If
                        End If
                    End If
                End If
                If blnCheck = False Then
                    strErrNumber = "Skip"
                    blnSuccess = True
                    blnSkip = True
                Else

                    Dim CustomDLLInstNm = strExcCategory

                    Dim asmDll As [Assembly] = dictCustomDllList.Item(CustomDLLInstNm).Asm
                    Dim strDllName As String = dictCustomDllList.Item(CustomDLLInstNm).Name.Replace(".dll", "")

                    Dim newObject = asmDll.CreateInstance(strDllName + "." + CustomDLLInstNm)
                    Dim newMethod As MethodInfo

                    ' 指定のActionAppパスを得る
                    Dim strActionAppPath As String = clsPs.ReplaceVariable(ProcessNd.Attributes("RegistryDisplayName").Value, dictVariableList)

                    ' コマンドの取得
                    Dim strUninstallCommand As String = ""
                    Dim dirActionAppPath As String = clsDirectory.App_Directory + "\" + strFile
                    ' The whole File is read as Shift_JIS text, and that text is the uninstall
                    ' command line given to the DLL method.
                    Using sr2 As New StreamReader(dirActionAppPath, System.Text.Encoding.GetEncoding("shift_jis"))
                        strUninstallCommand = sr2.ReadToEnd()
                        sr2.Close()
                        sr2.Dispose()
                    End Using

                    Dim Message As String = ""
                    ' An empty command file fails the step without calling the DLL.
                    If strUninstallCommand = "" Then
                        Message = "実行を行うコマンドラインの取得ができませんでした。"
                    Else
                        newMethod = newObject.[GetType]().GetMethod(strId)
                        Message = newMethod.Invoke(newObject, New Object() {strActionAppPath, strUninstallCommand, strExeName})
                    End If

                    If Message <> "" Then
                        strResult = clsPs.ReplaceVariable(ProcessNd.SelectSingleNode("ExitCode[@Result='Fail']").Attributes("Message").Value + "(" + Message + ")", dictVariableList)
                        ' Uninstall failures always use "-1" instead of the Fail ExitCode's Value.
                        strErrNumber = "-1"
                        blnSuccess = False
                        clsFm.MessageShowWarning(strResult + "(" + Message + ")", "警告 [StepExecution]")
                    Else
                        strErrNumber = "0"
                        blnSuccess = True
                    End If
                End If
            ElseIf strExcCategory = "App" Then

                ' If a ".zip" of the program or of the argument file exists next to it, that
                ' archive is extracted into Temp_Directory and the path is pointed there. Without
                ' an archive, the App_Directory path stays.
                If blnZipDevelopment = True Then

                    Dim strExFilepath As String = clsDirectory.App_Directory + "\" + strFile + ".zip"
                    Dim strExCommand As String = clsDirectory.App_Directory + "\" + strId + ".zip"

                    If File.Exists(strExFilepath) Then
                        strFilepath = clsDirectory.Temp_Directory + "\" + strFile
                        clsPs.ZipDevelopment(strExFilepath, strFilepath)
                    End If

                    If File.Exists(strExCommand) Then
                        strCommand = clsDirectory.Temp_Directory + "\" + strId
                        clsPs.ZipDevelopment(strExCommand, strCommand)
                    End If

                End If

                ' The argument file's text, with variables replaced, becomes the command line for
                ' the program.
                Dim strAppCommand As String = clsPs.ReplaceVariable(clsPs.GetFileString(strCommand), dictVariableList)

                If strType = "SQLServer" Then

                    ' When SQLServerSeparate is "True", the program path is set to Temp_Directory.
                    ' Any old copy there is deleted, and the setup archive the user chose in
                    ' txtSQLSetupFilePath is extracted there afresh.
                    If Not (ProcessNd.Attributes("SQLServerSeparate") Is Nothing) Then
                        If ProcessNd.Attributes("SQLServerSeparate").Value = "True" Then
                            strFilepath = clsDirectory.Temp_Directory + "\" + ProcessNd.Attributes("File").Value
                            If File.Exists(strFilepath) Then
                                File.Delete(strFilepath)
                            End If
                            clsPs.SharpZipDevelopment(txtSQLSetupFilePath.Text, clsDirectory.Temp_Directory, "ZIP_PASSWORD_PLACEHOLDER", "")

                        End If
                    End If

                    ' SQL Server steps take their DLL class from the DllName attribute, because
                    ' ExcCategory holds "App" in this branch.
                    Dim strCustomDLLInstNm = ProcessNd.Attributes("DllName").Value

                    Dim asmDll As [Assembly] = dictCustomDllList.Item(strCustomDLLInstNm).Asm
                    Dim strDllName As String = dictCustomDllList.Item(strCustomDLLInstNm).Name.Replace(".dll", "")

                    Dim newObject = asmDll.CreateInstance(strDllName + "." + strCustomDLLInstNm)
                    Dim newMethod As MethodInfo = newObject.[GetType]().GetMethod("GetSQLServerPassword")

                    ' The password returned here replaces every %SAPWD% token in the command line.
                    Dim strSQLServerConPassword = newMethod.Invoke(newObject, Nothing)
                    ' 置き換え
                    strAppCommand = strAppCommand.Replace("%SAPWD%", strSQLServerConPassword)

                End If
                ' A non-empty ExeName replaces the program path entirely, without any
                ' App_Directory prefix.
                If strExeName <> "" Then
                    strFilepath = strExeName
                End If
                ' blnReboot, strResult and strErrNumber are passed in here together with the
                ' ExitCode nodes. Their values after the call are what this method reports.
                blnSuccess = clsPs.AppFileProcessStart(strFilepath, strAppCommand, ProcessWindowStyle.Normal, XmlNodeListExitCode, blnReboot, strResult, strErrNumber)

                ' A failed automatic SQL Server install can be retried interactively: only if
                ' ManualStartup is "True" and the user agrees, the same program runs again with no
                ' arguments.
                If strType = "SQLServer" And blnSuccess = False Then
                    If Not (ProcessNd.Attributes("ManualStartup") Is Nothing) Then
                        If ProcessNd.Attributes("ManualStartup").Value = "True" Then
                            If clsFm.MessageShowQuestion("SQLSERVERの自動インストールに失敗しました。" + vbCrLf + "手動インストールに切り替えて、SQLSERVERのインストールを実行しますか？", "SQLSERVER手動インストール") Then

                                blnSuccess = clsPs.AppFileProcessStart(strFilepath, Nothing, ProcessWindowStyle.Normal, XmlNodeListExitCode, blnReboot, strResult, strErrNumber)

                                If blnSuccess = True Then
                                    Dim strCustomDLLInstNm As String = ProcessNd.Attributes("DllName").Value

                                    Dim asmDll As [Assembly] = dictCustomDllList.Item(strCustomDLLInstNm).Asm
                                    Dim strDllName As String = dictCustomDllList.Item(strCustomDLLInstNm).Name.Replace(".dll", "")

                                    Dim newObject = asmDll.CreateInstance(strDllName + "." + strCustomDLLInstNm)
                                    ' A manual run that exits successfully still counts only if
                                    ' the DLL's service check returns an empty string.
                                    Dim newMethod As MethodInfo = newObject.[GetType]().GetMethod("SQLServerServiceCheck")

                                    ' SQLServerのサービスのチェック
                                    Dim strMessage As String
                                    Dim strServiceName As String = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Service/ServiceName").InnerText, dictVariableList)
                                    strMessage = newMethod.Invoke(newObject, New Object() {strServiceName})

                                    If strMessage <> "" Then
                                        'ユーザー操作を促すメッセージを処理終了メッセージに置き換える。
                                        strResult = strMessage
                                        ' The service message replaces the installer's result
                                        ' text, and the error number becomes "-1".
                                        strErrNumber = "-1"
                                        blnSuccess = False
                                        clsFm.MessageShowWarning(strMessage, "サービス確認")
                                    Else
                                        strErrNumber = "0"
                                        blnSuccess = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            ElseIf strExcCategory = "Cmd" Then
                ' Cmd steps use only the Id file. Its text, with variables replaced, is written to
                ' a .bat in Temp_Directory, run in a hidden window, and then deleted.
                Dim strCmdCommand = clsDirectory.App_Directory + "\" + strId

                If blnZipDevelopment = True Then
                    Dim strExCommand As String = clsDirectory.App_Directory + "\" + strId + ".zip"

                    If File.Exists(strExCommand) Then
                        strCmdCommand = clsDirectory.Temp_Directory + "\" + strId
                        clsPs.ZipDevelopment(strExCommand, strCmdCommand)
                    End If
                End If

                Dim strCmdFilepath As String = clsDirectory.Temp_Directory + "\" + strId + ".bat"
                clsPs.GetFileStringWriteFile(strCmdCommand, strCmdFilepath, dictVariableList)
                blnSuccess = clsPs.CmdFileProcessStart(strCmdFilepath, ProcessWindowStyle.Hidden, XmlNodeListExitCode, blnReboot, strResult, strErrNumber)
                ' If CmdFileProcessStart throws, this delete is skipped and the .bat file stays in
                ' Temp_Directory.
                File.Delete(strCmdFilepath)
            End If

            ' These form-level copies are what StepC reads to fill column 3.
            strSetupErrMessage = strResult
            strSetupErrNumber = strErrNumber

        Catch ex As Exception
            ShowMessageForm("指定の番号の処理でエラーが発生しました。", "StepExecution", "Warning", ex)
            Me.Close()
        End Try

    End Sub

    ' SQLSERVERインストールパスの変更確認
    Public Function ChangeSQLServerInstallPathArg() As String

        ' Returns an argument that starts with a space so it can be appended to a command line, or
        ' an empty string when the path is unchanged. For example, the path D:\SQL gives `
        ' /INSTANCEDIR="D:\SQL"`, with any quotes the user typed removed first.
        Dim Path_strResult As String = ""
        Dim xmlNdDefaultPath As XmlNode

        xmlNdDefaultPath = XmlNode_Step2.SelectSingleNode("DefaultSQLSetupPath")

        ' Any architecture other than "x86" is compared against the x64 default.
        If clsPs.GetArchitecture = "x86" Then
            ' The comparison is exact and case-sensitive, so the same folder written with a
            ' trailing backslash or different case still produces the argument.
            If txtSQLSetupPath.Text <> clsPs.ReplaceVariable(xmlNdDefaultPath.Attributes("x86").Value, dictVariableList) Then
                Path_strResult = " /INSTANCEDIR=" + """" + txtSQLSetupPath.Text.Replace("""", "") + """"
            End If
        Else
            If txtSQLSetupPath.Text <> clsPs.ReplaceVariable(xmlNdDefaultPath.Attributes("x64").Value, dictVariableList) Then
                Path_strResult = " /INSTANCEDIR=" + """" + txtSQLSetupPath.Text.Replace("""", "") + """"
            End If
        End If

        Return Path_strResult
    End Function

    ''' <summary>
    ''' An entry matches when it is "ANY" or equals TargetValue exactly, including case. An empty
    ''' list returns False.
    ''' </summary>
    Public Function CheckAddListViewArchitectureItem(ByVal CheckList() As String, ByVal TargetValue As String) As Boolean
        Dim blnResult = False

        For Each CheckItem As String In CheckList

            If CheckItem = "ANY" Then
                blnResult = True
                Exit For
            End If

            If CheckItem = TargetValue Then
                blnResult = True
                Exit For
            End If
        Next

        Return blnResult
    End Function

    ' TargetValue1はOS,TargetValue2はOSのバージョン
    Public Function CheckAddListViewOsItem(ByVal CheckList() As String, ByVal TargetValue1 As String, ByVal TargetValue2 As String) As Boolean
        Dim blnResult = False

        For Each CheckItem As String In CheckList

            If CheckItem = "ANY" Then
                blnResult = True
                Exit For
            End If

            ' An entry of the form "OS@ver" matches when the OS names are equal and the entry's
            ' version is greater than or equal to the running one, after "SP" is removed. For
            ' example, "X@2" matches OS "X" at version "SP1", because 1 is less than or equal to
            ' 2. No service pack counts as 0, as in TargetValueCheck's OS rule.
            If CheckItem.IndexOf("@") > -1 Then
                Dim arrCheckItem As String() = CheckItem.Split("@")
                Dim strTargetOS As String = arrCheckItem(0)
                ' A version that is not a number throws FormatException, and nothing in this
                ' method catches it.
                Dim dblTargetVer As Double = Double.Parse(arrCheckItem(1).Replace("SP", ""))

                Dim dblOSVer As Double = If(TargetValue2 = "", 0, Double.Parse(TargetValue2.Replace("SP", "")))

                If strTargetOS = TargetValue1 And dblTargetVer >= dblOSVer Then
                    blnResult = True
                    Exit For
                End If
                ' An entry containing "@" never falls through to the plain name test below. For
                ' example, "X@2" does not match OS "X" at version "SP3".
                Continue For
            End If

            ' An entry without "@" matches on the OS name alone, whatever the version.
            If CheckItem = TargetValue1 Then
                blnResult = True
                Exit For
            End If
        Next

        Return blnResult
    End Function

    'SystemDriveのチェック(セットアップが使用するシステムドライブを指定)
    Private Function CheckInstallDrive(ByVal Setupdrive As String, ByVal AddName As String) As Boolean
        Dim checkdrive As DriveInfo
        Dim blnResult = True
        checkdrive = New DriveInfo(Setupdrive)

        'ドライブの存在チェック
        If checkdrive Is Nothing Then
            clsFm.MessageShowWarning(AddName & "のインストール先に設定したドライブは、存在しません。" + vbCrLf + "設定したドライブを確認してください。", "インストール先の確認")
            blnResult = False
            'ドライブの有効チェック
        ElseIf Not Directory.Exists(checkdrive.Name) Then
            clsFm.MessageShowWarning(AddName & "のインストール先に設定したドライブは、存在しません。" + vbCrLf + "設定したドライブを確認してください。", "インストール先の確認")
            blnResult = False
            'ドライブタイプチェック
        ElseIf checkdrive.DriveType <> DriveType.Fixed Then
            clsFm.MessageShowWarning(AddName & "のインストール先に設定したドライブは、ハードディスクドライブではありません。" + vbCrLf + "設定したドライブを確認してください。", "インストール先の確認")
            blnResult = False

        Else
            ' The system-drive question is asked only on a fresh install. Upgrades accept the
            ' system drive without asking.
            If blnVersionUp = False Then
                ' Only the first character is compared with strSysDr, and the comparison is
                ' case-sensitive.
                Dim strGetSystemDr As String = Setupdrive.Substring(0, 1)
                If strSysDr = strGetSystemDr Then
                    Dim strMsgMessage As String = AddName & "のインストール先にシステムドライブが指定されています。" + vbCrLf + "よろしいですか？"
                    If Not clsFm.MessageShowQuestion(strMsgMessage, "インストール先の確認") Then
                        blnResult = False
                    End If
                End If
            End If
        End If

        Return blnResult
    End Function

    'TargetDrive(テストファイル書き込み用)の書き込みチェック
    Private Function CheckWriteTest(ByVal TargetPath As String, ByVal AddName As String) As Boolean
        ' Copies WriteTest.dummy from App_Directory into the nearest existing folder, then deletes
        ' the copy. Any exception, including a missing source file, is reported as a lack of write
        ' permission.
        Dim blnResult = True
        Dim strReadDir As String = clsDirectory.App_Directory + "\WriteTest.dummy"
        Dim strTargetpath As String = TargetPath
        ' Walks up from the target toward its root and tests the first folder that exists. The
        ' loop runs one more time than there are path segments. For example, "D:\A\B" tries
        ' D:\A\B, then D:\A, then D:\. If no level exists, True is returned without any test.
        Dim intLoop As Integer = TargetPath.Split("\"c, "/"c).Length

        For index As Int32 = 0 To intLoop

            If Directory.Exists(strTargetpath) Then
                Try
                    ' テストファイルのコピー
                    Dim strTestFilePath As String = strTargetpath + "\WriteTest.dummy"
                    ' Overwrite is allowed, so a test file left behind by an earlier run does not
                    ' cause a failure.
                    File.Copy(strReadDir, strTestFilePath, True)
                    ' コピーファイルの存在チェック
                    If File.Exists(strTestFilePath) Then
                        ' 存在したらファイルの削除
                        File.Delete(strTestFilePath)
                    End If
                Catch ex As Exception
                    clsFm.MessageShowWarning(AddName & "のインストール先に設定したフォルダに対して、書き込み権限がありません。" + vbCrLf + "選択したフォルダの書き込み権限を確認してください。", "インストール先の確認")
                    blnResult = False
                End Try
                ' Only the first existing folder is tested, whether the test passes or fails.
                Exit For
            End If

            ' Moves to the parent folder.
            strTargetpath = Path.GetDirectoryName(strTargetpath)
        Next
        ' Above the root, GetDirectoryName yields Nothing and Directory.Exists returns False for
        ' it, so any remaining passes change nothing.
        Return blnResult
    End Function

End Class
