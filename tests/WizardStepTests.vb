Imports System.IO
Imports System.Xml
Imports Set_upTool_4

''' <summary>Step 2's Next (install path, system drive, write test, licence) and step 3's PC check.</summary>
Public Class WizardStepTests
    Implements IDisposable

    ''' <summary>
    ''' Registry path prefix for the .NET Framework install keys the tests write; the v3.5 and v4
    ''' subkeys under it are what Dispose removes.
    ''' </summary>
    Private Const Ndp As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\"

    ''' <summary>
    ''' xUnit disposes the class after each Fact, so the Install values from the step 3 and .NET
    ''' tests are cleared and no test sees keys left by another.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Reg.Clear(Ndp & "v3.5", Ndp & "v4")
    End Sub

    <Fact>
    Public Sub Step2NextChecksPathAndSystemDriveThenAppendsProductFolder()
        ' The answer lambda captures this flag by reference, so setting it to False later makes
        ' the same wizard answer Yes to the system-drive question.
        Dim blnRefuseSystemDrive As Boolean = True
        ' Replies No only to the system-drive question while the flag is True; every other dialog
        ' gets Yes.
        Using w As New Wizard(answer:=Function(f, text) If(text.Contains("システムドライブ") AndAlso blnRefuseSystemDrive, DialogResult.No, DialogResult.Yes))
            Dim frm As frmMain = w.Form
            w.ToStep2(Path.Combine(Wizard.AppDir, "target", "inst"))
            ' The prepared path is kept so it can be restored after the empty and unwritable
            ' cases.
            Dim strPath As String = frm.txtSetupPath.Text

            frm.txtSetupPath.Text = ""
            frm.cmdNext.PerformClick()
            Assert.True(w.Dialogs.Saw("SampleProductのインストール先が設定されていません。"))

            ' The system drive (SystemDrive=/ here) is asked about, and No stays on step 2.
            frm.txtSetupPath.Text = strPath
            ' With the flag still True the system-drive question is answered No, which keeps the
            ' wizard on step 2.
            w.NextStep()
            Assert.True(w.Dialogs.Saw("SampleProductのインストール先にシステムドライブが指定されています。"))
            Assert.Equal(2, w.Field("intSelectStepNumber"))

            ' Two levels below a folder that does not exist: the write test walks up to /proc.
            frm.txtSetupPath.Text = "/proc/new/deep/inst"
            ' Now the system-drive question is answered Yes, so the check goes on to the write
            ' test, which fails for the /proc path.
            blnRefuseSystemDrive = False
            w.NextStep()
            Assert.True(w.Dialogs.Saw("SampleProductのインストール先に設定したフォルダに対して、書き込み権限がありません。"))

            ' On success the step moves to 3, and the product folder is appended with a backslash
            ' and created, e.g. strPath & "\SampleProduct".
            frm.txtSetupPath.Text = strPath
            w.NextStep()
            Assert.Equal(3, w.Field("intSelectStepNumber"))
            Assert.Equal(strPath & "\SampleProduct", frm.txtSetupPath.Text)
            Assert.True(Directory.Exists(Path.Combine(strPath, "SampleProduct")))

            ' Previous goes back with no checks.
            Dim intSeen As Integer = w.Dialogs.Seen.Count
            ' intSeen holds the dialog count from before the click; an unchanged count afterwards
            ' shows Previous raised no dialog.
            frm.cmdPrevious.PerformClick()
            Wizard.Pump()
            Assert.Equal(2, w.Field("intSelectStepNumber"))
            Assert.Equal(intSeen, w.Dialogs.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceMustBeGivenInFileAndCodeMode()
        Using w As New Wizard()
            w.ToStep2()
            ' The default licence mode asks for a file: first an empty path is refused, then a
            ' path to a file that does not exist.
            w.Form.txtLicense.Text = ""
            w.NextStep()
            Assert.True(w.Dialogs.Saw("ライセンスファイルが未選択です。"))
            w.Form.txtLicense.Text = Path.Combine(Wizard.AppDir, "missing.lns")
            w.NextStep()
            Assert.True(w.Dialogs.Saw("ライセンスファイルが存在しません。"))
            Assert.Equal(2, w.Field("intSelectStepNumber"))
        End Using
        ' Setting License Type to Code hides the file-browse button and changes the empty-input
        ' message to one about the licence number.
        Using w As New Wizard(Sub(doc) Wizard.SetNode(doc, Wizard.StepNode(2) & "/License", "Type", "Code"))
            Assert.False(w.Form.cmdSelectLicensePath.Visible)
            w.ToStep2()
            w.Form.txtLicense.Text = ""
            w.NextStep()
            Assert.True(w.Dialogs.Saw("ライセンス番号が未入力です。"))
            Assert.Equal(2, w.Field("intSelectStepNumber"))
        End Using
    End Sub

    <Fact>
    Public Sub Step3ChecksEveryTypeAgainstThisMachine()
        Reg.SetKey(Ndp & "v3.5", "Install", 1)
        Reg.SetKey(Ndp & "v3.5\1041", "Install", 1)
        ' Eleven CheckRow entries; the leading XML comment node must not become a list item, which
        ' the count of 11 checks.
        Dim rows As String = "<!-- a comment row -->" &
            Wizard.CheckRow("Security", "権限", "Administrator") &
            Wizard.CheckRow("OS", "OS", "Windows7@SP1;不明", "VisibleFalseOs=""Windows7 SP1""") &
            Wizard.CheckRow("Architecture", "アーキテクチャ", "x64;x86") &
            Wizard.CheckRow("Memory", "メモリ", "1@0") &
            Wizard.CheckRow("SystemDrive", "システム(%SysDr%)", "10240@1") &
            Wizard.CheckRow("InstallDrive", "インストール先(%Dr%)", "100") &
            Wizard.CheckRow("SQLServerInstallDrive", "SQL(%SqlDr%)", "100@50") &
            Wizard.CheckRow(".Net Framework", ".NET 3.5", "3.5") &
            Wizard.CheckRow("JPN LanguagePack", ".NET 3.5 日本語", "3.5") &
            Wizard.CheckRow("WindowsInstaller", "WindowsInstaller", "4.5") &
            Wizard.CheckRow("Memory", "スキップ", "1", "VersionupSkip=""True""")
        ' Replaces every row under step 3's ListView node before the form reads the config.
        Using w As New Wizard(Sub(doc) doc.SelectSingleNode(Wizard.StepNode(3) & "/ListView").InnerXml = rows)
            w.ToStep2()
            w.NextStep()
            Dim items = w.Form.lvwPcComposition.Items
            Assert.Equal(11, items.Count)
            Assert.Contains("Administrator", items(0).SubItems(1).Text)
            ' The result cell is "不明 " with a trailing space, while the required cell shows "不明"
            ' and the row still passes.
            Assert.Equal({"OS", "不明 ", "不明", "OK"}, Wizard.Cells(items(1)))
            Assert.Equal(If(IntPtr.Size = 8, "x64", "x86"), items(2).SubItems(1).Text)
            Dim dblMemory As Double = Math.Ceiling(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024)
            Assert.Equal({"メモリ", dblMemory & "MB", "2MB", "OK"}, Wizard.Cells(items(3)))
            ' %SysDr% in the label is replaced by the system drive, which is "/" here.
            Assert.Equal("システム(/)", items(4).Text)
            ' Required values are given in MB and shown in GB: 10240 / 1024 = 10 gives "10GB", and
            ' in the next row 100 / 1024 ≈ 0.098 is shown as "0.1GB".
            Assert.Equal("10GB", items(4).SubItems(2).Text)
            Assert.Equal({"インストール先(/)", "0.1GB"}, {items(5).Text, items(5).SubItems(2).Text})
            Assert.Equal("SQL(/)", items(6).Text)
            Assert.Equal(".Net Framework3.5は、インストール済みです。", items(7).SubItems(1).Text)
            Assert.Equal(".Net Framework3.5日本語 LanguagePackは、インストール済みです。", items(8).SubItems(1).Text)
            ' A missing WindowsInstaller makes the row NG and red; the VersionupSkip row is shown
            ' in blue instead.
            Assert.Equal({"WindowsInstaller", "WindowsInstallerは、インストールされていません", "4.5", "NG"}, Wizard.Cells(items(9)))
            Assert.Equal(Color.Red, items(9).ForeColor)
            Assert.Equal(Color.Blue, items(10).ForeColor)
            ' One NG row sets the red summary, disables Next and stores "Error" in
            ' strStep3_Result.
            Assert.Equal("診断の結果、問題がありました。赤字の項目を確認してください。", w.Form.lblPcComResult.Text)
            Assert.Equal(Color.Red, w.Form.lblPcComResult.ForeColor)
            Assert.False(w.Form.cmdNext.Enabled)
            Assert.Equal("Error", w.Field("strStep3_Result"))
        End Using
    End Sub

    ''' <summary>TargetValueCheck as SetListViewStep3 calls it: the result, RefValue and RefWarning.</summary>
    Private Shared Function Check(ByVal w As Wizard, ByVal type As String, ByVal target As String, Optional ByVal category As String = "") As Object()
        ' Seven arguments in the order SetListViewStep3 passes them; after the call, slots 5 and 6
        ' are read back as RefValue and RefWarning.
        Dim args As Object() = {type, target, category, "", "", "", ""}
        Dim blnOK As Boolean = w.Invoke("TargetValueCheck", args)
        Return {blnOK, args(5), args(6)}
    End Function

    <Fact>
    Public Sub MemoryAndDriveChecksHaveWarningBands()
        Using w As New Wizard()
            Dim m As Double = Math.Ceiling(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024)
            ' Targets take the form "required@minimum". Between the two, memory passes with the 警告
            ' warning; for example, with m = 8192 the target "8193@8191" gives True and a warning.
            Assert.Equal({True, m & "MB", "警告"}, Check(w, "Memory", (m + 1) & "@" & (m - 1)))
            ' At the minimum itself memory fails.
            Assert.Equal({False, m & "MB", ""}, Check(w, "Memory", (m + 1) & "@" & m))
            ' A target without "@" that the machine meets passes with no warning.
            Assert.Equal({True, m & "MB", ""}, Check(w, "Memory", m.ToString()))

            ' Free space on "/" in MB, so targets of four and two times this amount are out of
            ' reach.
            Dim f As Double = New DriveInfo("/").TotalFreeSpace / 1024 / 1024
            ' The required amount is above the free space but the minimum of 1 MB is met, so the
            ' check passes with a warning; the value is shown in GB with at most one decimal.
            Dim result As Object() = Check(w, "SystemDrive", Math.Floor(f * 4) & "@1")
            Assert.Equal({True, "警告"}, {result(0), result(2)})
            Assert.Matches("^\d+(\.\d)?GB$", CStr(result(1)))
            ' When the minimum is also above the free space, the check fails.
            Assert.Equal(False, Check(w, "SystemDrive", Math.Floor(f * 4) & "@" & Math.Floor(f * 2))(0))
        End Using
    End Sub

    <Fact>
    Public Sub OsRuleNeedsNameAndAtLeastTheServicePack()
        Using w As New Wizard()
            ' The check reads these globals instead of the machine. They are shared, so they stay
            ' set after this test.
            clsGlobal.MyOsVersionName = "Windows7"
            clsGlobal.MyServicePackVersion = "SP1"
            ' "name@SP" needs a matching name and at least that service pack. SP2 fails against
            ' SP1, ";" lists alternatives, and a wrong name fails whatever the service pack.
            Assert.Equal({True, "Windows7 SP1", ""}, Check(w, "OS", "Windows7@SP1"))
            Assert.Equal(False, Check(w, "OS", "Windows7@SP2")(0))
            Assert.Equal(True, Check(w, "OS", "Windows8;Windows7")(0))
            Assert.Equal(False, Check(w, "OS", "Windows8@SP1")(0))
        End Using
    End Sub

    <Fact>
    Public Sub DotNetCheckMatchesVersionAndCategory()
        ' Only v4\Full is registered, so the Client category, an empty category and version 3.5
        ' must each fail.
        Reg.SetKey(Ndp & "v4\Full", "Install", 1)
        Using w As New Wizard()
            Assert.Equal({True, ".Net Framework4.0は、インストール済みです。", ""}, Check(w, ".Net Framework", "4.0", "Full"))
            Assert.Equal({False, "インストールされていません", ""}, Check(w, ".Net Framework", "4.0", "Client"))
            Assert.Equal(False, Check(w, ".Net Framework", "4.0")(0))
            ' A newer version does not stand in for an older one.
            Assert.Equal(False, Check(w, ".Net Framework", "3.5")(0))
        End Using
    End Sub

    <Fact>
    Public Sub StartUpAsksForDotNet35OnlyWhenMissing()
        ' startUp turns on the start-up .NET 3.5 check; closeDialog cancels the drive selector and
        ' answers Yes to all other dialogs.
        Dim startUp As Action(Of XmlDocument) = Sub(doc) Wizard.SetNode(doc, Wizard.StepNode(1) & "/CheckStartUpFramework35", Nothing, "True")
        Dim closeDialog As Func(Of Form, String, DialogResult) = Function(f, text) If(TypeOf f Is frmDriveSelector, DialogResult.Cancel, DialogResult.Yes)
        Using w As New Wizard(startUp, closeDialog)
            Wizard.Pump(500)
            ' The question needs Windows 8 or later by WMI's version, which here is the kernel's.
            Assert.Equal(clsPs.CheckAboveOsVersion_SystemManagement(6, 2), w.Dialogs.Saw(".net framework3.5のインストール|"))
        End Using
        ' With v3.5 Install=1 the start-up check finds .NET 3.5, and the wizard must show no
        ' dialog at all, not just no .NET question.
        Reg.SetKey(Ndp & "v3.5", "Install", 1)
        Using w As New Wizard(startUp, closeDialog)
            Wizard.Pump(500)
            Assert.Empty(w.Dialogs.Seen)
        End Using
    End Sub

End Class
