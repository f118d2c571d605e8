''' <summary>
''' Shows a message dialog with an optional error or warning icon and, when an exception is
''' supplied, a link that opens its details. The constructor only stores its arguments in fields,
''' and Load then applies them to the controls: it sets the text, draws the icon, reveals the link
''' and colors the close button from the settings XML. The link handler reuses the same stored
''' message, title, exception and settings to open frmExceptMessage as a modal child, so these
''' fields must keep their values for as long as the form is open.
''' </summary>
Public Class frmMessage

    ''' <summary>
    ''' These fields are set once in the constructor and read later by both Load and the detail-link
    ''' handler.
    ''' </summary>
    Private strMessage As String
    Private strTitle As String
    Private strStatus As String
    Private exExcept As Exception

    ''' <summary>
    ''' This settings document is read here for button colors and passed unchanged to
    ''' frmExceptMessage.
    ''' </summary>
    Private docSettingXml As Xml.XmlDocument

    ''' <summary>
    ''' A _strStatus of "Error" or "Warning" selects the icon; any other value draws none. _exExcept
    ''' may be Nothing, which keeps the detail link hidden. _docSettingXml must not be Nothing,
    ''' because Load reads the button colors from it.
    ''' </summary>
    Public Sub New(ByVal _strMessage As String, _
                   ByVal _Title As String, _
                   ByVal _strStatus As String, _
                   ByVal _exExcept As Exception, _
                   ByVal _docSettingXml As Xml.XmlDocument)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' The values are only stored here, and the controls are not filled until Load runs.
        strMessage = _strMessage
        strTitle = _Title
        strStatus = _strStatus
        exExcept = _exExcept
        docSettingXml = _docSettingXml
    End Sub

    Private Sub frmMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        lblMessage.Text = strMessage
        ' The title appears in parentheses after a fixed caption prefix, so a title of "Save" ends
        ' the caption with "(Save)".
        Me.Text = "例外エラー (" & strTitle & ")"
        ' The icon is drawn at the top-left of a bitmap sized to the picture box, which is 50 by
        ' 50 as designed.
        Dim bitmap As New Bitmap(pcbMain.Width, pcbMain.Height)

        Dim g As Graphics = Graphics.FromImage(bitmap)
        ' Any other status, Nothing included, leaves the bitmap blank, but the bitmap is still
        ' assigned to the picture box.
        If strStatus = "Error" Then
            g.DrawIcon(SystemIcons.Error, 0, 0)
        ElseIf strStatus = "Warning" Then
            g.DrawIcon(SystemIcons.Warning, 0, 0)
        End If
        pcbMain.Image = bitmap
        ' Only the Graphics object is disposed here, because the bitmap stays in use as the
        ' picture box image.
        g.Dispose()

        If exExcept IsNot Nothing Then
            lnklblExceptDetail.Visible = True
        End If

        '---ボタンの背景色変更&前景色変更処理
        If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor") Is Nothing = False Then
            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor") Is Nothing = False Then
                ' A present element needs a Type attribute, because its Value is read directly,
                ' and clsPs.SetColor receives that type with the element's text.
                Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").Attributes("Type").Value
                Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").InnerText
                Dim clrColor As System.Drawing.Color = clsPs.SetColor(strColorType, strColor)
                cmdClose.BackColor = clrColor
            End If

            ' The next four elements set the close button's hover colors in the same way, each as
            ' a separate back or fore color for the mouse-leave and mouse-on states.
            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor") Is Nothing = False Then
                Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").Attributes("Type").Value
                Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").InnerText
                Dim clrColor As System.Drawing.Color = clsPs.SetColor(strColorType, strColor)
                cmdClose.OnMouseLeaveBackColor = clrColor
            End If

            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor") Is Nothing = False Then
                Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").Attributes("Type").Value
                Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").InnerText
                Dim clrColor As System.Drawing.Color = clsPs.SetColor(strColorType, strColor)
                cmdClose.OnMouseLeaveForeColor = clrColor
            End If

            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor") Is Nothing = False Then
                Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").Attributes("Type").Value
                Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").InnerText
                Dim clrColor As System.Drawing.Color = clsPs.SetColor(strColorType, strColor)
                cmdClose.OnMouseOnBackColor = clrColor
            End If

            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor") Is Nothing = False Then
                Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").Attributes("Type").Value
                Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").InnerText
                Dim clrColor As System.Drawing.Color = clsPs.SetColor(strColorType, strColor)
                cmdClose.OnMouseOnForeColor = clrColor
            End If
        End If

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub lnklblExceptDetail_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblExceptDetail.LinkClicked
        ' The same message, title, exception and settings are handed on, so the detail form
        ' reflects exactly what this dialog was given.
        Dim objForm As New frmExceptMessage(strMessage, strTitle, exExcept, docSettingXml)
        objForm.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        objForm.Dispose()
    End Sub

End Class
