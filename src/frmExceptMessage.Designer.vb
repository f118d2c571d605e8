Imports System.Windows.Forms
Imports System.ServiceProcess

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExceptMessage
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
        Me.cmdClose = New ExButton.Ex2Button
        Me.cmdOutput = New ExButton.Ex2Button
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdClose.EnabledFalseColorCtl = True
        Me.cmdClose.EnabledFalseImageCtl = True
        Me.cmdClose.ForeColor = System.Drawing.Color.White
        Me.cmdClose.Location = New System.Drawing.Point(388, 231)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdClose.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdClose.OnMouseLeaveImage = Nothing
        Me.cmdClose.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdClose.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdClose.OnMouseOnImage = Nothing
        Me.cmdClose.Size = New System.Drawing.Size(85, 25)
        Me.cmdClose.TabIndex = 11
        Me.cmdClose.Text = "閉じる"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdOutput
        '
        Me.cmdOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdOutput.EnabledFalseColorCtl = True
        Me.cmdOutput.EnabledFalseImageCtl = True
        Me.cmdOutput.ForeColor = System.Drawing.Color.White
        Me.cmdOutput.Location = New System.Drawing.Point(297, 231)
        Me.cmdOutput.Name = "cmdOutput"
        Me.cmdOutput.OnMouseLeaveBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.cmdOutput.OnMouseLeaveForeColor = System.Drawing.Color.White
        Me.cmdOutput.OnMouseLeaveImage = Nothing
        Me.cmdOutput.OnMouseOnBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdOutput.OnMouseOnForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.cmdOutput.OnMouseOnImage = Nothing
        Me.cmdOutput.Size = New System.Drawing.Size(85, 25)
        Me.cmdOutput.TabIndex = 12
        Me.cmdOutput.Text = "出力"
        Me.cmdOutput.UseVisualStyleBackColor = False
        '
        'txtMessage
        '
        Me.txtMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMessage.Location = New System.Drawing.Point(12, 11)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessage.Size = New System.Drawing.Size(460, 214)
        Me.txtMessage.TabIndex = 13
        Me.txtMessage.Text = "あ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "あ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ああ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "あ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "あ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "あ"
        '
        'frmExceptMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(484, 263)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.cmdOutput)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmExceptMessage"
        Me.Text = "技術情報"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As ExButton.Ex2Button
    Friend WithEvents cmdOutput As ExButton.Ex2Button
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
End Class
