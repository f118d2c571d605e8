<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileCheck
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
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.cmdCancel = New ExButton.Ex2Button()
        Me.cmdOutput = New ExButton.Ex2Button()
        Me.lnklblTempDir = New System.Windows.Forms.LinkLabel()
        Me.dgvFileList = New System.Windows.Forms.DataGridView()
        Me.colFileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilePath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvFileList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(164, 19)
        Me.lblTitle.TabIndex = 7
        Me.lblTitle.Text = "ファイルの存在確認"
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(9, 37)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(405, 26)
        Me.lblMessage.TabIndex = 13
        Me.lblMessage.Text = "一時フォルダ内（展開先フォルダ）に必要なファイルが存在しません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[一覧出力]ボ" & _
            "タンより、表示ファイルのリストを出力して、お問い合わせください。"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdCancel.EnabledFalseColorCtl = True
        Me.cmdCancel.EnabledFalseImageCtl = True
        Me.cmdCancel.ForeColor = System.Drawing.Color.White
        Me.cmdCancel.Location = New System.Drawing.Point(461, 295)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdCancel.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdCancel.OnMouseLeaveImage = Nothing
        Me.cmdCancel.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdCancel.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdCancel.OnMouseOnImage = Nothing
        Me.cmdCancel.Size = New System.Drawing.Size(85, 35)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "終 了"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOutput
        '
        Me.cmdOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdOutput.EnabledFalseColorCtl = True
        Me.cmdOutput.EnabledFalseImageCtl = True
        Me.cmdOutput.ForeColor = System.Drawing.Color.White
        Me.cmdOutput.Location = New System.Drawing.Point(360, 295)
        Me.cmdOutput.Name = "cmdOutput"
        Me.cmdOutput.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdOutput.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdOutput.OnMouseLeaveImage = Nothing
        Me.cmdOutput.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdOutput.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdOutput.OnMouseOnImage = Nothing
        Me.cmdOutput.Size = New System.Drawing.Size(85, 35)
        Me.cmdOutput.TabIndex = 2
        Me.cmdOutput.Text = "一覧出力"
        Me.cmdOutput.UseVisualStyleBackColor = False
        '
        'lnklblTempDir
        '
        Me.lnklblTempDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnklblTempDir.AutoSize = True
        Me.lnklblTempDir.Location = New System.Drawing.Point(12, 311)
        Me.lnklblTempDir.Name = "lnklblTempDir"
        Me.lnklblTempDir.Size = New System.Drawing.Size(133, 12)
        Me.lnklblTempDir.TabIndex = 1
        Me.lnklblTempDir.TabStop = True
        Me.lnklblTempDir.Text = "一時展開したフォルダを開く"
        '
        'dgvFileList
        '
        Me.dgvFileList.AllowUserToAddRows = False
        Me.dgvFileList.AllowUserToDeleteRows = False
        Me.dgvFileList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFileList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFileList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFileName, Me.colFilePath})
        Me.dgvFileList.Location = New System.Drawing.Point(12, 71)
        Me.dgvFileList.Name = "dgvFileList"
        Me.dgvFileList.ReadOnly = True
        Me.dgvFileList.RowHeadersVisible = False
        Me.dgvFileList.RowTemplate.Height = 21
        Me.dgvFileList.Size = New System.Drawing.Size(534, 218)
        Me.dgvFileList.TabIndex = 0
        '
        'colFileName
        '
        Me.colFileName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colFileName.DataPropertyName = "FileName"
        Me.colFileName.HeaderText = "ファイル名"
        Me.colFileName.Name = "colFileName"
        Me.colFileName.ReadOnly = True
        Me.colFileName.Width = 76
        '
        'colFilePath
        '
        Me.colFilePath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFilePath.DataPropertyName = "FilePath"
        Me.colFilePath.HeaderText = "パス"
        Me.colFilePath.Name = "colFilePath"
        Me.colFilePath.ReadOnly = True
        '
        'frmFileCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(558, 342)
        Me.Controls.Add(Me.dgvFileList)
        Me.Controls.Add(Me.lnklblTempDir)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.cmdOutput)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFileCheck"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmFileCheck"
        CType(Me.dgvFileList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As ExButton.Ex2Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents cmdOutput As ExButton.Ex2Button
    Friend WithEvents lnklblTempDir As System.Windows.Forms.LinkLabel
    Friend WithEvents dgvFileList As System.Windows.Forms.DataGridView
    Friend WithEvents colFileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilePath As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
