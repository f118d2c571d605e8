Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlTitle = New System.Windows.Forms.Panel()
        Me.lblVersionNumber = New System.Windows.Forms.Label()
        Me.lblTopTitle = New System.Windows.Forms.Label()
        Me.pcbLogo = New System.Windows.Forms.PictureBox()
        Me.pcbIcon = New System.Windows.Forms.PictureBox()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.stsOperation = New System.Windows.Forms.StatusStrip()
        Me.SpcMain = New System.Windows.Forms.SplitContainer()
        Me.lblStep6Menu = New System.Windows.Forms.Label()
        Me.lblStep5Menu = New System.Windows.Forms.Label()
        Me.lblStep4Menu = New System.Windows.Forms.Label()
        Me.lblStep2Menu = New System.Windows.Forms.Label()
        Me.lblStep3Menu = New System.Windows.Forms.Label()
        Me.lblStep1Menu = New System.Windows.Forms.Label()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.lblGetInstallPathErr = New System.Windows.Forms.Label()
        Me.gpbSQLSetupPath = New System.Windows.Forms.GroupBox()
        Me.pnlグループ3 = New System.Windows.Forms.Panel()
        Me.lblSQLSetupPathErr = New System.Windows.Forms.Label()
        Me.lblSQLDescription = New System.Windows.Forms.Label()
        Me.pnlSQLPath = New System.Windows.Forms.Panel()
        Me.cmdSelectSQLSetupPath = New System.Windows.Forms.Button()
        Me.txtSQLSetupPath = New System.Windows.Forms.TextBox()
        Me.pnlSelectInstance = New System.Windows.Forms.Panel()
        Me.cmbInstance = New System.Windows.Forms.ComboBox()
        Me.pnlグループ2 = New System.Windows.Forms.Panel()
        Me.txtSQLSetupFilePath = New System.Windows.Forms.TextBox()
        Me.cmdSelectSQLSetupFilePath = New System.Windows.Forms.Button()
        Me.lblSQLFileDescription = New System.Windows.Forms.Label()
        Me.pnlグループ1 = New System.Windows.Forms.Panel()
        Me.rgbSelectInstance = New System.Windows.Forms.RadioButton()
        Me.rgbAutoInstall = New System.Windows.Forms.RadioButton()
        Me.lblAlreadyInstalled = New System.Windows.Forms.Label()
        Me.lblStep2Description = New System.Windows.Forms.Label()
        Me.gpbLicense = New System.Windows.Forms.GroupBox()
        Me.txtLicense = New System.Windows.Forms.TextBox()
        Me.cmdSelectLicensePath = New System.Windows.Forms.Button()
        Me.gpbSetupPath = New System.Windows.Forms.GroupBox()
        Me.rgbStandAloneAllUser = New System.Windows.Forms.RadioButton()
        Me.rgbAllUsers = New System.Windows.Forms.RadioButton()
        Me.lblSetupPathWriteErr = New System.Windows.Forms.Label()
        Me.txtSetupPath = New System.Windows.Forms.TextBox()
        Me.cmdSelectSetupPath = New System.Windows.Forms.Button()
        Me.lblStep2Title = New System.Windows.Forms.Label()
        Me.pnlStep3 = New System.Windows.Forms.Panel()
        Me.gpbPcComResult = New System.Windows.Forms.GroupBox()
        Me.lblPcComResult = New System.Windows.Forms.Label()
        Me.lvwPcComposition = New System.Windows.Forms.ListView()
        Me.colPcComName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPcComRefValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColPcComTolerance = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPcComDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblPcCompositionTitle = New System.Windows.Forms.Label()
        Me.lblStep3Description = New System.Windows.Forms.Label()
        Me.lblStep3Title = New System.Windows.Forms.Label()
        Me.pnlStep4 = New System.Windows.Forms.Panel()
        Me.lvwComponent = New System.Windows.Forms.ListView()
        Me.colComponentStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colComponentNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colComponentName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colComponentResult = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colComponentStartTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colComponentEndTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colComponentProgTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblTotalTimeComponent = New System.Windows.Forms.Label()
        Me.PgbProgressComponent = New System.Windows.Forms.ProgressBar()
        Me.cmdStartComponent = New ExButton.Ex2Button()
        Me.lblComponentResult = New System.Windows.Forms.Label()
        Me.lblComponentTitle = New System.Windows.Forms.Label()
        Me.lblStep4Description = New System.Windows.Forms.Label()
        Me.lblStep4Title = New System.Windows.Forms.Label()
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.lblStep1Description = New System.Windows.Forms.Label()
        Me.lblStep1Title = New System.Windows.Forms.Label()
        Me.pnlStep5 = New System.Windows.Forms.Panel()
        Me.cmdStart = New ExButton.Ex2Button()
        Me.lblErrorMessage = New System.Windows.Forms.Label()
        Me.lblTotalTime = New System.Windows.Forms.Label()
        Me.PgbProgress = New System.Windows.Forms.ProgressBar()
        Me.lvwProgress = New System.Windows.Forms.ListView()
        Me.colPrgStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPrgNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPrgName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colProgResult = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colStartTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colEndTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colProgTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblProgressTitle = New System.Windows.Forms.Label()
        Me.lblStep5Description = New System.Windows.Forms.Label()
        Me.lblStep5Title = New System.Windows.Forms.Label()
        Me.pnlStep6 = New System.Windows.Forms.Panel()
        Me.lblStep6EndMessage = New System.Windows.Forms.Label()
        Me.lblStep6SuccessMessage = New System.Windows.Forms.Label()
        Me.lblStep6Title = New System.Windows.Forms.Label()
        Me.cmsComponentInstall = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmInstallStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.timSetupStart = New System.Windows.Forms.Timer(Me.components)
        Me.cmdCancel = New ExButton.Ex2Button()
        Me.cmdNext = New ExButton.Ex2Button()
        Me.cmdPrevious = New ExButton.Ex2Button()
        Me.cmdOutputLog = New ExButton.Ex2Button()
        Me.pnlTitle.SuspendLayout()
        CType(Me.pcbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pcbIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SpcMain.Panel1.SuspendLayout()
        Me.SpcMain.Panel2.SuspendLayout()
        Me.SpcMain.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.gpbSQLSetupPath.SuspendLayout()
        Me.pnlグループ3.SuspendLayout()
        Me.pnlSQLPath.SuspendLayout()
        Me.pnlSelectInstance.SuspendLayout()
        Me.pnlグループ2.SuspendLayout()
        Me.pnlグループ1.SuspendLayout()
        Me.gpbLicense.SuspendLayout()
        Me.gpbSetupPath.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.gpbPcComResult.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep5.SuspendLayout()
        Me.pnlStep6.SuspendLayout()
        Me.cmsComponentInstall.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTitle.Controls.Add(Me.lblVersionNumber)
        Me.pnlTitle.Controls.Add(Me.lblTopTitle)
        Me.pnlTitle.Controls.Add(Me.pcbLogo)
        Me.pnlTitle.Controls.Add(Me.pcbIcon)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(894, 105)
        Me.pnlTitle.TabIndex = 2
        '
        'lblVersionNumber
        '
        Me.lblVersionNumber.AutoSize = True
        Me.lblVersionNumber.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblVersionNumber.Location = New System.Drawing.Point(15, 74)
        Me.lblVersionNumber.Name = "lblVersionNumber"
        Me.lblVersionNumber.Size = New System.Drawing.Size(117, 15)
        Me.lblVersionNumber.TabIndex = 8
        Me.lblVersionNumber.Text = "lblVersionNumber"
        Me.lblVersionNumber.Visible = False
        '
        'lblTopTitle
        '
        Me.lblTopTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTopTitle.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTopTitle.Location = New System.Drawing.Point(77, 7)
        Me.lblTopTitle.Name = "lblTopTitle"
        Me.lblTopTitle.Size = New System.Drawing.Size(786, 64)
        Me.lblTopTitle.TabIndex = 0
        Me.lblTopTitle.Text = "lblTopTitle" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ああ"
        Me.lblTopTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pcbLogo
        '
        Me.pcbLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pcbLogo.Image = CType(resources.GetObject("pcbLogo.Image"), System.Drawing.Image)
        Me.pcbLogo.InitialImage = Nothing
        Me.pcbLogo.Location = New System.Drawing.Point(400, 36)
        Me.pcbLogo.Name = "pcbLogo"
        Me.pcbLogo.Size = New System.Drawing.Size(490, 70)
        Me.pcbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pcbLogo.TabIndex = 2
        Me.pcbLogo.TabStop = False
        Me.pcbLogo.Visible = False
        '
        'pcbIcon
        '
        Me.pcbIcon.Location = New System.Drawing.Point(15, 13)
        Me.pcbIcon.Name = "pcbIcon"
        Me.pcbIcon.Size = New System.Drawing.Size(55, 55)
        Me.pcbIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pcbIcon.TabIndex = 1
        Me.pcbIcon.TabStop = False
        '
        'lblCopyright
        '
        Me.lblCopyright.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCopyright.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCopyright.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCopyright.Location = New System.Drawing.Point(0, 391)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.lblCopyright.Size = New System.Drawing.Size(662, 24)
        Me.lblCopyright.TabIndex = 9
        Me.lblCopyright.Text = "Copyright Example Soft 2017"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'stsOperation
        '
        Me.stsOperation.AutoSize = False
        Me.stsOperation.Location = New System.Drawing.Point(0, 522)
        Me.stsOperation.Name = "stsOperation"
        Me.stsOperation.Size = New System.Drawing.Size(894, 50)
        Me.stsOperation.SizingGrip = False
        Me.stsOperation.TabIndex = 3
        '
        'SpcMain
        '
        Me.SpcMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SpcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpcMain.Location = New System.Drawing.Point(0, 105)
        Me.SpcMain.Name = "SpcMain"
        '
        'SpcMain.Panel1
        '
        Me.SpcMain.Panel1.Controls.Add(Me.lblStep6Menu)
        Me.SpcMain.Panel1.Controls.Add(Me.lblStep5Menu)
        Me.SpcMain.Panel1.Controls.Add(Me.lblStep4Menu)
        Me.SpcMain.Panel1.Controls.Add(Me.lblStep2Menu)
        Me.SpcMain.Panel1.Controls.Add(Me.lblStep3Menu)
        Me.SpcMain.Panel1.Controls.Add(Me.lblStep1Menu)
        Me.SpcMain.Panel1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        '
        'SpcMain.Panel2
        '
        Me.SpcMain.Panel2.Controls.Add(Me.pnlStep2)
        Me.SpcMain.Panel2.Controls.Add(Me.pnlStep3)
        Me.SpcMain.Panel2.Controls.Add(Me.pnlStep4)
        Me.SpcMain.Panel2.Controls.Add(Me.pnlStep1)
        Me.SpcMain.Panel2.Controls.Add(Me.pnlStep5)
        Me.SpcMain.Panel2.Controls.Add(Me.pnlStep6)
        Me.SpcMain.Panel2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SpcMain.Size = New System.Drawing.Size(894, 417)
        Me.SpcMain.SplitterDistance = 226
        Me.SpcMain.TabIndex = 5
        '
        'lblStep6Menu
        '
        Me.lblStep6Menu.AutoSize = True
        Me.lblStep6Menu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep6Menu.Location = New System.Drawing.Point(6, 252)
        Me.lblStep6Menu.Name = "lblStep6Menu"
        Me.lblStep6Menu.Size = New System.Drawing.Size(92, 15)
        Me.lblStep6Menu.TabIndex = 12
        Me.lblStep6Menu.Text = "lblStep6Menu"
        '
        'lblStep5Menu
        '
        Me.lblStep5Menu.AutoSize = True
        Me.lblStep5Menu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep5Menu.Location = New System.Drawing.Point(6, 207)
        Me.lblStep5Menu.Name = "lblStep5Menu"
        Me.lblStep5Menu.Size = New System.Drawing.Size(92, 15)
        Me.lblStep5Menu.TabIndex = 11
        Me.lblStep5Menu.Text = "lblStep5Menu"
        '
        'lblStep4Menu
        '
        Me.lblStep4Menu.AutoSize = True
        Me.lblStep4Menu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep4Menu.Location = New System.Drawing.Point(6, 162)
        Me.lblStep4Menu.Name = "lblStep4Menu"
        Me.lblStep4Menu.Size = New System.Drawing.Size(92, 15)
        Me.lblStep4Menu.TabIndex = 10
        Me.lblStep4Menu.Text = "lblStep4Menu"
        '
        'lblStep2Menu
        '
        Me.lblStep2Menu.AutoSize = True
        Me.lblStep2Menu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep2Menu.Location = New System.Drawing.Point(6, 72)
        Me.lblStep2Menu.Name = "lblStep2Menu"
        Me.lblStep2Menu.Size = New System.Drawing.Size(92, 15)
        Me.lblStep2Menu.TabIndex = 9
        Me.lblStep2Menu.Text = "lblStep2Menu"
        '
        'lblStep3Menu
        '
        Me.lblStep3Menu.AutoSize = True
        Me.lblStep3Menu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep3Menu.Location = New System.Drawing.Point(6, 117)
        Me.lblStep3Menu.Name = "lblStep3Menu"
        Me.lblStep3Menu.Size = New System.Drawing.Size(92, 15)
        Me.lblStep3Menu.TabIndex = 8
        Me.lblStep3Menu.Text = "lblStep3Menu"
        '
        'lblStep1Menu
        '
        Me.lblStep1Menu.AutoSize = True
        Me.lblStep1Menu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep1Menu.Location = New System.Drawing.Point(6, 27)
        Me.lblStep1Menu.Name = "lblStep1Menu"
        Me.lblStep1Menu.Size = New System.Drawing.Size(92, 15)
        Me.lblStep1Menu.TabIndex = 7
        Me.lblStep1Menu.Text = "lblStep1Menu"
        '
        'pnlStep2
        '
        Me.pnlStep2.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStep2.Controls.Add(Me.lblGetInstallPathErr)
        Me.pnlStep2.Controls.Add(Me.gpbSQLSetupPath)
        Me.pnlStep2.Controls.Add(Me.lblAlreadyInstalled)
        Me.pnlStep2.Controls.Add(Me.lblStep2Description)
        Me.pnlStep2.Controls.Add(Me.gpbLicense)
        Me.pnlStep2.Controls.Add(Me.gpbSetupPath)
        Me.pnlStep2.Controls.Add(Me.lblStep2Title)
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(662, 415)
        Me.pnlStep2.TabIndex = 7
        '
        'lblGetInstallPathErr
        '
        Me.lblGetInstallPathErr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGetInstallPathErr.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGetInstallPathErr.ForeColor = System.Drawing.Color.Red
        Me.lblGetInstallPathErr.Location = New System.Drawing.Point(307, 61)
        Me.lblGetInstallPathErr.Name = "lblGetInstallPathErr"
        Me.lblGetInstallPathErr.Size = New System.Drawing.Size(334, 24)
        Me.lblGetInstallPathErr.TabIndex = 11
        Me.lblGetInstallPathErr.Text = "※レジストリからインストールパスが特定できませんでした。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（レジストリ取得可できたが、指定したファイルが存在しない）"
        Me.lblGetInstallPathErr.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblGetInstallPathErr.Visible = False
        '
        'gpbSQLSetupPath
        '
        Me.gpbSQLSetupPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbSQLSetupPath.Controls.Add(Me.pnlグループ3)
        Me.gpbSQLSetupPath.Controls.Add(Me.pnlグループ2)
        Me.gpbSQLSetupPath.Controls.Add(Me.pnlグループ1)
        Me.gpbSQLSetupPath.Location = New System.Drawing.Point(23, 173)
        Me.gpbSQLSetupPath.Name = "gpbSQLSetupPath"
        Me.gpbSQLSetupPath.Size = New System.Drawing.Size(621, 170)
        Me.gpbSQLSetupPath.TabIndex = 8
        Me.gpbSQLSetupPath.TabStop = False
        Me.gpbSQLSetupPath.Text = "gpbSQLSetupPath"
        '
        'pnlグループ3
        '
        Me.pnlグループ3.Controls.Add(Me.lblSQLSetupPathErr)
        Me.pnlグループ3.Controls.Add(Me.lblSQLDescription)
        Me.pnlグループ3.Controls.Add(Me.pnlSQLPath)
        Me.pnlグループ3.Controls.Add(Me.pnlSelectInstance)
        Me.pnlグループ3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlグループ3.Location = New System.Drawing.Point(3, 99)
        Me.pnlグループ3.Name = "pnlグループ3"
        Me.pnlグループ3.Size = New System.Drawing.Size(615, 67)
        Me.pnlグループ3.TabIndex = 18
        '
        'lblSQLSetupPathErr
        '
        Me.lblSQLSetupPathErr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSQLSetupPathErr.AutoSize = True
        Me.lblSQLSetupPathErr.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSQLSetupPathErr.ForeColor = System.Drawing.Color.Red
        Me.lblSQLSetupPathErr.Location = New System.Drawing.Point(254, 50)
        Me.lblSQLSetupPathErr.Name = "lblSQLSetupPathErr"
        Me.lblSQLSetupPathErr.Size = New System.Drawing.Size(279, 12)
        Me.lblSQLSetupPathErr.TabIndex = 11
        Me.lblSQLSetupPathErr.Text = "指定したフォルダに対して、書き込み権限がありません"
        Me.lblSQLSetupPathErr.Visible = False
        '
        'lblSQLDescription
        '
        Me.lblSQLDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSQLDescription.AutoSize = True
        Me.lblSQLDescription.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSQLDescription.Location = New System.Drawing.Point(10, 6)
        Me.lblSQLDescription.Name = "lblSQLDescription"
        Me.lblSQLDescription.Size = New System.Drawing.Size(107, 13)
        Me.lblSQLDescription.TabIndex = 10
        Me.lblSQLDescription.Text = "lblSQLDescription"
        '
        'pnlSQLPath
        '
        Me.pnlSQLPath.Controls.Add(Me.cmdSelectSQLSetupPath)
        Me.pnlSQLPath.Controls.Add(Me.txtSQLSetupPath)
        Me.pnlSQLPath.Location = New System.Drawing.Point(3, 20)
        Me.pnlSQLPath.Name = "pnlSQLPath"
        Me.pnlSQLPath.Size = New System.Drawing.Size(607, 25)
        Me.pnlSQLPath.TabIndex = 10
        '
        'cmdSelectSQLSetupPath
        '
        Me.cmdSelectSQLSetupPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectSQLSetupPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSelectSQLSetupPath.Location = New System.Drawing.Point(543, 2)
        Me.cmdSelectSQLSetupPath.Name = "cmdSelectSQLSetupPath"
        Me.cmdSelectSQLSetupPath.Size = New System.Drawing.Size(60, 23)
        Me.cmdSelectSQLSetupPath.TabIndex = 4
        Me.cmdSelectSQLSetupPath.Text = "変更"
        Me.cmdSelectSQLSetupPath.UseVisualStyleBackColor = True
        '
        'txtSQLSetupPath
        '
        Me.txtSQLSetupPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQLSetupPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSQLSetupPath.Location = New System.Drawing.Point(15, 3)
        Me.txtSQLSetupPath.Name = "txtSQLSetupPath"
        Me.txtSQLSetupPath.Size = New System.Drawing.Size(520, 19)
        Me.txtSQLSetupPath.TabIndex = 5
        '
        'pnlSelectInstance
        '
        Me.pnlSelectInstance.Controls.Add(Me.cmbInstance)
        Me.pnlSelectInstance.Location = New System.Drawing.Point(3, 34)
        Me.pnlSelectInstance.Name = "pnlSelectInstance"
        Me.pnlSelectInstance.Size = New System.Drawing.Size(607, 25)
        Me.pnlSelectInstance.TabIndex = 10
        Me.pnlSelectInstance.Visible = False
        '
        'cmbInstance
        '
        Me.cmbInstance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbInstance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInstance.FormattingEnabled = True
        Me.cmbInstance.Location = New System.Drawing.Point(15, 2)
        Me.cmbInstance.Name = "cmbInstance"
        Me.cmbInstance.Size = New System.Drawing.Size(520, 21)
        Me.cmbInstance.TabIndex = 0
        '
        'pnlグループ2
        '
        Me.pnlグループ2.Controls.Add(Me.txtSQLSetupFilePath)
        Me.pnlグループ2.Controls.Add(Me.cmdSelectSQLSetupFilePath)
        Me.pnlグループ2.Controls.Add(Me.lblSQLFileDescription)
        Me.pnlグループ2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlグループ2.Location = New System.Drawing.Point(3, 50)
        Me.pnlグループ2.Name = "pnlグループ2"
        Me.pnlグループ2.Size = New System.Drawing.Size(615, 49)
        Me.pnlグループ2.TabIndex = 19
        Me.pnlグループ2.Visible = False
        '
        'txtSQLSetupFilePath
        '
        Me.txtSQLSetupFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQLSetupFilePath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtSQLSetupFilePath.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtSQLSetupFilePath.Location = New System.Drawing.Point(18, 22)
        Me.txtSQLSetupFilePath.Name = "txtSQLSetupFilePath"
        Me.txtSQLSetupFilePath.Size = New System.Drawing.Size(520, 19)
        Me.txtSQLSetupFilePath.TabIndex = 15
        '
        'cmdSelectSQLSetupFilePath
        '
        Me.cmdSelectSQLSetupFilePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectSQLSetupFilePath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSelectSQLSetupFilePath.Location = New System.Drawing.Point(546, 20)
        Me.cmdSelectSQLSetupFilePath.Name = "cmdSelectSQLSetupFilePath"
        Me.cmdSelectSQLSetupFilePath.Size = New System.Drawing.Size(60, 23)
        Me.cmdSelectSQLSetupFilePath.TabIndex = 14
        Me.cmdSelectSQLSetupFilePath.Text = "参照"
        Me.cmdSelectSQLSetupFilePath.UseVisualStyleBackColor = True
        '
        'lblSQLFileDescription
        '
        Me.lblSQLFileDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSQLFileDescription.AutoSize = True
        Me.lblSQLFileDescription.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSQLFileDescription.Location = New System.Drawing.Point(10, 8)
        Me.lblSQLFileDescription.Name = "lblSQLFileDescription"
        Me.lblSQLFileDescription.Size = New System.Drawing.Size(127, 13)
        Me.lblSQLFileDescription.TabIndex = 16
        Me.lblSQLFileDescription.Text = "lblSQLFileDescription"
        '
        'pnlグループ1
        '
        Me.pnlグループ1.Controls.Add(Me.rgbSelectInstance)
        Me.pnlグループ1.Controls.Add(Me.rgbAutoInstall)
        Me.pnlグループ1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlグループ1.Location = New System.Drawing.Point(3, 16)
        Me.pnlグループ1.Name = "pnlグループ1"
        Me.pnlグループ1.Size = New System.Drawing.Size(615, 34)
        Me.pnlグループ1.TabIndex = 17
        '
        'rgbSelectInstance
        '
        Me.rgbSelectInstance.AutoSize = True
        Me.rgbSelectInstance.Location = New System.Drawing.Point(13, 11)
        Me.rgbSelectInstance.Name = "rgbSelectInstance"
        Me.rgbSelectInstance.Size = New System.Drawing.Size(156, 17)
        Me.rgbSelectInstance.TabIndex = 13
        Me.rgbSelectInstance.TabStop = True
        Me.rgbSelectInstance.Text = "既存のインスタンスを使用"
        Me.rgbSelectInstance.UseVisualStyleBackColor = True
        '
        'rgbAutoInstall
        '
        Me.rgbAutoInstall.AutoSize = True
        Me.rgbAutoInstall.Location = New System.Drawing.Point(192, 10)
        Me.rgbAutoInstall.Name = "rgbAutoInstall"
        Me.rgbAutoInstall.Size = New System.Drawing.Size(137, 17)
        Me.rgbAutoInstall.TabIndex = 12
        Me.rgbAutoInstall.TabStop = True
        Me.rgbAutoInstall.Text = "新規自動インストール"
        Me.rgbAutoInstall.UseVisualStyleBackColor = True
        '
        'lblAlreadyInstalled
        '
        Me.lblAlreadyInstalled.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAlreadyInstalled.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAlreadyInstalled.ForeColor = System.Drawing.Color.Red
        Me.lblAlreadyInstalled.Location = New System.Drawing.Point(26, 300)
        Me.lblAlreadyInstalled.Name = "lblAlreadyInstalled"
        Me.lblAlreadyInstalled.Size = New System.Drawing.Size(624, 31)
        Me.lblAlreadyInstalled.TabIndex = 3
        Me.lblAlreadyInstalled.Text = "lblAlreadyInstalled" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.lblAlreadyInstalled.Visible = False
        '
        'lblStep2Description
        '
        Me.lblStep2Description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStep2Description.AutoSize = True
        Me.lblStep2Description.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep2Description.Location = New System.Drawing.Point(15, 70)
        Me.lblStep2Description.Name = "lblStep2Description"
        Me.lblStep2Description.Size = New System.Drawing.Size(129, 15)
        Me.lblStep2Description.TabIndex = 9
        Me.lblStep2Description.Text = "lblStep2Description"
        '
        'gpbLicense
        '
        Me.gpbLicense.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbLicense.Controls.Add(Me.txtLicense)
        Me.gpbLicense.Controls.Add(Me.cmdSelectLicensePath)
        Me.gpbLicense.Location = New System.Drawing.Point(23, 354)
        Me.gpbLicense.Name = "gpbLicense"
        Me.gpbLicense.Size = New System.Drawing.Size(620, 46)
        Me.gpbLicense.TabIndex = 8
        Me.gpbLicense.TabStop = False
        Me.gpbLicense.Text = "gpbLicense"
        Me.gpbLicense.Visible = False
        '
        'txtLicense
        '
        Me.txtLicense.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLicense.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLicense.Location = New System.Drawing.Point(20, 19)
        Me.txtLicense.Name = "txtLicense"
        Me.txtLicense.Size = New System.Drawing.Size(520, 19)
        Me.txtLicense.TabIndex = 5
        '
        'cmdSelectLicensePath
        '
        Me.cmdSelectLicensePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectLicensePath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSelectLicensePath.Location = New System.Drawing.Point(551, 17)
        Me.cmdSelectLicensePath.Name = "cmdSelectLicensePath"
        Me.cmdSelectLicensePath.Size = New System.Drawing.Size(60, 23)
        Me.cmdSelectLicensePath.TabIndex = 4
        Me.cmdSelectLicensePath.Text = "読み込み"
        Me.cmdSelectLicensePath.UseVisualStyleBackColor = True
        '
        'gpbSetupPath
        '
        Me.gpbSetupPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbSetupPath.Controls.Add(Me.rgbStandAloneAllUser)
        Me.gpbSetupPath.Controls.Add(Me.rgbAllUsers)
        Me.gpbSetupPath.Controls.Add(Me.lblSetupPathWriteErr)
        Me.gpbSetupPath.Controls.Add(Me.txtSetupPath)
        Me.gpbSetupPath.Controls.Add(Me.cmdSelectSetupPath)
        Me.gpbSetupPath.Location = New System.Drawing.Point(23, 89)
        Me.gpbSetupPath.Name = "gpbSetupPath"
        Me.gpbSetupPath.Size = New System.Drawing.Size(621, 78)
        Me.gpbSetupPath.TabIndex = 7
        Me.gpbSetupPath.TabStop = False
        Me.gpbSetupPath.Text = "gpbSetupPath"
        '
        'rgbStandAloneAllUser
        '
        Me.rgbStandAloneAllUser.AutoSize = True
        Me.rgbStandAloneAllUser.Location = New System.Drawing.Point(140, 52)
        Me.rgbStandAloneAllUser.Name = "rgbStandAloneAllUser"
        Me.rgbStandAloneAllUser.Size = New System.Drawing.Size(112, 17)
        Me.rgbStandAloneAllUser.TabIndex = 15
        Me.rgbStandAloneAllUser.Text = "このユーザーのみ"
        Me.rgbStandAloneAllUser.UseVisualStyleBackColor = True
        Me.rgbStandAloneAllUser.Visible = False
        '
        'rgbAllUsers
        '
        Me.rgbAllUsers.AutoSize = True
        Me.rgbAllUsers.Checked = True
        Me.rgbAllUsers.Location = New System.Drawing.Point(22, 52)
        Me.rgbAllUsers.Name = "rgbAllUsers"
        Me.rgbAllUsers.Size = New System.Drawing.Size(112, 17)
        Me.rgbAllUsers.TabIndex = 14
        Me.rgbAllUsers.TabStop = True
        Me.rgbAllUsers.Text = "すべてのユーザー"
        Me.rgbAllUsers.UseVisualStyleBackColor = True
        Me.rgbAllUsers.Visible = False
        '
        'lblSetupPathWriteErr
        '
        Me.lblSetupPathWriteErr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSetupPathWriteErr.AutoSize = True
        Me.lblSetupPathWriteErr.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSetupPathWriteErr.ForeColor = System.Drawing.Color.Red
        Me.lblSetupPathWriteErr.Location = New System.Drawing.Point(303, 52)
        Me.lblSetupPathWriteErr.Name = "lblSetupPathWriteErr"
        Me.lblSetupPathWriteErr.Size = New System.Drawing.Size(279, 12)
        Me.lblSetupPathWriteErr.TabIndex = 10
        Me.lblSetupPathWriteErr.Text = "指定したフォルダに対して、書き込み権限がありません"
        Me.lblSetupPathWriteErr.Visible = False
        '
        'txtSetupPath
        '
        Me.txtSetupPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSetupPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSetupPath.Location = New System.Drawing.Point(20, 29)
        Me.txtSetupPath.Name = "txtSetupPath"
        Me.txtSetupPath.Size = New System.Drawing.Size(525, 19)
        Me.txtSetupPath.TabIndex = 5
        '
        'cmdSelectSetupPath
        '
        Me.cmdSelectSetupPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectSetupPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSelectSetupPath.Location = New System.Drawing.Point(550, 26)
        Me.cmdSelectSetupPath.Name = "cmdSelectSetupPath"
        Me.cmdSelectSetupPath.Size = New System.Drawing.Size(60, 23)
        Me.cmdSelectSetupPath.TabIndex = 4
        Me.cmdSelectSetupPath.Text = "変更"
        Me.cmdSelectSetupPath.UseVisualStyleBackColor = True
        '
        'lblStep2Title
        '
        Me.lblStep2Title.AutoSize = True
        Me.lblStep2Title.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep2Title.Location = New System.Drawing.Point(15, 30)
        Me.lblStep2Title.Name = "lblStep2Title"
        Me.lblStep2Title.Size = New System.Drawing.Size(147, 24)
        Me.lblStep2Title.TabIndex = 0
        Me.lblStep2Title.Text = "lblStep2Title"
        '
        'pnlStep3
        '
        Me.pnlStep3.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStep3.Controls.Add(Me.gpbPcComResult)
        Me.pnlStep3.Controls.Add(Me.lvwPcComposition)
        Me.pnlStep3.Controls.Add(Me.lblPcCompositionTitle)
        Me.pnlStep3.Controls.Add(Me.lblStep3Description)
        Me.pnlStep3.Controls.Add(Me.lblStep3Title)
        Me.pnlStep3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep3.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(662, 415)
        Me.pnlStep3.TabIndex = 8
        '
        'gpbPcComResult
        '
        Me.gpbPcComResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbPcComResult.Controls.Add(Me.lblPcComResult)
        Me.gpbPcComResult.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gpbPcComResult.Location = New System.Drawing.Point(20, 324)
        Me.gpbPcComResult.Name = "gpbPcComResult"
        Me.gpbPcComResult.Size = New System.Drawing.Size(631, 84)
        Me.gpbPcComResult.TabIndex = 14
        Me.gpbPcComResult.TabStop = False
        Me.gpbPcComResult.Text = "【診断結果】"
        '
        'lblPcComResult
        '
        Me.lblPcComResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPcComResult.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPcComResult.ForeColor = System.Drawing.Color.Blue
        Me.lblPcComResult.Location = New System.Drawing.Point(9, 23)
        Me.lblPcComResult.Name = "lblPcComResult"
        Me.lblPcComResult.Size = New System.Drawing.Size(616, 51)
        Me.lblPcComResult.TabIndex = 12
        Me.lblPcComResult.Text = "lblResult"
        Me.lblPcComResult.Visible = False
        '
        'lvwPcComposition
        '
        Me.lvwPcComposition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwPcComposition.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPcComName, Me.colPcComRefValue, Me.ColPcComTolerance, Me.colPcComDescription})
        Me.lvwPcComposition.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lvwPcComposition.FullRowSelect = True
        Me.lvwPcComposition.HideSelection = False
        Me.lvwPcComposition.Location = New System.Drawing.Point(18, 125)
        Me.lvwPcComposition.MultiSelect = False
        Me.lvwPcComposition.Name = "lvwPcComposition"
        Me.lvwPcComposition.Size = New System.Drawing.Size(632, 192)
        Me.lvwPcComposition.TabIndex = 11
        Me.lvwPcComposition.UseCompatibleStateImageBehavior = False
        Me.lvwPcComposition.View = System.Windows.Forms.View.Details
        '
        'colPcComName
        '
        Me.colPcComName.Text = "構成名"
        Me.colPcComName.Width = 235
        '
        'colPcComRefValue
        '
        Me.colPcComRefValue.Text = "診断"
        Me.colPcComRefValue.Width = 150
        '
        'ColPcComTolerance
        '
        Me.ColPcComTolerance.Text = "必須要件"
        Me.ColPcComTolerance.Width = 150
        '
        'colPcComDescription
        '
        Me.colPcComDescription.Text = "解説"
        Me.colPcComDescription.Width = 350
        '
        'lblPcCompositionTitle
        '
        Me.lblPcCompositionTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPcCompositionTitle.AutoSize = True
        Me.lblPcCompositionTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPcCompositionTitle.Location = New System.Drawing.Point(15, 105)
        Me.lblPcCompositionTitle.Name = "lblPcCompositionTitle"
        Me.lblPcCompositionTitle.Size = New System.Drawing.Size(127, 13)
        Me.lblPcCompositionTitle.TabIndex = 10
        Me.lblPcCompositionTitle.Text = "【コンピュータの構成】"
        '
        'lblStep3Description
        '
        Me.lblStep3Description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStep3Description.AutoSize = True
        Me.lblStep3Description.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep3Description.Location = New System.Drawing.Point(15, 70)
        Me.lblStep3Description.Name = "lblStep3Description"
        Me.lblStep3Description.Size = New System.Drawing.Size(129, 15)
        Me.lblStep3Description.TabIndex = 10
        Me.lblStep3Description.Text = "lblStep3Description"
        '
        'lblStep3Title
        '
        Me.lblStep3Title.AutoSize = True
        Me.lblStep3Title.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep3Title.Location = New System.Drawing.Point(15, 30)
        Me.lblStep3Title.Name = "lblStep3Title"
        Me.lblStep3Title.Size = New System.Drawing.Size(147, 24)
        Me.lblStep3Title.TabIndex = 0
        Me.lblStep3Title.Text = "lblStep3Title"
        '
        'pnlStep4
        '
        Me.pnlStep4.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStep4.Controls.Add(Me.lvwComponent)
        Me.pnlStep4.Controls.Add(Me.lblTotalTimeComponent)
        Me.pnlStep4.Controls.Add(Me.PgbProgressComponent)
        Me.pnlStep4.Controls.Add(Me.cmdStartComponent)
        Me.pnlStep4.Controls.Add(Me.lblComponentResult)
        Me.pnlStep4.Controls.Add(Me.lblComponentTitle)
        Me.pnlStep4.Controls.Add(Me.lblStep4Description)
        Me.pnlStep4.Controls.Add(Me.lblStep4Title)
        Me.pnlStep4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep4.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep4.Name = "pnlStep4"
        Me.pnlStep4.Size = New System.Drawing.Size(662, 415)
        Me.pnlStep4.TabIndex = 9
        '
        'lvwComponent
        '
        Me.lvwComponent.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colComponentStatus, Me.colComponentNumber, Me.colComponentName, Me.colComponentResult, Me.colComponentStartTime, Me.colComponentEndTime, Me.colComponentProgTime})
        Me.lvwComponent.ContextMenuStrip = Me.cmsComponentInstall
        Me.lvwComponent.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lvwComponent.FullRowSelect = True
        Me.lvwComponent.Location = New System.Drawing.Point(18, 125)
        Me.lvwComponent.Name = "lvwComponent"
        Me.lvwComponent.Size = New System.Drawing.Size(633, 215)
        Me.lvwComponent.TabIndex = 24
        Me.lvwComponent.UseCompatibleStateImageBehavior = False
        Me.lvwComponent.View = System.Windows.Forms.View.Details
        '
        'colComponentStatus
        '
        Me.colComponentStatus.Text = "状況"
        Me.colComponentStatus.Width = 50
        '
        'colComponentNumber
        '
        Me.colComponentNumber.Text = "No"
        Me.colComponentNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colComponentNumber.Width = 30
        '
        'colComponentName
        '
        Me.colComponentName.Text = "処理内容"
        Me.colComponentName.Width = 250
        '
        'colComponentResult
        '
        Me.colComponentResult.Text = "結果"
        Me.colComponentResult.Width = 296
        '
        'colComponentStartTime
        '
        Me.colComponentStartTime.Text = "開始日時"
        Me.colComponentStartTime.Width = 0
        '
        'colComponentEndTime
        '
        Me.colComponentEndTime.Text = "終了日時"
        Me.colComponentEndTime.Width = 0
        '
        'colComponentProgTime
        '
        Me.colComponentProgTime.Text = "処理時間"
        Me.colComponentProgTime.Width = 2
        '
        'lblTotalTimeComponent
        '
        Me.lblTotalTimeComponent.AutoSize = True
        Me.lblTotalTimeComponent.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTotalTimeComponent.Location = New System.Drawing.Point(551, 108)
        Me.lblTotalTimeComponent.Name = "lblTotalTimeComponent"
        Me.lblTotalTimeComponent.Size = New System.Drawing.Size(59, 12)
        Me.lblTotalTimeComponent.TabIndex = 23
        Me.lblTotalTimeComponent.Text = "実行時間："
        Me.lblTotalTimeComponent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTotalTimeComponent.Visible = False
        '
        'PgbProgressComponent
        '
        Me.PgbProgressComponent.Location = New System.Drawing.Point(249, 104)
        Me.PgbProgressComponent.Name = "PgbProgressComponent"
        Me.PgbProgressComponent.Size = New System.Drawing.Size(297, 17)
        Me.PgbProgressComponent.TabIndex = 22
        Me.PgbProgressComponent.Visible = False
        '
        'cmdStartComponent
        '
        Me.cmdStartComponent.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdStartComponent.Enabled = False
        Me.cmdStartComponent.EnabledFalseColorCtl = True
        Me.cmdStartComponent.EnabledFalseImageCtl = True
        Me.cmdStartComponent.ForeColor = System.Drawing.Color.White
        Me.cmdStartComponent.Location = New System.Drawing.Point(526, 345)
        Me.cmdStartComponent.Name = "cmdStartComponent"
        Me.cmdStartComponent.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdStartComponent.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdStartComponent.OnMouseLeaveImage = Nothing
        Me.cmdStartComponent.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdStartComponent.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdStartComponent.OnMouseOnImage = Nothing
        Me.cmdStartComponent.Size = New System.Drawing.Size(125, 35)
        Me.cmdStartComponent.TabIndex = 11
        Me.cmdStartComponent.Text = "インストール開始"
        Me.cmdStartComponent.UseVisualStyleBackColor = False
        '
        'lblComponentResult
        '
        Me.lblComponentResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblComponentResult.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComponentResult.ForeColor = System.Drawing.Color.Blue
        Me.lblComponentResult.Location = New System.Drawing.Point(24, 347)
        Me.lblComponentResult.Name = "lblComponentResult"
        Me.lblComponentResult.Size = New System.Drawing.Size(491, 61)
        Me.lblComponentResult.TabIndex = 12
        Me.lblComponentResult.Text = "lblComponentResult"
        '
        'lblComponentTitle
        '
        Me.lblComponentTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblComponentTitle.AutoSize = True
        Me.lblComponentTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComponentTitle.Location = New System.Drawing.Point(15, 105)
        Me.lblComponentTitle.Name = "lblComponentTitle"
        Me.lblComponentTitle.Size = New System.Drawing.Size(141, 13)
        Me.lblComponentTitle.TabIndex = 16
        Me.lblComponentTitle.Text = "【コンポーネントの確認】"
        '
        'lblStep4Description
        '
        Me.lblStep4Description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStep4Description.AutoSize = True
        Me.lblStep4Description.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep4Description.Location = New System.Drawing.Point(15, 70)
        Me.lblStep4Description.Name = "lblStep4Description"
        Me.lblStep4Description.Size = New System.Drawing.Size(129, 15)
        Me.lblStep4Description.TabIndex = 11
        Me.lblStep4Description.Text = "lblStep4Description"
        '
        'lblStep4Title
        '
        Me.lblStep4Title.AutoSize = True
        Me.lblStep4Title.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep4Title.Location = New System.Drawing.Point(15, 30)
        Me.lblStep4Title.Name = "lblStep4Title"
        Me.lblStep4Title.Size = New System.Drawing.Size(147, 24)
        Me.lblStep4Title.TabIndex = 0
        Me.lblStep4Title.Text = "lblStep4Title"
        Me.lblStep4Title.UseMnemonic = False
        '
        'pnlStep1
        '
        Me.pnlStep1.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStep1.Controls.Add(Me.lblCopyright)
        Me.pnlStep1.Controls.Add(Me.lblStep1Description)
        Me.pnlStep1.Controls.Add(Me.lblStep1Title)
        Me.pnlStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(662, 415)
        Me.pnlStep1.TabIndex = 6
        '
        'lblStep1Description
        '
        Me.lblStep1Description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStep1Description.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep1Description.Location = New System.Drawing.Point(35, 85)
        Me.lblStep1Description.Name = "lblStep1Description"
        Me.lblStep1Description.Size = New System.Drawing.Size(612, 255)
        Me.lblStep1Description.TabIndex = 1
        Me.lblStep1Description.Text = "lblStep1Description"
        '
        'lblStep1Title
        '
        Me.lblStep1Title.AutoSize = True
        Me.lblStep1Title.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep1Title.Location = New System.Drawing.Point(15, 30)
        Me.lblStep1Title.Name = "lblStep1Title"
        Me.lblStep1Title.Size = New System.Drawing.Size(147, 24)
        Me.lblStep1Title.TabIndex = 0
        Me.lblStep1Title.Text = "lblStep1Title"
        '
        'pnlStep5
        '
        Me.pnlStep5.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStep5.Controls.Add(Me.cmdStart)
        Me.pnlStep5.Controls.Add(Me.lblErrorMessage)
        Me.pnlStep5.Controls.Add(Me.lblTotalTime)
        Me.pnlStep5.Controls.Add(Me.PgbProgress)
        Me.pnlStep5.Controls.Add(Me.lvwProgress)
        Me.pnlStep5.Controls.Add(Me.lblProgressTitle)
        Me.pnlStep5.Controls.Add(Me.lblStep5Description)
        Me.pnlStep5.Controls.Add(Me.lblStep5Title)
        Me.pnlStep5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep5.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep5.Name = "pnlStep5"
        Me.pnlStep5.Size = New System.Drawing.Size(662, 415)
        Me.pnlStep5.TabIndex = 10
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdStart.EnabledFalseColorCtl = True
        Me.cmdStart.EnabledFalseImageCtl = True
        Me.cmdStart.ForeColor = System.Drawing.Color.White
        Me.cmdStart.Location = New System.Drawing.Point(526, 343)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdStart.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdStart.OnMouseLeaveImage = Nothing
        Me.cmdStart.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdStart.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdStart.OnMouseOnImage = Nothing
        Me.cmdStart.Size = New System.Drawing.Size(125, 35)
        Me.cmdStart.TabIndex = 10
        Me.cmdStart.Text = "セットアップ開始"
        Me.cmdStart.UseVisualStyleBackColor = False
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrorMessage.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblErrorMessage.ForeColor = System.Drawing.Color.Red
        Me.lblErrorMessage.Location = New System.Drawing.Point(24, 346)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Size = New System.Drawing.Size(491, 59)
        Me.lblErrorMessage.TabIndex = 23
        Me.lblErrorMessage.Text = "セットアップの途中でエラーが発生しました。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "エラー箇所を上記の一覧で確認してください。"
        Me.lblErrorMessage.Visible = False
        '
        'lblTotalTime
        '
        Me.lblTotalTime.AutoSize = True
        Me.lblTotalTime.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTotalTime.Location = New System.Drawing.Point(551, 108)
        Me.lblTotalTime.Name = "lblTotalTime"
        Me.lblTotalTime.Size = New System.Drawing.Size(59, 12)
        Me.lblTotalTime.TabIndex = 21
        Me.lblTotalTime.Text = "実行時間："
        Me.lblTotalTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTotalTime.Visible = False
        '
        'PgbProgress
        '
        Me.PgbProgress.Location = New System.Drawing.Point(249, 104)
        Me.PgbProgress.Name = "PgbProgress"
        Me.PgbProgress.Size = New System.Drawing.Size(297, 17)
        Me.PgbProgress.TabIndex = 20
        Me.PgbProgress.Visible = False
        '
        'lvwProgress
        '
        Me.lvwProgress.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPrgStatus, Me.colPrgNumber, Me.colPrgName, Me.colProgResult, Me.colStartTime, Me.colEndTime, Me.colProgTime})
        Me.lvwProgress.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lvwProgress.FullRowSelect = True
        Me.lvwProgress.Location = New System.Drawing.Point(18, 128)
        Me.lvwProgress.Name = "lvwProgress"
        Me.lvwProgress.Size = New System.Drawing.Size(633, 212)
        Me.lvwProgress.TabIndex = 19
        Me.lvwProgress.UseCompatibleStateImageBehavior = False
        Me.lvwProgress.View = System.Windows.Forms.View.Details
        '
        'colPrgStatus
        '
        Me.colPrgStatus.Text = "状況"
        Me.colPrgStatus.Width = 50
        '
        'colPrgNumber
        '
        Me.colPrgNumber.Text = "No"
        Me.colPrgNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colPrgNumber.Width = 26
        '
        'colPrgName
        '
        Me.colPrgName.Text = "処理内容"
        Me.colPrgName.Width = 410
        '
        'colProgResult
        '
        Me.colProgResult.Text = "結果"
        Me.colProgResult.Width = 142
        '
        'colStartTime
        '
        Me.colStartTime.Text = "開始日時"
        Me.colStartTime.Width = 0
        '
        'colEndTime
        '
        Me.colEndTime.Text = "終了日時"
        Me.colEndTime.Width = 0
        '
        'colProgTime
        '
        Me.colProgTime.Text = "処理時間"
        Me.colProgTime.Width = 0
        '
        'lblProgressTitle
        '
        Me.lblProgressTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgressTitle.AutoSize = True
        Me.lblProgressTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProgressTitle.Location = New System.Drawing.Point(15, 104)
        Me.lblProgressTitle.Name = "lblProgressTitle"
        Me.lblProgressTitle.Size = New System.Drawing.Size(79, 13)
        Me.lblProgressTitle.TabIndex = 18
        Me.lblProgressTitle.Text = "【進捗状況】"
        '
        'lblStep5Description
        '
        Me.lblStep5Description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStep5Description.AutoSize = True
        Me.lblStep5Description.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep5Description.Location = New System.Drawing.Point(15, 70)
        Me.lblStep5Description.Name = "lblStep5Description"
        Me.lblStep5Description.Size = New System.Drawing.Size(129, 15)
        Me.lblStep5Description.TabIndex = 11
        Me.lblStep5Description.Text = "lblStep5Description"
        '
        'lblStep5Title
        '
        Me.lblStep5Title.AutoSize = True
        Me.lblStep5Title.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep5Title.Location = New System.Drawing.Point(15, 30)
        Me.lblStep5Title.Name = "lblStep5Title"
        Me.lblStep5Title.Size = New System.Drawing.Size(147, 24)
        Me.lblStep5Title.TabIndex = 0
        Me.lblStep5Title.Text = "lblStep5Title"
        '
        'pnlStep6
        '
        Me.pnlStep6.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStep6.Controls.Add(Me.lblStep6EndMessage)
        Me.pnlStep6.Controls.Add(Me.lblStep6SuccessMessage)
        Me.pnlStep6.Controls.Add(Me.lblStep6Title)
        Me.pnlStep6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep6.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep6.Name = "pnlStep6"
        Me.pnlStep6.Size = New System.Drawing.Size(662, 415)
        Me.pnlStep6.TabIndex = 11
        '
        'lblStep6EndMessage
        '
        Me.lblStep6EndMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStep6EndMessage.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep6EndMessage.ForeColor = System.Drawing.Color.Black
        Me.lblStep6EndMessage.Location = New System.Drawing.Point(35, 222)
        Me.lblStep6EndMessage.Name = "lblStep6EndMessage"
        Me.lblStep6EndMessage.Size = New System.Drawing.Size(595, 84)
        Me.lblStep6EndMessage.TabIndex = 3
        Me.lblStep6EndMessage.Text = "lblStep6EndMessage"
        '
        'lblStep6SuccessMessage
        '
        Me.lblStep6SuccessMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStep6SuccessMessage.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep6SuccessMessage.ForeColor = System.Drawing.Color.Blue
        Me.lblStep6SuccessMessage.Location = New System.Drawing.Point(35, 85)
        Me.lblStep6SuccessMessage.Name = "lblStep6SuccessMessage"
        Me.lblStep6SuccessMessage.Size = New System.Drawing.Size(579, 113)
        Me.lblStep6SuccessMessage.TabIndex = 2
        Me.lblStep6SuccessMessage.Text = "lblStep6SuccessMessage"
        '
        'lblStep6Title
        '
        Me.lblStep6Title.AutoSize = True
        Me.lblStep6Title.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStep6Title.Location = New System.Drawing.Point(15, 30)
        Me.lblStep6Title.Name = "lblStep6Title"
        Me.lblStep6Title.Size = New System.Drawing.Size(147, 24)
        Me.lblStep6Title.TabIndex = 0
        Me.lblStep6Title.Text = "lblStep6Title"
        '
        'cmsComponentInstall
        '
        Me.cmsComponentInstall.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmsComponentInstall.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmInstallStart})
        Me.cmsComponentInstall.Name = "cmsComponentInstall"
        Me.cmsComponentInstall.Size = New System.Drawing.Size(201, 26)
        '
        'tsmInstallStart
        '
        Me.tsmInstallStart.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tsmInstallStart.ForeColor = System.Drawing.Color.Black
        Me.tsmInstallStart.Name = "tsmInstallStart"
        Me.tsmInstallStart.Size = New System.Drawing.Size(200, 22)
        Me.tsmInstallStart.Text = "インストールを開始する"
        '
        'timSetupStart
        '
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdCancel.EnabledFalseColorCtl = True
        Me.cmdCancel.EnabledFalseImageCtl = True
        Me.cmdCancel.ForeColor = System.Drawing.Color.White
        Me.cmdCancel.Location = New System.Drawing.Point(801, 531)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdCancel.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdCancel.OnMouseLeaveImage = Nothing
        Me.cmdCancel.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdCancel.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdCancel.OnMouseOnImage = Nothing
        Me.cmdCancel.Size = New System.Drawing.Size(85, 35)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "閉じる"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdNext
        '
        Me.cmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdNext.EnabledFalseColorCtl = True
        Me.cmdNext.EnabledFalseImageCtl = True
        Me.cmdNext.ForeColor = System.Drawing.Color.White
        Me.cmdNext.Location = New System.Drawing.Point(710, 531)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdNext.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdNext.OnMouseLeaveImage = Nothing
        Me.cmdNext.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdNext.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdNext.OnMouseOnImage = Nothing
        Me.cmdNext.Size = New System.Drawing.Size(85, 35)
        Me.cmdNext.TabIndex = 8
        Me.cmdNext.Text = "次へ　=>"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'cmdPrevious
        '
        Me.cmdPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrevious.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdPrevious.EnabledFalseColorCtl = True
        Me.cmdPrevious.EnabledFalseImageCtl = True
        Me.cmdPrevious.ForeColor = System.Drawing.Color.White
        Me.cmdPrevious.Location = New System.Drawing.Point(619, 531)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdPrevious.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdPrevious.OnMouseLeaveImage = Nothing
        Me.cmdPrevious.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdPrevious.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdPrevious.OnMouseOnImage = Nothing
        Me.cmdPrevious.Size = New System.Drawing.Size(85, 35)
        Me.cmdPrevious.TabIndex = 7
        Me.cmdPrevious.Text = "<=　戻る"
        Me.cmdPrevious.UseVisualStyleBackColor = False
        '
        'cmdOutputLog
        '
        Me.cmdOutputLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOutputLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdOutputLog.EnabledFalseColorCtl = True
        Me.cmdOutputLog.EnabledFalseImageCtl = True
        Me.cmdOutputLog.ForeColor = System.Drawing.Color.White
        Me.cmdOutputLog.Location = New System.Drawing.Point(10, 531)
        Me.cmdOutputLog.Name = "cmdOutputLog"
        Me.cmdOutputLog.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdOutputLog.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdOutputLog.OnMouseLeaveImage = Nothing
        Me.cmdOutputLog.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdOutputLog.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdOutputLog.OnMouseOnImage = Nothing
        Me.cmdOutputLog.Size = New System.Drawing.Size(85, 35)
        Me.cmdOutputLog.TabIndex = 7
        Me.cmdOutputLog.Text = "実行状況ログ"
        Me.cmdOutputLog.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(894, 572)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdPrevious)
        Me.Controls.Add(Me.SpcMain)
        Me.Controls.Add(Me.cmdOutputLog)
        Me.Controls.Add(Me.stsOperation)
        Me.Controls.Add(Me.pnlTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMain"
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        CType(Me.pcbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pcbIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SpcMain.Panel1.ResumeLayout(False)
        Me.SpcMain.Panel1.PerformLayout()
        Me.SpcMain.Panel2.ResumeLayout(False)
        Me.SpcMain.ResumeLayout(False)
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep2.PerformLayout()
        Me.gpbSQLSetupPath.ResumeLayout(False)
        Me.pnlグループ3.ResumeLayout(False)
        Me.pnlグループ3.PerformLayout()
        Me.pnlSQLPath.ResumeLayout(False)
        Me.pnlSQLPath.PerformLayout()
        Me.pnlSelectInstance.ResumeLayout(False)
        Me.pnlグループ2.ResumeLayout(False)
        Me.pnlグループ2.PerformLayout()
        Me.pnlグループ1.ResumeLayout(False)
        Me.pnlグループ1.PerformLayout()
        Me.gpbLicense.ResumeLayout(False)
        Me.gpbLicense.PerformLayout()
        Me.gpbSetupPath.ResumeLayout(False)
        Me.gpbSetupPath.PerformLayout()
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlStep3.PerformLayout()
        Me.gpbPcComResult.ResumeLayout(False)
        Me.pnlStep4.ResumeLayout(False)
        Me.pnlStep4.PerformLayout()
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        Me.pnlStep5.ResumeLayout(False)
        Me.pnlStep5.PerformLayout()
        Me.pnlStep6.ResumeLayout(False)
        Me.pnlStep6.PerformLayout()
        Me.cmsComponentInstall.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
