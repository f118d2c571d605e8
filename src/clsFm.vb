Public Class clsFm

    ''' <summary>
    ''' メッセージ表示（情報）
    ''' </summary>
    Public Shared Sub MessageShowInfo(MessageText As String, MessageTitle As String)

        ' Blocks until the user closes the box, and no owner window is passed.
        MessageBox.Show(MessageText, MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' メッセージ表示（警告）
    ''' </summary>
    Public Shared Sub MessageShowWarning(MessageText As String, MessageTitle As String)

        MessageBox.Show(MessageText, MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

    End Sub

    ''' <summary>
    ''' メッセージ表示（エラー）
    ''' </summary>
    Public Shared Sub MessageShowError(MessageText As String, MessageTitle As String)

        MessageBox.Show(MessageText, MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    ''' <summary>
    ''' メッセージ表示（確認）
    ''' </summary>
    Public Shared Function MessageShowQuestion(MessageText As String, MessageTitle As String) As Boolean

        Dim Return_Value As Boolean = False
        ' Only Yes yields True; No gives False.
        If MessageBox.Show(MessageText, MessageTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

            Return_Value = True

        End If
        Return Return_Value

    End Function

    ''' <summary>
    ''' ComboBoxの外観を変更
    ''' </summary>
    Public Shared Function ChangeComboboxFlatStyle(MajorNumber As Integer, MinorNumber As Integer) As FlatStyle
        Dim Return_Value As FlatStyle = FlatStyle.Standard
        ' Popup is used only when the version check returns True; in every other case Standard
        ' stays.
        If clsPs.CheckAboveOsVersion_SystemManagement(MajorNumber, MinorNumber) = True Then

            Return_Value = FlatStyle.Popup

        End If
        Return Return_Value
    End Function

    ''' <summary>
    ''' TextBoxの入力チェック
    ''' </summary>
    Public Shared Function CheckEditTextBox(MyTextBox As TextBox) As Boolean

        Dim Return_Value As Boolean = True
        ' VB string comparison treats Nothing the same as an empty string, so a Nothing Text also
        ' returns False. Text made only of spaces counts as filled in. Passing Nothing as the text
        ' box throws.
        If MyTextBox.Text = "" Then

            Return_Value = False

        End If
        Return Return_Value

    End Function

End Class
