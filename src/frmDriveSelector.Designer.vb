<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDriveSelector
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbDrive = New System.Windows.Forms.ComboBox()
        Me.lblDescription1 = New System.Windows.Forms.Label()
        Me.lblDescription2 = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlPath = New System.Windows.Forms.Panel()
        Me.txtSetupPath = New System.Windows.Forms.TextBox()
        Me.cmdSelectSetupPath = New System.Windows.Forms.Button()
        Me.pnlMedia = New System.Windows.Forms.Panel()
        Me.rgbFile = New System.Windows.Forms.RadioButton()
        Me.rgbMedia = New System.Windows.Forms.RadioButton()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblExample = New System.Windows.Forms.Label()
        Me.cmdStart = New ExButton.Ex2Button()
        Me.cmdCancel = New ExButton.Ex2Button()
        Me.pnlPath.SuspendLayout()
        Me.pnlMedia.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbDrive
        '
        Me.cmbDrive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDrive.FormattingEnabled = True
        Me.cmbDrive.Location = New System.Drawing.Point(9, 11)
        Me.cmbDrive.Name = "cmbDrive"
        Me.cmbDrive.Size = New System.Drawing.Size(430, 20)
        Me.cmbDrive.TabIndex = 0
        '
        'lblDescription1
        '
        Me.lblDescription1.AutoSize = True
        Me.lblDescription1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDescription1.Location = New System.Drawing.Point(36, 152)
        Me.lblDescription1.Name = "lblDescription1"
        Me.lblDescription1.Size = New System.Drawing.Size(416, 13)
        Me.lblDescription1.TabIndex = 5
        Me.lblDescription1.Text = "②PC付属のOSインストールメディアを挿入し、挿入したドライブを選択してください"
        '
        'lblDescription2
        '
        Me.lblDescription2.AutoSize = True
        Me.lblDescription2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDescription2.Location = New System.Drawing.Point(36, 235)
        Me.lblDescription2.Name = "lblDescription2"
        Me.lblDescription2.Size = New System.Drawing.Size(455, 13)
        Me.lblDescription2.TabIndex = 6
        Me.lblDescription2.Text = "③インストールメディアを挿入したドライブを選択したら、[開始]ボタンをクリックしてください。"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(16, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(278, 19)
        Me.lblTitle.TabIndex = 7
        Me.lblTitle.Text = ".Net Framework3.5 インストール"
        '
        'pnlPath
        '
        Me.pnlPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPath.Controls.Add(Me.lblExample)
        Me.pnlPath.Controls.Add(Me.txtSetupPath)
        Me.pnlPath.Controls.Add(Me.cmdSelectSetupPath)
        Me.pnlPath.Location = New System.Drawing.Point(51, 172)
        Me.pnlPath.Name = "pnlPath"
        Me.pnlPath.Size = New System.Drawing.Size(450, 58)
        Me.pnlPath.TabIndex = 9
        Me.pnlPath.Visible = False
        '
        'txtSetupPath
        '
        Me.txtSetupPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSetupPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSetupPath.Location = New System.Drawing.Point(11, 8)
        Me.txtSetupPath.Name = "txtSetupPath"
        Me.txtSetupPath.Size = New System.Drawing.Size(361, 19)
        Me.txtSetupPath.TabIndex = 13
        '
        'cmdSelectSetupPath
        '
        Me.cmdSelectSetupPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectSetupPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSelectSetupPath.Location = New System.Drawing.Point(378, 6)
        Me.cmdSelectSetupPath.Name = "cmdSelectSetupPath"
        Me.cmdSelectSetupPath.Size = New System.Drawing.Size(63, 23)
        Me.cmdSelectSetupPath.TabIndex = 12
        Me.cmdSelectSetupPath.Text = "変更"
        Me.cmdSelectSetupPath.UseVisualStyleBackColor = True
        '
        'pnlMedia
        '
        Me.pnlMedia.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMedia.Controls.Add(Me.cmbDrive)
        Me.pnlMedia.Location = New System.Drawing.Point(51, 225)
        Me.pnlMedia.Name = "pnlMedia"
        Me.pnlMedia.Size = New System.Drawing.Size(450, 41)
        Me.pnlMedia.TabIndex = 8
        Me.pnlMedia.Visible = False
        '
        'rgbFile
        '
        Me.rgbFile.AutoSize = True
        Me.rgbFile.Checked = True
        Me.rgbFile.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rgbFile.Location = New System.Drawing.Point(60, 94)
        Me.rgbFile.Name = "rgbFile"
        Me.rgbFile.Size = New System.Drawing.Size(393, 17)
        Me.rgbFile.TabIndex = 10
        Me.rgbFile.TabStop = True
        Me.rgbFile.Text = ".Net Framework3.5 セットアップ用ファイルが存在するフォルダを指定する"
        Me.rgbFile.UseVisualStyleBackColor = True
        '
        'rgbMedia
        '
        Me.rgbMedia.AutoSize = True
        Me.rgbMedia.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rgbMedia.Location = New System.Drawing.Point(61, 116)
        Me.rgbMedia.Name = "rgbMedia"
        Me.rgbMedia.Size = New System.Drawing.Size(252, 17)
        Me.rgbMedia.TabIndex = 11
        Me.rgbMedia.Text = "PC付属のOSインストールメディアを読み込む"
        Me.rgbMedia.UseVisualStyleBackColor = True
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSelect.Location = New System.Drawing.Point(36, 71)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(175, 13)
        Me.lblSelect.TabIndex = 12
        Me.lblSelect.Text = "①実行の種類を選択してください"
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(26, 39)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(433, 13)
        Me.lblMessage.TabIndex = 13
        Me.lblMessage.Text = ".Net Framework3.5 が許可されていません。以下の設定を行い、許可してください。"
        '
        'lblExample
        '
        Me.lblExample.AutoSize = True
        Me.lblExample.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblExample.Location = New System.Drawing.Point(13, 30)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(180, 13)
        Me.lblExample.TabIndex = 14
        Me.lblExample.Text = "(設定例：配置先:\sources\sxs)"
        Me.lblExample.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdStart.Enabled = False
        Me.cmdStart.EnabledFalseColorCtl = True
        Me.cmdStart.EnabledFalseImageCtl = True
        Me.cmdStart.ForeColor = System.Drawing.Color.White
        Me.cmdStart.Location = New System.Drawing.Point(169, 272)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdStart.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdStart.OnMouseLeaveImage = Nothing
        Me.cmdStart.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdStart.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdStart.OnMouseOnImage = Nothing
        Me.cmdStart.Size = New System.Drawing.Size(85, 35)
        Me.cmdStart.TabIndex = 2
        Me.cmdStart.Text = "開　始"
        Me.cmdStart.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdCancel.EnabledFalseColorCtl = True
        Me.cmdCancel.EnabledFalseImageCtl = True
        Me.cmdCancel.ForeColor = System.Drawing.Color.White
        Me.cmdCancel.Location = New System.Drawing.Point(270, 272)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdCancel.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdCancel.OnMouseLeaveImage = Nothing
        Me.cmdCancel.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdCancel.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdCancel.OnMouseOnImage = Nothing
        Me.cmdCancel.Size = New System.Drawing.Size(85, 35)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "閉じる"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'frmDriveSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(525, 322)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.rgbMedia)
        Me.Controls.Add(Me.pnlMedia)
        Me.Controls.Add(Me.rgbFile)
        Me.Controls.Add(Me.lblDescription1)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblDescription2)
        Me.Controls.Add(Me.pnlPath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDriveSelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDriveSelector"
        Me.pnlPath.ResumeLayout(False)
        Me.pnlPath.PerformLayout()
        Me.pnlMedia.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbDrive As System.Windows.Forms.ComboBox
    Friend WithEvents lblDescription1 As System.Windows.Forms.Label
    Friend WithEvents lblDescription2 As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As ExButton.Ex2Button
    Friend WithEvents cmdStart As ExButton.Ex2Button
    Friend WithEvents pnlPath As System.Windows.Forms.Panel
    Friend WithEvents pnlMedia As System.Windows.Forms.Panel
    Friend WithEvents rgbFile As System.Windows.Forms.RadioButton
    Friend WithEvents rgbMedia As System.Windows.Forms.RadioButton
    Friend WithEvents txtSetupPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectSetupPath As System.Windows.Forms.Button
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblExample As System.Windows.Forms.Label
End Class
