Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents stsOperation As System.Windows.Forms.StatusStrip
    Friend WithEvents lblTopTitle As System.Windows.Forms.Label
    Friend WithEvents pcbIcon As System.Windows.Forms.PictureBox
    Friend WithEvents pcbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents SpcMain As System.Windows.Forms.SplitContainer
    Friend WithEvents lblStep5Menu As System.Windows.Forms.Label
    Friend WithEvents lblStep4Menu As System.Windows.Forms.Label
    Friend WithEvents lblStep2Menu As System.Windows.Forms.Label
    Friend WithEvents lblStep3Menu As System.Windows.Forms.Label
    Friend WithEvents lblStep1Menu As System.Windows.Forms.Label
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents lblStep1Description As System.Windows.Forms.Label
    Friend WithEvents lblStep1Title As System.Windows.Forms.Label
    Friend WithEvents pnlStep6 As System.Windows.Forms.Panel
    Friend WithEvents lblStep6Title As System.Windows.Forms.Label
    Friend WithEvents pnlStep5 As System.Windows.Forms.Panel
    Friend WithEvents lblStep5Title As System.Windows.Forms.Label
    Friend WithEvents pnlStep4 As System.Windows.Forms.Panel
    Friend WithEvents lblStep4Title As System.Windows.Forms.Label
    Friend WithEvents pnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents lblStep3Title As System.Windows.Forms.Label
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents lblStep2Title As System.Windows.Forms.Label
    Friend WithEvents lblStep6Menu As System.Windows.Forms.Label
    Friend WithEvents gpbSetupPath As System.Windows.Forms.GroupBox
    Friend WithEvents txtSetupPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectSetupPath As System.Windows.Forms.Button
    Friend WithEvents lblAlreadyInstalled As System.Windows.Forms.Label
    Friend WithEvents gpbLicense As System.Windows.Forms.GroupBox
    Friend WithEvents txtLicense As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectLicensePath As System.Windows.Forms.Button
    Friend WithEvents lblStep2Description As System.Windows.Forms.Label
    Friend WithEvents lblStep3Description As System.Windows.Forms.Label
    Friend WithEvents lblStep5Description As System.Windows.Forms.Label
    Friend WithEvents lblStep6SuccessMessage As System.Windows.Forms.Label
    Friend WithEvents lblStep4Description As System.Windows.Forms.Label
    Friend WithEvents lblPcCompositionTitle As System.Windows.Forms.Label
    Friend WithEvents lvwPcComposition As System.Windows.Forms.ListView
    Friend WithEvents lblPcComResult As System.Windows.Forms.Label
    Friend WithEvents colPcComName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPcComRefValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPcComDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColPcComTolerance As System.Windows.Forms.ColumnHeader
    Friend WithEvents gpbPcComResult As System.Windows.Forms.GroupBox
    Friend WithEvents lblComponentResult As System.Windows.Forms.Label
    Friend WithEvents lblComponentTitle As System.Windows.Forms.Label
    Friend WithEvents lvwProgress As System.Windows.Forms.ListView
    Friend WithEvents colPrgName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPrgStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStartTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEndTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblProgressTitle As System.Windows.Forms.Label
    Friend WithEvents gpbSQLSetupPath As System.Windows.Forms.GroupBox
    Friend WithEvents txtSQLSetupPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectSQLSetupPath As System.Windows.Forms.Button
    Friend WithEvents lblTotalTime As System.Windows.Forms.Label
    Friend WithEvents PgbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents colProgTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblErrorMessage As System.Windows.Forms.Label
    Friend WithEvents lblStep6EndMessage As System.Windows.Forms.Label
    Friend WithEvents cmdPrevious As ExButton.Ex2Button
    Friend WithEvents cmdNext As ExButton.Ex2Button
    Friend WithEvents cmdCancel As ExButton.Ex2Button
    Friend WithEvents cmdStart As ExButton.Ex2Button
    Friend WithEvents cmsComponentInstall As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmInstallStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colPrgNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents timSetupStart As System.Windows.Forms.Timer
    Friend WithEvents colProgResult As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblTotalTimeComponent As System.Windows.Forms.Label
    Friend WithEvents PgbProgressComponent As System.Windows.Forms.ProgressBar
    Friend WithEvents colComponentStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComponentNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComponentName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComponentResult As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComponentStartTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComponentEndTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComponentProgTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdStartComponent As ExButton.Ex2Button
    Public WithEvents lvwComponent As System.Windows.Forms.ListView
    Friend WithEvents lblSQLSetupPathErr As System.Windows.Forms.Label
    Friend WithEvents lblSetupPathWriteErr As System.Windows.Forms.Label
    Friend WithEvents rgbSelectInstance As System.Windows.Forms.RadioButton
    Friend WithEvents rgbAutoInstall As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSQLPath As System.Windows.Forms.Panel
    Friend WithEvents pnlSelectInstance As System.Windows.Forms.Panel
    Friend WithEvents cmbInstance As System.Windows.Forms.ComboBox
    Friend WithEvents lblSQLDescription As System.Windows.Forms.Label
    Friend WithEvents lblVersionNumber As System.Windows.Forms.Label
    Friend WithEvents rgbStandAloneAllUser As System.Windows.Forms.RadioButton
    Friend WithEvents rgbAllUsers As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOutputLog As ExButton.Ex2Button
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblSQLFileDescription As System.Windows.Forms.Label
    Friend WithEvents cmdSelectSQLSetupFilePath As System.Windows.Forms.Button
    Friend WithEvents txtSQLSetupFilePath As System.Windows.Forms.TextBox
    Friend WithEvents pnlグループ3 As System.Windows.Forms.Panel
    Friend WithEvents pnlグループ2 As System.Windows.Forms.Panel
    Friend WithEvents pnlグループ1 As System.Windows.Forms.Panel
    Friend WithEvents lblGetInstallPathErr As System.Windows.Forms.Label

    Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' CS_NOCLOSE: disable the close button
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property
End Class
