Imports System.IO
Imports System.Xml
Imports Set_upTool_4

''' <summary>SQL Server in step 2, the SQL rows of step 3 and the SQLServer item of step 5.</summary>
Public Class SqlServerTests
    Implements IDisposable

    ' clsPs.GetOSVersionName's name for an OS it does not know, which is this machine's under Mono.
    Private Const ThisOs As String = "不明"

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts with two MSSQL service keys
    ''' in the test registry. SQLEXPRESS runs as LocalSystem and OTHER runs under its own service
    ''' account, which is what step 3's service row tells apart.
    ''' </summary>
    Public Sub New()
        Reg.SetKey(Reg.Services & "MSSQL$SQLEXPRESS", "DisplayName", "SQL Server (SQLEXPRESS)", "ObjectName", "LocalSystem")
        Reg.SetKey(Reg.Services & "MSSQL$OTHER", "DisplayName", "SQL Server (OTHER)", "ObjectName", "NT Service\MSSQL$OTHER")
    End Sub

    ''' <summary>
    ''' Deletes both service keys after every test, so the registrations never reach another test
    ''' class; VersionUpTests registers its own SQLEXPRESS key.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Reg.Clear(Reg.Services & "MSSQL$SQLEXPRESS", Reg.Services & "MSSQL$OTHER")
    End Sub

    ''' <summary>The SQL group shown, with the given Category, target OS and the instance of Root/SQLserver.</summary>
    Private Shared Function Sql(ByVal category As String, Optional ByVal targetOs As String = ThisOs,
                                Optional ByVal instance As String = "NEWINST",
                                Optional ByVal more As Action(Of XmlDocument) = Nothing) As Action(Of XmlDocument)
        ' The edit runs inside Wizard.New before Setting.xml is saved, so frmMain's Load already
        ' reads these values.
        Return Sub(doc)
                   Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "Visible", "True")
                   Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "Category", category)
                   Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "SelectableInstance", "SQLEXPRESS;SQL2019")
                   ' The list is "Windows10;" plus targetOs, so the default ThisOs puts this
                   ' machine's OS on the list. Passing "Windows7" leaves it off.
                   Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLTargetOS", Nothing, "Windows10;" & targetOs)
                   ' Step 3's rows and the step 2 group both work on Root/SQLserver/InstanceName;
                   ' the default NEWINST matches no registered service.
                   Wizard.SetNode(doc, "Root/SQLserver/InstanceName", Nothing, instance)
                   ' Gives step 3's connection check the timeout value 1, so the failing
                   ' connection does not hold up the test.
                   Wizard.SetNode(doc, "Root/SQLserver/ConnectionTimeout", Nothing, "1")
                   ' more runs last, so its changes override anything set above.
                   If more IsNot Nothing Then more(doc)
               End Sub
    End Function

    <Fact>
    Public Sub SelectedInstanceComesFromMssqlServicesAndNamesSetInstanceName()
        ' Select with the unregistered NEWINST keeps the group enabled and hides the auto-install
        ' choice.
        Using w As New Wizard(Sql("Select"))
            Dim frm As frmMain = w.Form
            Assert.True(frm.rgbSelectInstance.Checked)
            Assert.False(frm.rgbAutoInstall.Visible)
            Assert.True(frm.gpbSQLSetupPath.Enabled)
            ' MSSQL$OTHER is not in SelectableInstance.
            Assert.Equal(1, frm.cmbInstance.Items.Count)
            ' Each combo entry is the service's DisplayName, a full-width space, then the service
            ' key name in brackets.
            Assert.Equal("SQL Server (SQLEXPRESS)　[MSSQL$SQLEXPRESS]", frm.cmbInstance.Text)

            ' Passing step 2 stores the instance name without its MSSQL$ prefix as
            ' %SetInstanceName% and moves on to step 3.
            w.ToStep2()
            w.NextStep()
            Assert.Equal(3, w.Field("intSelectStepNumber"))
            Assert.Equal("SQLEXPRESS", CType(w.Field("dictVariableList"), Dictionary(Of String, String))("%SetInstanceName%"))
        End Using
    End Sub

    <Fact>
    Public Sub CategoryAndTargetOsDecideAutoInstallOrSelection()
        ' With Auto, auto install is preselected, selection is disabled, and the path panel
        ' replaces the instance picker.
        Using w As New Wizard(Sql("Auto"))
            Assert.True(w.Form.rgbAutoInstall.Checked)
            Assert.False(w.Form.rgbSelectInstance.Enabled)
            Assert.True(w.Form.pnlSQLPath.Visible)
            Assert.False(w.Form.pnlSelectInstance.Visible)
        End Using
        ' Both keeps auto install as the default but leaves selecting an existing instance
        ' possible.
        Using w As New Wizard(Sql("Both"))
            Assert.True(w.Form.rgbAutoInstall.Checked)
            Assert.True(w.Form.rgbSelectInstance.Enabled)
        End Using
        ' An OS missing from SQLTargetOS forces the choice of an existing instance.
        Using w As New Wizard(Sql("Auto", targetOs:="Windows7"))
            Assert.True(w.Form.rgbSelectInstance.Checked)
            Assert.False(w.Form.rgbAutoInstall.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ExistingServiceDisablesSqlGroup()
        ' An InstanceName that matches a registered service disables the whole SQL group.
        Using w As New Wizard(Sql("Auto", instance:="SQLEXPRESS"))
            Assert.False(w.Form.gpbSQLSetupPath.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NoSelectableInstanceLocksNextAndPrevious()
        ' Removes the only selectable service before Load runs, so the instance list is empty.
        ' Next then reports that no instance exists, locks both Next and Previous, and leaves
        ' blnChanged False.
        Reg.Clear(Reg.Services & "MSSQL$SQLEXPRESS")
        Using w As New Wizard(Sql("Select"))
            w.NextStep()
            Assert.True(w.Dialogs.Saw("指定のSQLServerのインスタンスがありません。"))
            Assert.False(w.Form.cmdNext.Enabled)
            Assert.False(w.Form.cmdPrevious.Enabled)
            Assert.False(w.Field("blnChanged"))
        End Using
    End Sub

    <Fact>
    Public Sub Step2NextRefusesMissingOrWrongSqlSettings()
        ' Makes the SQL setup file row visible, so step 2 also checks the setup file path.
        Dim ssi As Action(Of XmlDocument) = Sub(doc) Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLFileDescription", "Visible", "True")
        Using w As New Wizard(Sql("Both", more:=ssi))
            Dim frm As frmMain = w.Form
            w.ToStep2()
            ' Each block below clears the previous complaint and meets the next one. Next checks
            ' in this order: empty install path, write permission, unset setup file, .ssi
            ' extension, and finally no selected instance.
            frm.txtSQLSetupPath.Text = ""
            frm.cmdNext.PerformClick()
            Assert.True(w.Dialogs.Saw("SQLServerのインストール先が設定されていません。"))

            ' /proc is not writable, even for root.
            frm.txtSQLSetupPath.Text = "/proc/SQLServer"
            w.NextStep()
            Assert.True(w.Dialogs.Saw("SQLServerのインストール先に設定したフォルダに対して、書き込み権限がありません。"))

            ' ToStep2 created AppDir/target, so the write test on target/sql reaches a folder that
            ' exists and passes.
            frm.txtSQLSetupPath.Text = Path.Combine(Wizard.AppDir, "target", "sql")
            w.NextStep()
            Assert.True(w.Dialogs.Saw("MicrosoftSQLServerファイルの参照が未設定です。"))

            ' setup.zip passes the "not set" check and fails only on its extension.
            frm.txtSQLSetupFilePath.Text = Path.Combine(Wizard.AppDir, "setup.zip")
            w.NextStep()
            Assert.True(w.Dialogs.Saw("「.ssi」の拡張子のファイルを設定してください。"))

            frm.rgbSelectInstance.Checked = True
            ' Lets the radio change take effect before the selection is cleared, so only the last
            ' check can fail.
            Wizard.Pump()
            frm.cmbInstance.SelectedIndex = -1
            w.NextStep()
            Assert.True(w.Dialogs.Saw("SQLServerのインスタンスが未選択です。"))
            ' After every refusal the wizard stays on step 2.
            Assert.Equal(2, w.Field("intSelectStepNumber"))
        End Using
    End Sub

    ''' <summary>Step 3 with only the SQL rows, reached with an existing instance chosen.</summary>
    Private Shared Function Step3Rows(ByVal instance As String) As Action(Of XmlDocument)
        ' Select keeps step 2 passable; instance becomes Root/SQLserver/InstanceName, the name
        ' both rows check.
        Return Sql("Select", instance:=instance, more:=
            Sub(doc)
                ' Replaces the shipped step 3 rows with a service row and a connection row, so row
                ' 0 and row 1 are always these two.
                Dim lv As XmlNode = doc.SelectSingleNode(Wizard.StepNode(3) & "/ListView")
                lv.InnerXml = Wizard.CheckRow("SQLServerServiceCheck", "サービス", "") & Wizard.CheckRow("SQLServerCheck", "接続", "")
            End Sub)
    End Function

    <Fact>
    Public Sub Step3SqlRowsCheckServiceAccountAndConnection()
        ' LocalSystem passes; the connection finds no SQL Server here and the row says so.
        Using w As New Wizard(Step3Rows("SQLEXPRESS"))
            w.ToStep2()
            w.NextStep()
            Dim rows = w.Form.lvwPcComposition.Items
            ' The service row shows the service's ObjectName and passes in blue.
            Assert.Equal({"サービス", "LocalSystem", "", "OK"}, Wizard.Cells(rows(0)))
            Assert.Equal(Color.Blue, rows(0).ForeColor)
            ' No SQL Server is running here. The failure text depends on how the connection fails,
            ' so any of three messages is accepted.
            Assert.Equal("接続エラー", rows(1).SubItems(1).Text)
            Assert.Contains(rows(1).SubItems(3).Text, {"SQLServerの対象のインスタンスが存在しません", "SQLServerに接続可能なユーザーではありません", "SQLServerの接続確認に失敗しました"})
            ' One failed row makes the step result Error, and Next stays disabled.
            Assert.Equal("Error", w.Field("strStep3_Result"))
            Assert.False(w.Form.cmdNext.Enabled)
        End Using
        ' Another account warns; the service is there, so only the connection fails.
        Using w As New Wizard(Step3Rows("OTHER"))
            w.ToStep2()
            w.NextStep()
            Dim row As ListViewItem = w.Form.lvwPcComposition.Items(0)
            Assert.Equal("NT Service\MSSQL$OTHER", row.SubItems(1).Text)
            ' An ObjectName other than LocalSystem gives an orange warning, not a failure.
            Assert.Equal(Color.Orange, row.ForeColor)
        End Using
        ' No service key: both rows fail.
        Using w As New Wizard(Step3Rows("MISSING"))
            w.ToStep2()
            w.NextStep()
            Dim rows = w.Form.lvwPcComposition.Items
            Assert.Equal({"サービス", "対象サービスがありません", "", "NG"}, Wizard.Cells(rows(0)))
            Assert.Equal("SQLServerのサービスが存在しません", rows(1).SubItems(3).Text)
        End Using
    End Sub

    <Fact>
    Public Sub Step5SqlServerItemIsSkippedForChosenInstance()
        ' Renumbers the shipped step 5 item to 2 and inserts a SQLServer item as 1 in front of it,
        ' so the SQL item is the first progress row.
        Dim step5Sql As Action(Of XmlDocument) =
            Sub(doc)
                Dim msi As XmlElement = doc.SelectSingleNode(Wizard.StepNode(5) & "/ListView/Item")
                msi.SetAttribute("Number", "2")
                Dim sql As XmlDocumentFragment = doc.CreateDocumentFragment()
                sql.InnerXml = "<Item Number=""1"" Name=""SQL Server"" Type=""SQLServer"" ExcCategory=""App"" Id=""sql.cmd"" File=""setup.exe"" DllName=""SqlDll"" ZipDevelopment=""False"" VersionUpSkip=""False"" />"
                msi.ParentNode.InsertBefore(sql, msi)
            End Sub
        ' When an existing instance is chosen, the SQLServer item is skipped as outside the
        ' install. Setup still reports success and moves to step 6.
        Using w As New Wizard(Sql("Select", more:=step5Sql))
            w.ToStep5()
            w.RunStep5()
            Dim row As ListViewItem = w.Form.lvwProgress.Items(0)
            Assert.Equal("スキップ", row.Text)
            Assert.Equal("インストール対象外", row.SubItems(3).Text)
            Assert.True(w.Dialogs.Saw("セットアップが正常に完了しました。"))
            Assert.Equal(6, w.Field("intSelectStepNumber"))
        End Using
    End Sub

End Class
