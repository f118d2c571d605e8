<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessage
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pcbMain = New System.Windows.Forms.PictureBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lnklblExceptDetail = New System.Windows.Forms.LinkLabel()
        Me.cmdClose = New ExButton.Ex2Button()
        CType(Me.pcbMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pcbMain
        '
        Me.pcbMain.Location = New System.Drawing.Point(12, 12)
        Me.pcbMain.Name = "pcbMain"
        Me.pcbMain.Size = New System.Drawing.Size(50, 50)
        Me.pcbMain.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pcbMain.TabIndex = 0
        Me.pcbMain.TabStop = False
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(68, 17)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(414, 45)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "lblMessage"
        '
        'lnklblExceptDetail
        '
        Me.lnklblExceptDetail.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lnklblExceptDetail.AutoSize = True
        Me.lnklblExceptDetail.Location = New System.Drawing.Point(12, 75)
        Me.lnklblExceptDetail.Name = "lnklblExceptDetail"
        Me.lnklblExceptDetail.Size = New System.Drawing.Size(105, 12)
        Me.lnklblExceptDetail.TabIndex = 3
        Me.lnklblExceptDetail.TabStop = True
        Me.lnklblExceptDetail.Text = "技術情報を確認する"
        Me.lnklblExceptDetail.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdClose.EnabledFalseColorCtl = True
        Me.cmdClose.EnabledFalseImageCtl = True
        Me.cmdClose.ForeColor = System.Drawing.Color.White
        Me.cmdClose.Location = New System.Drawing.Point(397, 70)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdClose.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdClose.OnMouseLeaveImage = Nothing
        Me.cmdClose.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdClose.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdClose.OnMouseOnImage = Nothing
        Me.cmdClose.Size = New System.Drawing.Size(85, 25)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "閉じる"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'frmMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(494, 98)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lnklblExceptDetail)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.pcbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmMessage"
        Me.Text = "frmMessage"
        CType(Me.pcbMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pcbMain As System.Windows.Forms.PictureBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lnklblExceptDetail As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdClose As ExButton.Ex2Button
End Class
