Imports System.IO
Imports System.Xml
Imports Set_upTool_4

''' <summary>Step 4: the component list, its install button and its context menu.</summary>
Public Class ComponentTests
    Implements IDisposable

    ''' <summary>
    ''' Registry path prefix under which the framework version keys are looked up. The constructor
    ''' and Dispose both append "v3.5" to it.
    ''' </summary>
    Private Const Ndp As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\"
    ''' <summary>
    ''' Output file that the component's install command writes. The constructor deletes it, so any
    ''' content read after a click comes from that test's own run.
    ''' </summary>
    Private ReadOnly strMarker As String = Path.Combine(Wizard.AppDir, "component.out")

    ''' <summary>
    ''' Each test starts with v3.5's Install value set to 1, so the 3.5 row counts as installed and
    ''' 4.0 stays missing. The marker is deleted first so that stale output cannot satisfy the
    ''' assertions.
    ''' </summary>
    Public Sub New()
        Reg.SetKey(Ndp & "v3.5", "Install", 1)
        File.Delete(strMarker)
        ' The install command of the missing component: its text becomes sh's arguments.
        File.WriteAllText(Path.Combine(Wizard.AppDir, "comp.cmd"), "-c ""echo %ProductName% > '%AppPath%/component.out'""")
    End Sub

    ''' <summary>
    ''' Removes the v3.5 key that the constructor set, so this registry state does not carry into
    ''' other test classes.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Reg.Clear(Ndp & "v3.5")
    End Sub

    ''' <summary>
    ''' Builds one step 4 row that runs comp.cmd's text through sh, with exit code 0 mapped to
    ''' Success. Placeholder {3} puts extra attributes into the Item start tag. Example:
    ''' Component("A", "2.0", "ANY") gives Name="A", TargetValue="2.0" and OS="ANY".
    ''' </summary>
    Private Shared Function Component(ByVal name As String, ByVal version As String, ByVal os As String, Optional ByVal more As String = "") As String
        Return String.Format("<Item Type="".Net Framework"" Name=""{0}"" TargetValue=""{1}"" TargetCategory="""" ExcCategory=""App"" Id=""comp.cmd"" ExeName=""sh"" ZipDevelopment=""False"" {3}>" &
                             "<Condition Architecture=""ANY"" OS=""{2}"" /><ExitCode Value=""0"" Result=""Success"" /></Item>", name, version, os, more)
    End Function

    ''' <summary>
    ''' Returns an edit for the settings document that replaces the children of step 4's ListView
    ''' with the given rows.
    ''' </summary>
    Private Shared Function Components(ByVal xml As String) As Action(Of XmlDocument)
        Return Sub(doc) doc.SelectSingleNode(Wizard.StepNode(4) & "/ListView").InnerXml = xml
    End Function

    ''' <summary>
    ''' Goes to step 2 and then calls NextStep(2), which brings up the step 4 list that these tests
    ''' check.
    ''' </summary>
    Private Shared Sub ToStep4(ByVal w As Wizard)
        w.ToStep2()
        w.NextStep(2)
    End Sub

    <Fact>
    Public Sub InstallButtonRunsMissingComponentsAndRechecks()
        ' Of these four rows, only two are listed. The Windows7@SP1 row and the IA64 row are left
        ' out, and the XML comment is not counted as a row. The "不明" entry in the 4.0 row's OS
        ' list does not keep that row out.
        Dim rows As String = Component(".Net Framework 3.5", "3.5", "ANY") &
                             Component("Windows7 だけ", "2.0", "Windows7@SP1") &
                             "<!-- comment -->" &
                             Component("IA64 だけ", "2.0", "ANY").Replace("Architecture=""ANY""", "Architecture=""IA64""") &
                             Component(".Net Framework 4.0", "4.0", "Windows10;不明")
        Using w As New Wizard(Components(rows))
            ToStep4(w)
            Dim items = w.Form.lvwComponent.Items
            ' The two kept rows are numbered 1 and 2, so numbering follows the listed rows rather
            ' than their positions in the XML.
            Assert.Equal(2, items.Count)
            Assert.Equal({"設定済", "1", ".Net Framework 3.5", "インストール済み"}, Wizard.Cells(items(0)).Take(4))
            Assert.Equal({"未設定", "2", ".Net Framework 4.0", "インストールが必要です"}, Wizard.Cells(items(1)).Take(4))
            Assert.Equal("未設定のコンポーネントがあります。", w.Form.lblComponentResult.Text)
            ' While a listed component is missing, Next stays disabled and the install button is
            ' enabled.
            Assert.False(w.Form.cmdNext.Enabled)
            Assert.True(w.Form.cmdStartComponent.Enabled)

            w.Form.cmdStartComponent.PerformClick()
            ' Pumps messages until the setup timer stops, which ends the install run, or until the
            ' 30000 limit passes. The marker then holds the product name substituted for
            ' %ProductName%.
            Wizard.Pump(30000, Function() Not w.Form.timSetupStart.Enabled)
            Assert.Equal("SampleProduct", File.ReadAllText(strMarker).Trim())
            Assert.True(w.Dialogs.Saw("コンポーネントのインストールが正常に完了しました。"))
            ' Rechecked: 4.0 is still not registered, so it can be installed again.
            Assert.Equal("未設定", w.Form.lvwComponent.Items(1).Text)
            Assert.True(w.Form.cmdStartComponent.Enabled)
            ' Previous is enabled again once the run and the recheck are done.
            Assert.True(w.Form.cmdPrevious.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenuInstallsTheClickedMissingComponent()
        ' Script for a Cmd row, whose Id names this file. It writes "menu" into the same marker
        ' file.
        Dim strScript As String = Path.Combine(Wizard.AppDir, "comp.sh")
        File.WriteAllText(strScript, "#!/bin/sh" & vbLf & "echo menu > '" & strMarker & "'" & vbLf)
        ' The script is started directly, so it has to be executable. chmod is awaited before the
        ' wizard is built.
        Process.Start("chmod", "+x """ & strScript & """").WaitForExit()
        ' The second row switches from App with comp.cmd to Cmd with comp.sh, so the menu path
        ' starts the script itself instead of sh with arguments.
        Dim rows As String = Component(".Net Framework 3.5", "3.5", "ANY") &
                             Component(".Net Framework 4.0", "4.0", "ANY").Replace("ExcCategory=""App"" Id=""comp.cmd""", "ExcCategory=""Cmd"" Id=""comp.sh""")
        Using w As New Wizard(Components(rows))
            ToStep4(w)
            Dim lvw As ListView = w.Form.lvwComponent
            ' Row 0 is the installed 3.5 and row 1 is the missing 4.0. The same click sequence is
            ' tried on each.
            For Each i As Integer In {0, 1}
                ' A click focuses the row, and the list clears its selection at once.
                lvw.Items(i).Selected = True
                lvw.FocusedItem = lvw.Items(i)
                ' The selection is already gone, so whatever the menu acts on cannot come from
                ' SelectedItems.
                Assert.Empty(lvw.SelectedItems)
                lvw.ContextMenuStrip.Show(lvw, New Point(30, 25))
                Wizard.Pump()
                ' No menu for the installed row.
                Assert.Equal(i = 1, lvw.ContextMenuStrip.Visible)
            Next
            ' What a click on the menu's item raises.
            GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lvw.ContextMenuStrip, {New ToolStripItemClickedEventArgs(w.Form.tsmInstallStart)})
            ' Pumping lets the confirmation, the script and the completion message all happen
            ' before the asserts.
            Wizard.Pump()
            ' The confirmation carries row 1's Name, which shows the menu acted on the focused
            ' row.
            Assert.True(w.Dialogs.Saw(".Net Framework 4.0 のインストールを開始します。よろしいですか？"))
            Assert.Equal("menu", File.ReadAllText(strMarker).Trim())
            Assert.True(w.Dialogs.Saw(".Net Framework 4.0 のインストールが完了しました。"))
        End Using
    End Sub

    <Fact>
    Public Sub CheckOnlyComponentMustBeInstalledByHand()
        ' CheckOnly on a missing 4.0 row. The expected status text depends on the OS check below.
        Using w As New Wizard(Components(Component(".Net Framework 4.0", "4.0", "ANY").Replace("ExcCategory=""App""", "ExcCategory=""CheckOnly""")))
            ToStep4(w)
            Dim item As ListViewItem = w.Form.lvwComponent.Items(0)
            ' CheckAboveOsVersion_SystemManagement(6, 2) decides: on an older OS the row asks for a manual install.
            Dim strExpected As String = If(clsPs.CheckAboveOsVersion_SystemManagement(6, 2), "インストールが必要です", "手動インストールしたうえで、再度実行してください")
            ' SubItems(3) is the status column, the fourth cell compared in the first test.
            Assert.Equal(strExpected, item.SubItems(3).Text)
        End Using
        ' With only the installed 3.5 row nothing is missing, so Next and the install button swap
        ' states compared with the first test.
        Using w As New Wizard(Components(Component(".Net Framework 3.5", "3.5", "ANY")))
            ToStep4(w)
            Assert.Equal("必要なコンポーネントはすべて設定済みです。", w.Form.lblComponentResult.Text)
            Assert.True(w.Form.cmdNext.Enabled)
            Assert.False(w.Form.cmdStartComponent.Enabled)
        End Using
    End Sub

End Class
