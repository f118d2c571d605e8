Imports System.IO
Imports Set_upTool_4

''' <summary>The start job: frmMain opens its wizard from the shipped Setting.xml.</summary>
Public Class StartTests

    <Fact>
    Public Sub MainFormShowsTitleStepsAndMsiVersion()
        ' No edit is given, so frmMain reads the shipped Setting.xml unchanged.
        Using w As New Wizard()
            Dim frm As frmMain = w.Form
            ' The title ends with the running executable's name without its extension and without
            ' underscores; a name such as a_b.exe gives "ab".
            Dim strExeName As String = Path.GetFileNameWithoutExtension(Application.ExecutablePath).Replace("_", "")
            Assert.Equal("SampleProduct セットアップ [" & strExeName & "]", frm.Text)
            Assert.Equal("SampleProduct セットアップツール", frm.lblTopTitle.Text)
            Assert.Equal({"はじめに", "インストール先の設定", "コンピュータの診断", "コンポーネントの確認", "セットアップ", "完了"},
                         {frm.lblStep1Menu.Text, frm.lblStep2Menu.Text, frm.lblStep3Menu.Text,
                          frm.lblStep4Menu.Text, frm.lblStep5Menu.Text, frm.lblStep6Menu.Text})
            Assert.Equal("Version ： 1.0.0", frm.lblVersionNumber.Text)
            Assert.True(frm.pnlStep1.Visible)
            Assert.False(frm.cmdPrevious.Enabled)
            ' Load creates the temp directory, and closing the form at 210 removes it.
            Assert.True(Directory.Exists(clsDirectory.Temp_Directory))

            frm.Close()
            Assert.False(Directory.Exists(clsDirectory.Temp_Directory))
        End Using
    End Sub

End Class
