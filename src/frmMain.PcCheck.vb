' Drives the setup wizard's step screens, checks the license input and builds the step 3 table
' that compares this PC against requirements read from XML. SetListViewStep3 walks the child nodes
' of XmlNode_Step3's ListView node and sends each one to TargetValueCheck, which returns pass or
' fail and fills a shown value and a warning string through its ByRef arguments. Both routines use
' form-level state: the drive letters strInstDr, strSqlInstDr and strSysDr, the blnVersionUp flag,
' docSettingXml, dictVariableList and dictCustomDllList. SetListViewStep3 sets strInstDr and
' strSqlInstDr itself, so the drive checks depend on it running first. ChangePanelControl reads
' intSelectStepNumber and shows the matching panel, menu labels and navigation buttons.
Imports System.IO
Imports System.Xml
Imports System.Math
Imports System.Reflection
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "関数"

#Region "パネル制御"

    ''' <summary>
    ''' ウィザード画面内容変更
    ''' </summary>
    Private Sub ChangePanelControl(ByVal Type As String)
        ' Shows the panel for intSelectStepNumber (1 to 6), docks it to fill the form and
        ' highlights that step's menu label while resetting the labels of the steps next to it.
        ' Every branch takes the back color from the BackColor attribute of XmlNode_Step1. A step
        ' number outside 1 to 6 changes no panel and falls to the last Else below, which enables
        ' both buttons.
        Dim Color As Color

        If intSelectStepNumber = 1 Then
            Color = Color.FromName(XmlNode_Step1.Attributes("BackColor").Value)
            clsPs.PanelControlDock(pnlStep1, DockStyle.Fill, Color)
            clsPs.SelectLabel(lblStep1Menu, 11)
            clsPs.ResetLabel(lblStep2Menu, 11)
        ElseIf intSelectStepNumber = 2 Then
            Color = Color.FromName(XmlNode_Step1.Attributes("BackColor").Value)
            clsPs.PanelControlDock(pnlStep2, DockStyle.Fill, Color)
            clsPs.SelectLabel(lblStep2Menu, 11)
            clsPs.ResetLabel(lblStep1Menu, 11)
            clsPs.ResetLabel(lblStep3Menu, 11)
        ElseIf intSelectStepNumber = 3 Then
            Color = Color.FromName(XmlNode_Step1.Attributes("BackColor").Value)
            clsPs.PanelControlDock(pnlStep3, DockStyle.Fill, Color)
            clsPs.SelectLabel(lblStep3Menu, 11)
            clsPs.ResetLabel(lblStep2Menu, 11)
            clsPs.ResetLabel(lblStep4Menu, 11)
        ElseIf intSelectStepNumber = 4 Then
            Color = Color.FromName(XmlNode_Step1.Attributes("BackColor").Value)
            clsPs.PanelControlDock(pnlStep4, DockStyle.Fill, Color)
            clsPs.SelectLabel(lblStep4Menu, 11)
            clsPs.ResetLabel(lblStep3Menu, 11)
            clsPs.ResetLabel(lblStep5Menu, 11)
        ElseIf intSelectStepNumber = 5 Then
            Color = Color.FromName(XmlNode_Step1.Attributes("BackColor").Value)
            clsPs.PanelControlDock(pnlStep5, DockStyle.Fill, Color)
            clsPs.SelectLabel(lblStep5Menu, 11)
            clsPs.ResetLabel(lblStep4Menu, 11)
            clsPs.ResetLabel(lblStep6Menu, 11)
        ElseIf intSelectStepNumber = 6 Then
            Color = Color.FromName(XmlNode_Step1.Attributes("BackColor").Value)
            clsPs.PanelControlDock(pnlStep6, DockStyle.Fill, Color)
            clsPs.SelectLabel(lblStep6Menu, 11)
            clsPs.ResetLabel(lblStep5Menu, 11)
            ' Reaching the last step clears the changed flag.
            blnChanged = False
        End If

        ' Step 1 only disables Previous and puts focus on Next; Next keeps whatever Enabled state
        ' it already had.
        If intSelectStepNumber = 1 Then
            cmdPrevious.Enabled = False
            cmdNext.Select()
        ElseIf intSelectStepNumber = 5 Then
            cmdPrevious.Enabled = False
            If blnSetupComplete = False Then
                cmdNext.Enabled = False
            Else
                cmdNext.Enabled = True
            End If
        ElseIf intSelectStepNumber = 6 Then
            ' Step 6 is the end of the wizard, so both buttons are disabled.
            cmdNext.Enabled = False
            cmdPrevious.Enabled = False
        Else
            cmdPrevious.Enabled = True
            cmdNext.Enabled = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' ライセンス周りの整合性チェック
    ''' </summary>
    Private Function LicenseSettingCheck() As Boolean
        ' Returns False and shows a warning when the license input does not fit strLicenseMode.
        ' File mode needs a non-empty path to an existing file, and Code mode needs non-empty
        ' text. Any other mode value always passes.
        If txtLicense.Text = "" And strLicenseMode = "File" Then
            clsFm.MessageShowWarning("ライセンスファイルが未選択です。" & vbCrLf & "ライセンスファイルを読み込んでください。", "警告")
            Return False
        ElseIf Not System.IO.File.Exists(txtLicense.Text) And strLicenseMode = "File" Then
            clsFm.MessageShowWarning("ライセンスファイルが存在しません。" & vbCrLf & "再度、ライセンスファイルを確認してください。", "警告")
            Return False
        ElseIf txtLicense.Text = "" And strLicenseMode = "Code" Then
            clsFm.MessageShowWarning("ライセンス番号が未入力です。" & vbCrLf & "ライセンス番号を入力してください。", "警告")
            Return False
        Else
            Return True
        End If
    End Function

