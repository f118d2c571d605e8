Partial Class frmMain
    Inherits System.Windows.Forms.Form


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
