Imports System.IO
Imports System.Xml
Imports Set_upTool_4

''' <summary>Version-up mode: an installed product found in the registry, and what changes with it.</summary>
Public Class VersionUpTests
    Implements IDisposable

    ''' <summary>
    ''' Installed writes the Uninstall key and adds the folder value under Folders; Dispose removes
    ''' both keys.
    ''' </summary>
    Private Const Uninstall As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{5A3B2E10-SAMPLE}"
    Private Const Folders As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\Folders"
    Private ReadOnly strInstalled As String = Path.Combine(Wizard.AppDir, "installed", "SampleProduct")

    ''' <summary>
    ''' Clears SampleCustom's answer and log so each test's log holds only its own calls. It also
    ''' creates the install folder with Product.txt, which satisfies the first CheckFile item.
    ''' </summary>
    Public Sub New()
        SampleCustom.Custom.Answer = ""
        File.Delete(SampleCustom.Custom.LogPath)
        Directory.CreateDirectory(strInstalled)
        File.WriteAllText(Path.Combine(strInstalled, "Product.txt"), "SampleProduct")
    End Sub

    ''' <summary>
    ''' Also removes the SQL service keys the last test adds. The folder and log are reset by the
    ''' next constructor instead.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Reg.Clear(Uninstall, Folders, Reg.Services & "MSSQL$SQLEXPRESS", Reg.Services & "MSSQL$SQL2019")
    End Sub

    ''' <summary>The product registered as installed at version, in the folder Windows Installer recorded.</summary>
    Private Sub Installed(ByVal version As String, Optional ByVal withFolder As Boolean = True)
        ' DisplayVersion is compared with the setup's own version 1.0.0 to decide between a
        ' version-up and ending the tool.
        Reg.SetKey(Uninstall, "DisplayName", "SampleProduct", "DisplayVersion", version, "UninstallString", "MsiExec.exe /X{5A3B2E10-SAMPLE}")
        ' The Folders value name is the install folder with a trailing slash and an empty value;
        ' withFolder False leaves it out to reach the registry error.
        If withFolder Then Reg.SetKey(Folders, strInstalled & "/", "")
    End Sub

    Private Shared Sub WithCustomDll(ByVal doc As XmlDocument)
        ' Points CustomDll at SampleCustom's Custom class, whose methods write a line to LogPath
        ' for each call.
        doc.SelectSingleNode("Root/CustomDll").InnerXml = "<Item Name=""SampleCustom"" ClassName=""Custom"" />"
    End Sub

    <Fact>
    Public Sub OlderInstalledVersionRunsAsVersionUp()
        ' 0.9.0 is below 1.0.0, so Load switches to version-up.
        Installed("0.9.0")
        ' The log line "UnInstall SampleProduct remove" ends with this file's text.
        File.WriteAllText(Path.Combine(Wizard.AppDir, "uninstall.cmd"), "remove")
        Dim setting As Action(Of XmlDocument) =
            Sub(doc)
                WithCustomDll(doc)
                ' The shortcut step calls Custom.CreateShortcut, which logs the install path.
                doc.DocumentElement.InnerXml &= "<Shortcut DllName=""Custom"" CreateShortcutMethod=""CreateShortcut"" />"
                ' Shipped five rows plus the skip row make six; the SQLServerCheck row is absent
                ' on a version-up.
                doc.SelectSingleNode(Wizard.StepNode(3) & "/ListView").InnerXml &=
                    Wizard.CheckRow("Memory", "スキップ", "1", "VersionupSkip=""True""") & Wizard.CheckRow("SQLServerCheck", "SQL", "")
                ' The shipped item becomes 3, after a backup item (1) and an UnInstall item (2).
                ' Exit code 1 of the uninstall would count as a failure with NG.
                Dim msi As XmlElement = doc.SelectSingleNode(Wizard.StepNode(5) & "/ListView/Item")
                msi.SetAttribute("Number", "3")
                Dim fragment As XmlDocumentFragment = doc.CreateDocumentFragment()
                fragment.InnerXml = "<Item Number=""1"" Name=""バックアップ"" Type=""FileBackup"" ExcCategory=""Custom"" Id=""FileBackup"" ZipDevelopment=""False"" VersionUpSkip=""False"" />" &
                    "<Item Number=""2"" Name=""旧版の削除"" Type=""UnInstall"" ExcCategory=""Custom"" Id=""UnInstall"" File=""uninstall.cmd"" RegistryDisplayName=""%ProductName%"" TargetMaxVersion=""1.0.0"" ZipDevelopment=""False"" VersionUpSkip=""False""><ExitCode Result=""Fail"" Value=""1"" Message=""NG"" /></Item>"
                msi.ParentNode.InsertBefore(fragment, msi)
            End Sub
        Using w As New Wizard(setting)
            Dim frm As frmMain = w.Form
            ' The label shows installed ⇒ new version. The path comes from Folders without its
            ' trailing slash and cannot be changed.
            Assert.Equal("Version ： 0.9.0 ⇒ 1.0.0", frm.lblVersionNumber.Text)
            Assert.True(w.Field("blnVersionUp"))
            Assert.Equal(strInstalled, frm.txtSetupPath.Text)
            Assert.True(frm.txtSetupPath.ReadOnly)
            Assert.False(frm.cmdSelectSetupPath.Enabled)

            w.NextStep()
            ' The licence field is filled only once step 2 is showing.
            frm.txtLicense.Text = Path.Combine(Wizard.AppDir, "Setting.xml")
            w.NextStep()
            ' No system-drive question on a version-up; the SQL row is left out and the skip row is 対象外.
            Assert.False(w.Dialogs.Saw("システムドライブ"))
            Dim rows = frm.lvwPcComposition.Items.Cast(Of ListViewItem).ToList()
            Assert.Equal(6, rows.Count)
            Assert.Equal({"スキップ", "対象外"}, {rows(5).Text, rows(5).SubItems(1).Text})

            ' Steps 3 and 4 pass, reaching step 5.
            w.NextStep(2)
            w.RunStep5()
            Assert.Equal({"成功", "成功", "成功"}, frm.lvwProgress.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            ' The log order follows the item numbers: backup, uninstall, shortcut.
            Assert.Equal({"FileBackup " & strInstalled, "UnInstall SampleProduct remove", "CreateShortcut " & strInstalled},
                         File.ReadAllText(SampleCustom.Custom.LogPath).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
        End Using
    End Sub

    <Fact>
    Public Sub SameOrNewerInstalledVersionEndsTheTool()
        ' An equal version reports the product as already applied. 1.0.10 is newer than 1.0.0,
        ' which refuses to run an older setup.
        For Each c In {New With {.Installed = "1.0.0", .Message = "既に同一のバージョンは適用済みです。セットアップツールを終了します。"},
                       New With {.Installed = "1.0.10", .Message = "古いバージョンのセットアップEXEは、起動できません。"}}
            ' Each pass overwrites the same Uninstall key.
            Installed(c.Installed)
            ' Load ends the tool (Application.Exit) without throwing.
            Using w As New Wizard()
                Assert.True(w.Dialogs.Saw(c.Message))
                ' The form is already disposed, so Wizard.Dispose skips setting its fields and
                ' closing it.
                Assert.True(w.Form.IsDisposed)
                Assert.False(w.Field("blnVersionUp"))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub InstallPathThatCannotBeFoundShowsItsErrorNumber()
        ' With no Folders value, the label reports that the registry could not be read and the
        ' path stays empty.
        Installed("0.9.0", withFolder:=False)
        Using w As New Wizard()
            Assert.Equal("※レジストリが取得できませんでした。", w.Form.lblGetInstallPathErr.Text)
            Assert.Equal("", w.Form.txtSetupPath.Text)
        End Using
        ' A recorded folder other than the product's gives the "could not identify" error.
        Reg.SetKey(Folders, "/elsewhere/Other/", "")
        Using w As New Wizard()
            Assert.StartsWith("※レジストリからインストールパスが特定できませんでした。", w.Form.lblGetInstallPathErr.Text)
        End Using
        ' The folder holds the first check file but not the second.
        Reg.SetKey(Folders, strInstalled & "/", "")
        ' Adds Missing.dll as a second CheckFile, which the folder lacks.
        Using w As New Wizard(Sub(doc) doc.SelectSingleNode("Root/Registry/CheckFile").InnerXml &= "<Item File=""Missing.dll"" />")
            Assert.StartsWith("※インストール先のパスが確定できませんでした。", w.Form.lblGetInstallPathErr.Text)
            Assert.True(w.Form.lblGetInstallPathErr.Visible)
        End Using
    End Sub

    ''' <summary>The Id of the item Load selected (Mono's SelectedValue does not follow a selection made while the form is hidden).</summary>
    Private Shared Function SelectedId(ByVal w As Wizard) As String
        ' The combo is data-bound, so each item is a DataRowView whose Id holds the service key
        ' name.
        Return CType(w.Form.cmbInstance.SelectedItem, DataRowView)("Id")
    End Function

    <Fact>
    Public Sub VersionUpPreselectsTheInstanceAndLocksSqlFields()
        ' Registers two selectable services; NewSetupInstance names SQL2019.
        Installed("0.9.0")
        Reg.SetKey(Reg.Services & "MSSQL$SQLEXPRESS", "DisplayName", "SQL Server (SQLEXPRESS)")
        Reg.SetKey(Reg.Services & "MSSQL$SQL2019", "DisplayName", "SQL Server (SQL2019)")
        Dim sql As Action(Of XmlDocument) =
            Sub(doc)
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "Visible", "True")
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "Category", "Select")
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "SelectableInstance", "SQLEXPRESS;SQL2019")
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "NewSetupInstance", "SQL2019")
            End Sub
        ' The custom DLL's method names the instance (SQLEXPRESS) from the installed path.
        Using w As New Wizard(Sub(doc)
                                  sql(doc)
                                  WithCustomDll(doc)
                                  Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "ClassName", "Custom")
                                  Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "MethodName", "GetInstalledInstance")
                              End Sub)
            ' Both registered services are listed. On a version-up the instance combo and the SQL
            ' path are locked.
            Assert.Equal(2, w.Form.cmbInstance.Items.Count)
            Assert.Equal("MSSQL$SQLEXPRESS", SelectedId(w))
            Assert.False(w.Form.cmbInstance.Enabled)
            Assert.False(w.Form.txtSQLSetupPath.Enabled)
            Assert.Contains("GetInstalledInstance " & strInstalled, File.ReadAllText(SampleCustom.Custom.LogPath))
        End Using
        ' Without one, the first item that is NewSetupInstance or VersionUpInstance.
        Using w As New Wizard(Sub(doc)
                                  sql(doc)
                                  Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "NewSetupInstance", "")
                                  Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "VersionUpInstance", "SQLEXPRESS")
                              End Sub)
            Assert.Equal("MSSQL$SQLEXPRESS", SelectedId(w))
        End Using
    End Sub

End Class
