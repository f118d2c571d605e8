' Stand-in for the third-party ExButton.Ex2Button control, which cannot be had here.
' It is a Button that takes its OnMouseOn colours and image while the mouse is over it and its
' OnMouseLeave colours and image when the mouse leaves, with the members the designer files set.
Public Class Ex2Button
    Inherits Button

    Public Property OnMouseOnBackColor As Color = SystemColors.Control
    Public Property OnMouseOnForeColor As Color = SystemColors.ControlText
    Public Property OnMouseOnImage As Image
    Public Property OnMouseLeaveBackColor As Color = SystemColors.Control
    Public Property OnMouseLeaveForeColor As Color = SystemColors.ControlText
    Public Property OnMouseLeaveImage As Image

    ''' <summary>Set by the designer files; the disabled look is Button's own.</summary>
    Public Property EnabledFalseColorCtl As Boolean

    ''' <summary>Set by the designer files; the disabled look is Button's own.</summary>
    Public Property EnabledFalseImageCtl As Boolean

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        ApplyLook(OnMouseOnBackColor, OnMouseOnForeColor, OnMouseOnImage)
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        ApplyLook(OnMouseLeaveBackColor, OnMouseLeaveForeColor, OnMouseLeaveImage)
        MyBase.OnMouseLeave(e)
    End Sub

    Private Sub ApplyLook(ByVal Back As Color, ByVal Fore As Color, ByVal Picture As Image)
        BackColor = Back
        ForeColor = Fore
        If Picture IsNot Nothing Then
            Image = Picture
        End If
    End Sub

End Class
