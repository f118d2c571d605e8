' Shows the details of a caught exception in a dialog and lets the user save them as a text log.
' The constructor stores the message, title, exception and settings XML in fields, which the Load
' handler then reads, so they must be set before the form is shown. Load builds the report into
' txtMessage and colours both buttons from the XML. The Output button writes exactly the text in
' txtMessage to a Shift_JIS file, and Close dismisses the form.
Imports System.Windows.Forms
Imports System.ServiceProcess
Imports System.Text

Public Class frmExceptMessage

#Region "変数"

    ''' <summary>
    ''' Caller-supplied text shown under the "表示メッセージ" heading of the report.
    ''' </summary>
    Dim strMessage As String
    ''' <summary>
    ''' Its Message and StackTrace fill two report sections; it must not be Nothing, or Load throws
    ''' before txtMessage is assigned and the box stays empty.
    ''' </summary>
    Dim exExcept As System.Exception
    Dim strTitle As String
    ''' <summary>
    ''' Settings document queried only in Load, and only for the Root/Interface/ButtonColor subtree.
    ''' </summary>
    Dim docSettingXml As System.Xml.XmlDocument

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="_strMessage"></param>
    ''' <param name="_strTitle"></param>
    ''' <param name="_exExcept"></param>
    ''' <param name="_docSettingXml"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal _strMessage As String, ByVal _strTitle As String, ByVal _exExcept As System.Exception, ByVal _docSettingXml As System.Xml.XmlDocument)

        MyBase.New()
        InitializeComponent()

        ' Only these assignments pass data to Load; nothing else sets the fields.
        strMessage = _strMessage
        exExcept = _exExcept
        strTitle = _strTitle
        docSettingXml = _docSettingXml


    End Sub

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmExceptMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' Report layout is four bracketed headings, each followed by its value and a blank
            ' line, in a fixed order: title, display message, exception message, stack trace.
            Dim strData As String = ""

            strData &= "【対象名】" & vbCrLf
            strData &= strTitle & vbCrLf & vbCrLf

            strData &= "【表示メッセージ】" & vbCrLf
            strData &= strMessage & vbCrLf & vbCrLf

            strData &= "【エラーメッセージ】" & vbCrLf
            strData &= exExcept.Message & vbCrLf & vbCrLf

            strData &= "【詳細】" & vbCrLf
            strData &= exExcept.StackTrace & vbCrLf & vbCrLf

            ' The saved log is taken from this box, so any later change to the text also changes
            ' what cmdOutput_Click writes.
            txtMessage.Text = strData

            ' Without a ButtonColor element, no colour step runs and both buttons keep their
            ' designer colours.
            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor") IsNot Nothing Then

                ' Each of the five colour elements below is optional and read the same way: its
                ' Type attribute and inner text go to clsPs.SetColor, and the returned Color is
                ' given to both buttons so they always match.
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor") IsNot Nothing Then
                    Dim colColor As Color
                    ' An element without a Type attribute makes this lookup Nothing, so .Value
                    ' throws and the empty Catch ends the colouring. Colours already applied stay,
                    ' and the later ones keep their designer values.
                    Dim strType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").Attributes("Type").Value
                    Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").InnerText
                    colColor = clsPs.SetColor(strType, strColor)
                    cmdClose.BackColor = colColor
                    cmdOutput.BackColor = colColor
                End If

                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor") IsNot Nothing Then
                    Dim colColor As Color
                    Dim strType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").Attributes("Type").Value
                    Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").InnerText
                    colColor = clsPs.SetColor(strType, strColor)
                    cmdClose.OnMouseLeaveBackColor = colColor
                    cmdOutput.OnMouseLeaveBackColor = colColor
                End If

                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor") IsNot Nothing Then
                    Dim colColor As Color
                    Dim strType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").Attributes("Type").Value
                    Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").InnerText
                    colColor = clsPs.SetColor(strType, strColor)
                    cmdClose.OnMouseLeaveForeColor = colColor
                    cmdOutput.OnMouseLeaveForeColor = colColor
                End If

                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor") IsNot Nothing Then
                    Dim colColor As Color
                    Dim strType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").Attributes("Type").Value
                    Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").InnerText
                    colColor = clsPs.SetColor(strType, strColor)
                    cmdClose.OnMouseOnBackColor = colColor
                    cmdOutput.OnMouseOnBackColor = colColor
                End If

                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor") IsNot Nothing Then
                    Dim colColor As Color
                    Dim strType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").Attributes("Type").Value
                    Dim strColor As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").InnerText
                    colColor = clsPs.SetColor(strType, strColor)
                    cmdClose.OnMouseOnForeColor = colColor
                    cmdOutput.OnMouseOnForeColor = colColor
                End If
            End If


        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' 出力
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdOutput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOutput.Click

        Try
            Dim sdfSave As New SaveFileDialog()
            ' The stamp is a four-digit year, then month and day, an underscore, and 24-hour
            ' hours, minutes and seconds. Default names therefore sort by creation time.
            Dim sdfDateTime As String = DateTime.Now.ToString("yyyyMMdd_HHmmss")
            sdfSave.FileName = sdfDateTime & "_技術情報.log"
            sdfSave.Title = "出力先を選択してください"
            sdfSave.RestoreDirectory = True
            sdfSave.Filter = "すべてのファイル(*.*)|*.*"

            ' Cancelling the dialog skips both the write and the completion message.
            If sdfSave.ShowDialog() = DialogResult.OK Then

                Dim strSavePath As String = sdfSave.FileName

                ' With False as the append flag, an existing file at the chosen path is
                ' overwritten rather than extended.
                Using OutWriter As New IO.StreamWriter(strSavePath, False, _
                                                         System.Text.Encoding.GetEncoding("shift_jis"))
                    OutWriter.Write(txtMessage.Text)

                    ' The file is closed before the completion message, so it is already released
                    ' when the user sees it; on a write failure Using closes it.
                    OutWriter.Close()
                    OutWriter.Dispose()
                End Using

                ' This is reached only after the Using block has finished without an exception.
                System.Windows.Forms.MessageBox.Show("ログファイルの出力が完了しました。", _
                    "完了", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

            End If

        Catch ex As System.Exception
            ' Failures from the dialog, opening the file or writing to it all land here, and the
            ' exception text is shown under a fixed failure line.
            System.Windows.Forms.MessageBox.Show("ログファイルの出力が失敗しました。" & vbCrLf & ex.Message, _
               "失敗", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' 閉じるボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' The form exposes no result, so closing simply returns control to whoever showed it.
        Me.Close()
    End Sub

End Class