#Region "チェック周り"

    ''' <summary>
    ''' PC構成チェック
    ''' </summary>
    ''' <param name="Type">チェックタイプ</param>
    ''' <param name="TargetValue">推奨値</param>
    ''' <param name="TargetCategory">対象グループ(.Net Framework用)</param>
    ''' <param name="ClassName">追加するカスタムチェック用クラス名</param>
    ''' <param name="MethodName">実行するカスタムチェック用メソッド名</param>
    ''' <param name="RefValue">判定値</param>
    ''' <param name="RefWarning">警告の判定値。</param>
    Private Function TargetValueCheck(ByVal Type As String, ByVal TargetValue As String, ByVal TargetCategory As String, ByVal ClassName As String, ByVal MethodName As String, ByRef RefValue As String, ByRef RefWarning As String) As Boolean
        ' Stays False unless a branch below proves the requirement is met. Each branch is chosen
        ' by Type and compares live PC data with TargetValue. RefValue receives the text shown as
        ' the result, and RefWarning receives a marker that the caller turns into a message.
        Dim blnOK As Boolean = False

        '値をセット
        Dim TmpTargetValue() As String = TargetValue.Split(";"c)

        ' TargetValue can hold several alternatives separated by ";". The check passes if any
        ' group reported by GetSecurityGroup exactly equals any of them.
        If Type = "Security" Then
            'セキュリティー

            Dim AryList As System.Collections.ArrayList = clsPs.GetSecurityGroup()

            For Each TmpTargetValue2 In TmpTargetValue
                ' Each pass lists the PC's groups again, so only the last pass's list is kept.
                RefValue = ""
                For Each Entry In AryList
                    If TmpTargetValue2 = Entry.ToString Then
                        blnOK = True
                    End If
                    If RefValue <> "" Then
                        RefValue = RefValue & ";"
                    End If
                    RefValue = RefValue & Entry.ToString
                Next
            Next
        ElseIf Type = "OS" Then
            'OS
            Dim RefOsVersion As String = ""

            ' The shown value is always the current OS name plus its service pack, whether or not
            ' the check passes.
            RefValue = clsGlobal.MyOsVersionName & " " & clsGlobal.MyServicePackVersion
            For Each TmpValue As String In TmpTargetValue

                ' An alternative written as "Name@SPn" needs that OS name and at least service
                ' pack n. For example, with "Name@SP1" and an installed "SP2", 1 <= 2 passes. An
                ' empty installed service pack counts as 0.
                If TmpValue.IndexOf("@") > -1 Then
                    Dim TmpValue2 As String() = TmpValue.Split("@"c)
                    Dim OsName As String = TmpValue2(0)
                    ' Removing "SP" leaves the number, so the part after "@" must parse as a
                    ' Double once "SP" is gone, or Double.Parse throws.
                    Dim OsVersion As Double = Double.Parse(TmpValue2(1).Replace("SP", ""))
                    Dim ServicePack As Double = 0
                    If clsGlobal.MyServicePackVersion <> "" Then
                        ServicePack = Double.Parse(clsGlobal.MyServicePackVersion.Replace("SP", ""))
                    End If

                    If OsName = clsGlobal.MyOsVersionName And OsVersion <= ServicePack Then
                        blnOK = True
                        Exit For
                    End If
                ElseIf TmpValue = clsGlobal.MyOsVersionName Then
                    blnOK = True
                    Exit For
                End If
            Next
        ElseIf Type = "Architecture" Then
            'PCのビット数

            Dim GetValue As String = clsPs.GetArchitecture()

            ' RefValue is set only on a match, so a failed check keeps the value the caller passed
            ' in.
            For Each TmpTargetValue2 In TmpTargetValue
                If TmpTargetValue2 = GetValue Then
                    blnOK = True
                    RefValue = GetValue
                End If
            Next
        ElseIf Type = "Memory" Then
            'メモリー

            Dim GetValue As Double = My.Computer.Info.TotalPhysicalMemory / 1024 / 1024
            ' "A@B" means recommended A MB and minimum B MB. Reaching A passes cleanly. Being
            ' above B but below A passes with the "警告" marker, which the caller shows in orange.
            If TargetValue.IndexOf("@") > -1 Then

                Dim TmpValue() As String = TargetValue.Split("@"c)

                Dim TargetValue1 As Double = Double.Parse(TmpValue(0))
                Dim TargetValue2 As Double = Double.Parse(TmpValue(1))

                ' Total physical memory in MB is rounded up to a whole number by Ceiling, so
                ' 8079.3 becomes 8080 before the comparison.
                GetValue = GetValue * 10
                GetValue = GetValue / 10
                GetValue = Ceiling(GetValue)

                If GetValue >= TargetValue1 Then
                    blnOK = True
                ElseIf GetValue > TargetValue2 Then
                    RefWarning = "警告"
                    blnOK = True
                End If

                ' The shown value is the whole MB figure, such as "8080MB".
                RefValue = GetValue.ToString & "MB"


            Else
                Dim TargetValue1 As Double = Double.Parse(TargetValue)


                GetValue = GetValue * 10
                GetValue = GetValue / 10
                GetValue = Ceiling(GetValue)

                If GetValue >= TargetValue1 Then
                    blnOK = True
                End If

                RefValue = GetValue.ToString & "MB"

            End If
        ElseIf Type = "SystemDrive" Then
            'システムドライブ空き領域チェック

            Dim MyDrive As New System.IO.DriveInfo(strSysDr) 'システムドライブ
            ' Free space is compared in MB against "A@B" (recommended@minimum) or a single
            ' minimum, in the same way as the memory check.
            Dim GetValue As Double = MyDrive.TotalFreeSpace / 1024 / 1024

            If TargetValue.IndexOf("@") > -1 Then

                Dim TmpValue() As String = TargetValue.Split("@"c)

                Dim TargetValue1 As Double = Double.Parse(TmpValue(0))
                Dim TargetValue2 As Double = Double.Parse(TmpValue(1))

                If GetValue >= TargetValue1 Then
                    blnOK = True
                ElseIf GetValue >= TargetValue2 Then
                    RefWarning = "警告"
                    blnOK = True
                End If
                ' After the comparison, the MB figure becomes GB cut down to one decimal place.
                ' For example, 15360.7 MB / 1024 = 15.0007, times 10 = 150.007, floored to 150,
                ' divided by 10 = 15, which is shown as "15GB".
                GetValue = GetValue / 1024
                GetValue = GetValue * 10
                GetValue = Floor(GetValue)
                GetValue = GetValue / 10
                RefValue = GetValue.ToString & "GB"

            Else
                Dim TargetValue1 As Double = Double.Parse(TargetValue)

                If GetValue >= TargetValue1 Then
                    blnOK = True
                End If
                GetValue = GetValue / 1024
                GetValue = GetValue * 10
                GetValue = Floor(GetValue)
                GetValue = GetValue / 10
                RefValue = GetValue.ToString & "GB"

            End If
        ElseIf Type = "InstallDrive" Then
            'インストールドライブ空き領域チェック

            Dim MyDrive As New System.IO.DriveInfo(strInstDr) 'インストールドライブ
            ' Same steps as the system drive check, but on strInstDr, the first character of the
            ' setup path taken in SetListViewStep3.
            Dim GetValue As Double = MyDrive.TotalFreeSpace / 1024 / 1024

            If TargetValue.IndexOf("@") > -1 Then

                Dim TmpValue() As String = TargetValue.Split("@"c)

                Dim TargetValue1 As Double = Double.Parse(TmpValue(0))
                Dim TargetValue2 As Double = Double.Parse(TmpValue(1))

                If GetValue >= TargetValue1 Then
                    blnOK = True
                ElseIf GetValue >= TargetValue2 Then
                    RefWarning = "警告"
                    blnOK = True
                End If
                GetValue = GetValue / 1024
                GetValue = GetValue * 10
                GetValue = Floor(GetValue)
                GetValue = GetValue / 10
                RefValue = GetValue.ToString & "GB"
            Else
                Dim TargetValue1 As Double = Double.Parse(TargetValue)

                If GetValue >= TargetValue1 Then
                    blnOK = True
                End If
                GetValue = GetValue / 1024
                GetValue = GetValue * 10
                GetValue = Floor(GetValue)
                GetValue = GetValue / 10
                RefValue = GetValue.ToString & "GB"
            End If
        ElseIf Type = "SQLServerInstallDrive" Then
            'SQLServerインストールドライブ空き領域チェック

            Dim MyDrive As New System.IO.DriveInfo(strSqlInstDr) 'SQLServerインストールドライブ
            ' Same steps again, on strSqlInstDr, the first character of the SQL Server setup path.
            Dim GetValue As Double = MyDrive.TotalFreeSpace / 1024 / 1024

            If TargetValue.IndexOf("@") > -1 Then

                Dim TmpValue() As String = TargetValue.Split("@"c)

                Dim TargetValue1 As Double = Double.Parse(TmpValue(0))
                Dim TargetValue2 As Double = Double.Parse(TmpValue(1))

                If GetValue >= TargetValue1 Then
                    blnOK = True
                ElseIf GetValue >= TargetValue2 Then
                    RefWarning = "警告"
                    blnOK = True
                End If
                GetValue = GetValue / 1024
                GetValue = GetValue * 10
                GetValue = Floor(GetValue)
                GetValue = GetValue / 10
                RefValue = GetValue.ToString & "GB"
            Else
                Dim TargetValue1 As Double = Double.Parse(TargetValue)

                If GetValue >= TargetValue1 Then
                    blnOK = True
                End If
                GetValue = GetValue / 1024
                GetValue = GetValue * 10
                GetValue = Floor(GetValue)
                GetValue = GetValue / 10
                RefValue = GetValue.ToString & "GB"
            End If
        ElseIf Type = "WindowsInstaller" Then
            'WindowsInstaller

            Dim TargetInstallerVersion As Double = Double.Parse(TargetValue)
            ' A returned version of 0 is treated as not installed, and the check then fails.
            Dim GetWindowsInstallerVersion As Double = clsPs.GetWindowsInstallerVersion()

            Dim DotNum As String = GetWindowsInstallerVersion.ToString '出力用

            ' A whole-number version such as 5 prints as "5", so ".0" is added to show "5.0". A
            ' value like 4.5 is left as it is.
            If DotNum.Length = 1 Then
                DotNum = DotNum & ".0"
            End If

            If GetWindowsInstallerVersion = 0 Then
                RefValue = "WindowsInstallerは、インストールされていません"
            Else
                RefValue = "WindowsInstaller" & DotNum & "がインストール済みです"
                If GetWindowsInstallerVersion >= TargetInstallerVersion Then
                    blnOK = True
                End If
            End If
        ElseIf Type = ".Net Framework" Then
            'DotFrameWork

            Dim TargetDoubleVersion As Double = Double.Parse(TargetValue)

            ' This default stays unless a matching entry is found.
            RefValue = "インストールされていません"

            Dim ReturnList As List(Of String()) = clsPs.NetFrameworkVersion()

            For Each ValueArray As String() In ReturnList

                ' Each entry is read as version in element 0, Japanese pack flag in element 1 and
                ' category in element 2. Entries with an empty version are skipped.
                If ValueArray(0) <> "" Then
                    Dim GetVersion As Double = Double.Parse(ValueArray(0))
                    Dim getCategory As String = ValueArray(2)

                    ' The version and the category must both match exactly. SetListViewStep3
                    ' passes an empty category, so from there only entries with an empty element 2
                    ' can match.
                    If GetVersion = TargetDoubleVersion AndAlso getCategory = TargetCategory Then
                        blnOK = True
                        RefValue = ".Net Framework" & ValueArray(0) & "は、インストール済みです。"
                        Exit For
                    End If
                End If
            Next

        ElseIf Type.IndexOf("JPN LanguagePack") > -1 Then
            '日本語LanguagePack

            Dim TargetDoubleVersion As Double = Double.Parse(TargetValue)

            RefValue = "インストールされていません"

            ' Uses the same version list as the .Net Framework check, but requires element 1 to be
            ' "JPN_Installed" instead of a category match.
            Dim ReturnList As List(Of String()) = clsPs.NetFrameworkVersion()

            For Each ValueArray As String() In ReturnList

                If ValueArray(0) <> "" Then
                    Dim GetVersion As Double = Double.Parse(ValueArray(0))

                    If GetVersion = TargetDoubleVersion AndAlso ValueArray(1) = "JPN_Installed" Then
                        blnOK = True
                        RefValue = ".Net Framework" & ValueArray(0) & "日本語 LanguagePackは、インストール済みです。"
                        Exit For
                    End If
                End If
            Next
        ElseIf Type.IndexOf("SQLServerServiceCheck") > -1 Then
            ' 対象のSQLServerServiceがメニューで指定されたアカウントでインストールされている事を確認する

            blnOK = True

            ' The service name comes from the settings XML after variable replacement, and its
            ' registry key under Services is opened read-only.
            Dim strServiceName = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Service/ServiceName").InnerText, dictVariableList)

            Dim strKeyName = "SYSTEM\CurrentControlSet\services\" & strServiceName
            ' No key means the service is not registered, and the check fails.
            Dim rkOpen As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strKeyName, False)

            If rkOpen Is Nothing Then
                RefValue = "対象サービスがありません"
                blnOK = False
            Else

                Dim strObjectName = CStr(rkOpen.GetValue("ObjectName"))

                ' An account that does not contain "LocalSystem" still passes, but is marked
                ' "警告（サービス）", which the caller turns into an orange reinstall message.
                If strObjectName.IndexOf("LocalSystem") = -1 Then
                    RefWarning = "警告（サービス）"
                End If

                RefValue = strObjectName
                blnOK = True
            End If

            If rkOpen IsNot Nothing Then
                rkOpen.Close()
            End If

        ElseIf Type.IndexOf("SQLServerCheck") > -1 Then
            '対象のSQLServerがインストールされている事を確認する

            blnOK = True

            ' Runs three stages in order, each only while blnOK is still True: start the service,
            ' connect to the instance, then confirm mixed authentication. The first failure sets
            ' RefWarning and skips the rest.
            If blnOK = True Then
                '★１．対象のSQLServerServiceが起動できる事を確認する

                Dim strServiceName = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Service/ServiceName").InnerText, dictVariableList)

                ' A stopped service is started and waited on for up to 300000000 ticks of 100 ns,
                ' which is 30 seconds. A timeout throws and lands in the general Catch below.
                Dim sc1 As New System.ServiceProcess.ServiceController(strServiceName)
                Try
                    If sc1.Status = System.ServiceProcess.ServiceControllerStatus.Stopped Then
                        sc1.Start()
                        sc1.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Running, New TimeSpan(300000000L))

                        If sc1.Status = System.ServiceProcess.ServiceControllerStatus.Stopped Then
                            RefWarning = "SQLServerのサービスを開始できませんでした。"
                        End If
                    End If
                Catch ioex As InvalidOperationException
                    ' Reading Status on a service name that does not exist raises
                    ' InvalidOperationException, which is reported as a missing service.
                    RefWarning = "SQLServerのサービスが存在しません"
                Catch ex As Exception
                    RefWarning = "SQLServerのサービス起動確認に失敗しました"
                End Try

                ' Any warning from this stage fails the check.
                If RefWarning <> "" Then
                    blnOK = False
                End If

            End If

            If blnOK = True Then
                '★２．対象のSQLServerインスタンスに接続できることを確認

                Dim strConnectionString As String = clsPs.GetConnectionString(clsFile.Setting_Xml)

                '変数置換
                strConnectionString = clsPs.ReplaceVariable(strConnectionString, dictVariableList)

                Dim intErrorNo As Integer = 0
                Dim strErrorMsg As String = Nothing
                Dim cn As SqlClient.SqlConnection = Nothing

                Try
                    ' A first connection attempt that succeeds skips the fallback. Otherwise the
                    ' code tries again as sa, and the password comes from a custom DLL when
                    ' ClassName and MethodName are both set.
                    If Not clsPs.ConnectionOpen(cn, strConnectionString, intErrorNo, strErrorMsg) Then
                        Dim strSAPassword As String = ""

                        '接続出来なかった場合

                        '接続するアカウントを作成
                        '★Dllがある場合、実行する
                        If Not ClassName = "" And Not MethodName = "" Then
                            ' The DLL is found by ClassName in dictCustomDllList. Its type name is
                            ' the DLL file name without ".dll", a dot and ClassName. The named
                            ' instance method is called with no arguments, and its result is used
                            ' as the password, which stays empty when no DLL is set.
                            Dim asm As Assembly = dictCustomDllList(ClassName).Asm
                            Dim namespaceName As String = dictCustomDllList(ClassName).Name.Replace(".dll", "")
                            Dim obj As Object = asm.CreateInstance(namespaceName + "." + ClassName)
                            Dim cm As System.Reflection.MethodInfo = obj.GetType.GetMethod(MethodName)
                            strSAPassword = CStr(cm.Invoke(obj, Nothing))
                        End If

                        '新しくSQLServerの接続の仕方を作成
                        Dim strSqlServerUserAccount As String = strConnectionString.Replace("Integrated Security=SSPI;", "") & "User ID = sa;PWD = " & strSAPassword & ";"

                        ' The sa keys are appended directly after the connection string with
                        ' "Integrated Security=SSPI;" removed, so the remaining string needs to
                        ' end with ";" for the new keys to stay separate.
                        If Not clsPs.ConnectionOpen(cn, strSqlServerUserAccount, intErrorNo, strErrorMsg) Then
                            blnOK = False
                            '接続できなかった場合
                            Select Case intErrorNo
                                ' Error number -1 from ConnectionOpen is reported as a missing
                                ' instance, and any other number as a login the server refuses.
                                Case -1
                                    RefWarning = "SQLServerの対象のインスタンスが存在しません"
                                Case Else
                                    RefWarning = "SQLServerに接続可能なユーザーではありません"
                            End Select
                        End If

                    End If
                Catch ex As Exception
                    blnOK = False
                    RefWarning = "SQLServerの接続確認に失敗しました"
                Finally
                    ' The connection is closed here on every path, including success and
                    ' exceptions.
                    clsPs.ConnectionClose(cn)
                End Try

            End If

            If blnOK = True Then
                '★３．対象のSQLServerが混合認証である事を確認する

                Dim strKeyPath = "SOFTWARE\Microsoft\Microsoft SQL Server\"

                Dim strInstanceKey = strKeyPath & "Instance Names\SQL\"

                ' The instance ID is the value named after %SetInstanceName% under "Instance
                ' Names\SQL", read first from the 64-bit registry path.
                Dim rkOpen As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strInstanceKey, False)

                '値置換
                Dim strTargetInstance = clsPs.ReplaceVariable("%SetInstanceName%", dictVariableList)

                'REG_SZを取得する
                Dim strInstanceName As String = Nothing
                If rkOpen IsNot Nothing Then
                    strInstanceName = CStr(rkOpen.GetValue(strTargetInstance))
                End If

                Dim strInstanceID As String = ""

                ' When the 64-bit path has no value, the Wow6432Node path is tried. strKeyPath
                ' keeps whichever path was last tried, and the MSSQLServer key below is built from
                ' it.
                If strInstanceName Is Nothing Then
                    '32bit
                    strKeyPath = "SOFTWARE\Wow6432Node\Microsoft\Microsoft SQL Server\"

                    strInstanceKey = strKeyPath & "Instance Names\SQL\"

                    rkOpen = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strInstanceKey, False)

                    '値置換
                    strTargetInstance = clsPs.ReplaceVariable("%SetInstanceName%", dictVariableList)

                    'REG_SZを取得する
                    If rkOpen IsNot Nothing Then
                        strInstanceName = CStr(rkOpen.GetValue(strTargetInstance))
                    End If

                    If strInstanceName IsNot Nothing Then
                        strInstanceID = strInstanceName
                    End If
                Else

                    strInstanceID = strInstanceName

                End If


                If strInstanceID <> "" Then

                    'キー名作成
                    Dim strTargetKeyPath = strKeyPath & strInstanceID & "\MSSQLServer"

                    ' The key is built as strKeyPath, the instance ID and "\MSSQLServer", and its
                    ' LoginMode value is read from there.
                    Dim rk2 As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strTargetKeyPath, False)

                    If Not rk2 Is Nothing Then

                        Dim strLoginMode As String = rk2.GetValue("LoginMode").ToString

                        ' In SQL Server, LoginMode 2 means mixed Windows and SQL authentication.
                        ' Any other value fails the check.
                        If strLoginMode <> "2" Then
                            blnOK = False
                            RefWarning = "サーバー認証モードが混合認証ではありません"
                        End If
                    Else
                        blnOK = False
                        RefWarning = "対象のSQLServerが見つかりませんでした。"
                    End If
                Else
                    blnOK = False
                    RefWarning = "対象のSQLServerが見つかりませんでした。"
                End If

            End If

            ' On success any earlier marker is cleared, so the caller shows the normal
            ' Description. On failure the warning text is kept, and the caller shows it as the
            ' message.
            If blnOK = True Then
                RefWarning = ""
                RefValue = "接続可能"
            Else
                RefValue = "接続エラー"
            End If
        End If
        Return blnOK
    End Function

    ''' <summary>
    ''' Fills lvwPcComposition with one row per check node and returns False if any check fails.
    ''' Warnings and skipped checks do not change the result. The two path text boxes must not be
    ''' empty, because their first character is taken as a drive letter.
    ''' </summary>
    Private Function SetListViewStep3() As Boolean
        Dim blnOK As Boolean = True
        lvwPcComposition.Items.Clear()

        ' These fields are read by TargetValueCheck's install drive checks, so they must be set
        ' before the loop.
        strInstallPath = txtSetupPath.Text
        strInstDr = txtSetupPath.Text.Substring(0, 1)
        strSqlInstDr = txtSQLSetupPath.Text.Substring(0, 1)

        ' XML comment nodes are skipped. The Type, Name, TargetValue, Description and
        ' NGDescription attributes are read without a null check, so every other child node must
        ' have them.
        For Each xmsNode As XmlNode In XmlNode_Step3.SelectSingleNode("ListView")

            '例外制御
            If xmsNode.Name = "#comment" Then
                Continue For
            End If

            Dim Type As String = xmsNode.Attributes("Type").Value

            ' The placeholders %Dr%, %SysDr% and %SqlDr% in a row name become the install, system
            ' and SQL Server drive letters.
            Dim ItemName As String = xmsNode.Attributes("Name").Value.Replace("%Dr%", strInstDr)
            ItemName = ItemName.Replace("%SysDr%", strSysDr)
            ItemName = ItemName.Replace("%SqlDr%", strSqlInstDr)

            ' During a version-up, both SQL Server checks are dropped completely, so they get no
            ' row at all.
            If blnVersionUp = True And Type = "SQLServerCheck" Then
                'バージョンアップ時は、SQLServerCheckは実施しない
                Continue For
            End If

            If blnVersionUp = True And Type = "SQLServerServiceCheck" Then
                'バージョンアップ時は、SQLServerServiceCheckは実施しない
                Continue For
            End If

            Dim TargetValue As String = xmsNode.Attributes("TargetValue").Value

            Dim Description As String = xmsNode.Attributes("Description").Value
            Dim NGDescription As String = xmsNode.Attributes("NGDescription").Value
            Dim RefValue As String = ""
            Dim RefWarning As String = ""

            'カスタムチェック用 Dllクラス名
            Dim ClassName As String = ""
            ' The optional attributes default to empty, or False for VersionupSkip, when they are
            ' missing.
            If IsNothing(xmsNode.Attributes("ClassName")) = False Then
                ClassName = xmsNode.Attributes("ClassName").Value
            End If

            'カスタムチェック用 Dllメソッド名
            Dim MethodName As String = ""
            If IsNothing(xmsNode.Attributes("MethodName")) = False Then
                MethodName = xmsNode.Attributes("MethodName").Value
            End If

            Dim VisibleFalseOs As String = ""
            If IsNothing(xmsNode.Attributes("VisibleFalseOs")) = False Then
                VisibleFalseOs = xmsNode.Attributes("VisibleFalseOs").Value
            End If

            Dim VersionupSkip As Boolean = False
            If IsNothing(xmsNode.Attributes("VersionupSkip")) = False Then
                VersionupSkip = Boolean.Parse(xmsNode.Attributes("VersionupSkip").Value)
            End If

            Dim CResults As String = ""
            Dim Message As String = ""
            Dim ResultsDescription As String = ""
            Dim ForeColor As Color = Color.Red

            ' A VersionupSkip node still gets a row during a version-up, marked "対象外" in
            ' yellow-green, but its check does not run.
            If blnVersionUp = True And VersionupSkip = True Then
                Message = "バージョンアップ時は、チェック対象外です。"
                CResults = "対象外"
                ForeColor = Color.YellowGreen
            Else
                ' CResults receives the measured value and ResultsDescription the warning marker.
                ' The colors mean blue for a pass, orange for a pass with a warning and red for a
                ' fail.
                If TargetValueCheck(Type, TargetValue, "", ClassName, MethodName, CResults, ResultsDescription) = True Then
                    ' Only the memory and drive checks set "警告", so any type other than Memory
                    ' gets the free-space wording.
                    If ResultsDescription = "警告" Then
                        If Type = "Memory" Then
                            Message = "【警告】メモリが不足しています。推奨のメモリのPCを確保してください。"
                        Else
                            Message = "【警告】空容量が不足しています。推奨の容量を確保してください。"
                        End If
                        ForeColor = Color.Orange


                    ElseIf ResultsDescription = "警告（サービス）" Then

                        Message = "指定したアカウントでSQLServerがインストールされていません。インストール途中で、エラーが発生する可能性があります。SQLServerを" &
                                  "再インストールしてください。"
                        ForeColor = Color.Orange
                    Else
                        ' A clean pass shows the node's Description.
                        Message = Description
                        ForeColor = Color.Blue
                    End If


                Else
                    ' A single failure makes the whole step fail and shows the NGDescription.
                    Message = NGDescription
                    blnOK = False
                    ForeColor = Color.Red
                End If

            End If

            Dim lvi As New ListViewItem(ItemName)
            lvi.ForeColor = ForeColor
            lvi.UseItemStyleForSubItems = False

            Dim BodyFont As New Font("MS UI Gothic", 9, FontStyle.Regular)

            ' The recommended column shows the recommended value plus 1 MB. For example,
            ' "4096@2048" shows "4097MB". The recommended part must be a whole number, or
            ' Integer.Parse throws.
            If Type = "Memory" Then
                If TargetValue.IndexOf("@") > -1 Then
                    Dim TmpTargetValue() As String = TargetValue.Split("@"c)

                    Dim RecommendedValue As Double = Double.Parse(TmpTargetValue(0))

                    TargetValue = (Integer.Parse(CStr(RecommendedValue)) + 1).ToString & "MB"
                Else
                    TargetValue = (Integer.Parse(TargetValue) + 1).ToString & "MB"
                End If
            ElseIf Type = "SystemDrive" Or Type = "InstallDrive" Or Type = "SQLServerInstallDrive" Then
                ' The recommended part plus 1 MB is turned into GB and cut to one decimal place.
                ' For example, "20480@10240" gives 20481 / 1024 = 20.0009, which becomes 200 after
                ' multiplying by 10 and flooring, and is shown as "20GB".
                Dim TmpTargetValue() As String = TargetValue.Split("@"c)

                Dim RecommendedValue As Double = Double.Parse(TmpTargetValue(0)) + 1
                RecommendedValue = RecommendedValue / 1024
                RecommendedValue = RecommendedValue * 10
                RecommendedValue = Floor(RecommendedValue)
                RecommendedValue = RecommendedValue / 10
                ' A recommendation below about 102 MB floors to 0, so it is shown as "0.1GB"
                ' rather than "0GB". For example, "50" gives 51 / 1024 * 10 = 0.498, which floors
                ' to 0.
                If RecommendedValue = 0 Then
                    TargetValue = "0.1GB"
                Else
                    TargetValue = RecommendedValue.ToString & "GB"
                End If
            ElseIf Type = "SQLServerCheck" Then
                '★SQLServerの警告を追記する

                If ResultsDescription <> "" Then
                    ' A failed SQL Server check shows its specific warning in place of
                    ' NGDescription.
                    Message = ResultsDescription
                End If
            ElseIf Type = "OS" Then
                '@を" "に置き換える
                TargetValue = TargetValue.Replace("@", " ")

                'OSの場合、バージョンアップ時スキップOSの列がある場合、除外する。
                If VisibleFalseOs <> "" Then
                    ' The "@" has already been replaced by a space here, so each entry in
                    ' VisibleFalseOs must be written in that spaced form. Each entry is removed
                    ' first with its trailing ";" and then without it. For example, "A SP1;B" with
                    ' hidden "A SP1" becomes "B".
                    Dim TmpVisibleFalseOs() As String = VisibleFalseOs.Split(";"c)

                    For Each TmpValue As String In TmpVisibleFalseOs
                        TargetValue = TargetValue.Replace(TmpValue & ";", "")
                        TargetValue = TargetValue.Replace(TmpValue, "")
                    Next

                End If
            End If

            ' UseItemStyleForSubItems was turned off, so each column can take the row's color and
            ' font.
            lvi.SubItems.Add(CResults, ForeColor, Color.White, BodyFont)
            lvi.SubItems.Add(TargetValue, ForeColor, Color.White, BodyFont)
            lvi.SubItems.Add(Message, ForeColor, Color.White, BodyFont)
            lvwPcComposition.Items.Add(lvi)
        Next

        lblPcComResult.Visible = True
        ' The summary label uses ResultMessage or NGResultMessage from the step 3 XML, after
        ' variable replacement, in bold blue or red.
        If blnOK Then
            lblPcComResult.Text = clsPs.ReplaceVariable(XmlNode_Step3.SelectSingleNode("ResultMessage").InnerText, dictVariableList)
            clsPs.SetLabelFont(lblPcComResult, 11, FontStyle.Bold, Color.Blue)
        Else
            lblPcComResult.Text = clsPs.ReplaceVariable(XmlNode_Step3.SelectSingleNode("NGResultMessage").InnerText, dictVariableList)
            clsPs.SetLabelFont(lblPcComResult, 11, FontStyle.Bold, Color.Red)
        End If

        Return blnOK
    End Function

#End Region

#End Region

End Class
