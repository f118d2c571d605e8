' Shows the results of checking files after they were extracted to a temporary folder, and lets
' the user save those results as a tab-separated text file or open the extraction folder. The
' caller must set docSettingXml and dt_FileCheckList before the form loads. Load binds the grid to
' the table and styles both buttons from the settings document, which it reads without a Nothing
' check. The same settings document is passed to the message dialog that reports errors. The
' title-bar close button is disabled, so the Exit button or an error path closes the form.
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Xml

Public Class frmFileCheck

    ''' <summary>
    ''' 設定XMLドキュメント
    ''' </summary>
    ''' <remarks></remarks>
    Public docSettingXml As XmlDocument

    ''' <summary>
    ''' 存在確認結果のデータテーブル
    ''' </summary>
    ''' <remarks></remarks>
    Public dt_FileCheckList As DataTable

    ''' <summary>
    ''' フォームの閉じるボタン無効化
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' 512 is the Win32 class style CS_NOCLOSE (0x200). OR-ing it keeps the base class
            ' styles and only adds the flag that disables the window's close button and the Close
            ' menu item.
            cp.ClassStyle = cp.ClassStyle Or 512 'フォームクロース無効。

            Return cp
        End Get
    End Property

    ''' <summary>
    ''' エラーメッセージ出力
    ''' </summary>
    ''' <param name="_strMessage">出力するメッセージ</param>
    ''' <param name="_strTitle">メソッド名</param>
    ''' <param name="_strStatus">エラーステータス</param>
    ''' <param name="_exExcept">出力元のException</param>
    ''' <remarks></remarks>
    Private Sub ShowMessageForm(ByVal _strMessage As String, ByVal _strTitle As String, ByVal _strStatus As String, ByVal _exExcept As Exception)

        ' The settings document is passed on so the message dialog can read the same settings. A
        ' form shown with ShowDialog is not disposed when it closes, which is why Dispose follows
        ' right after the dialog returns.
        Dim frmMessage As frmMessage = New frmMessage(_strMessage, _strTitle, _strStatus, _exExcept, docSettingXml)
        frmMessage.ShowDialog()
        frmMessage.Dispose()

    End Sub

    ''' <summary>
    ''' [終了]ボタン押下時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' This is the normal way to close the dialog, because CreateParams disables the title-bar
        ' close button.
        Me.Close()
    End Sub

    ''' <summary>
    ''' [一覧出力]ボタン押下時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutput.Click
        Try
            ' The suggested file name ends in a 14-digit timestamp running from year to second, so
            ' exports made in different seconds get different default names.
            Dim strOutputPath As String = clsPs.SaveFilePath("展開後ファイル存在確認結果ファイルの出力先を設定してください...", "展開後ファイル存在確認結果ファイル_" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".txt", "TEXTファイル(*.txt)|*.txt", True)

            ' A Nothing path ends the handler without writing anything or showing a message.
            If strOutputPath Is Nothing Then
                Return
            End If

            ' The bound DataTable is written with a tab between fields to the chosen path. The two
            ' flags are interpreted inside clsPs.
            clsPs.DatatableToOutputFile(Me.dt_FileCheckList, vbTab, strOutputPath, False, True)

            clsFm.MessageShowInfo("展開後ファイル存在確認結果ファイルの出力が完了しました。", "正常終了")
        Catch ex As Exception
            ' Any failure, whether in the path dialog, the write or the info message, shows a
            ' warning and then closes the whole dialog instead of leaving it open for another try.
            clsFm.MessageShowWarning("一覧出力ボタンの処理でエラーが発生しました。", "警告")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFileCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.MaximizeBox = False

            '最前面に表示
            Me.TopMost = True

            Me.Text = "一時フォルダへの展開後のファイル存在確認"

            ' The grid shows the caller's DataTable directly, so the rows on screen are the same
            ' rows that the export later writes.
            Me.dgvFileList.DataSource = Me.dt_FileCheckList

            'データセティング関連
            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor") IsNot Nothing Then
                'STATICボタン

                'BackColor
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor") IsNot Nothing Then
                    Dim wColor As Color
                    ' If an element exists but has no Type attribute, Attributes("Type") is
                    ' Nothing and .Value throws. The Catch then reports the error, and any color
                    ' blocks after this one are not applied.
                    Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").Attributes("Type").Value
                    Dim strColorTypeValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").InnerText
                    ' The Type attribute tells clsPs.SetColor how to read the element's text. Each
                    ' block gives the same resulting color to both buttons, so the two buttons
                    ' always match.
                    wColor = clsPs.SetColor(strColorType, strColorTypeValue)
                    Me.cmdCancel.BackColor = wColor
                    Me.cmdOutput.BackColor = wColor
                End If

                'onMouseLeaveBackColor
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor") IsNot Nothing Then
                    ' Each of the following blocks repeats the BackColor pattern for one hover
                    ' state. A missing element simply leaves that property at its designer value.
                    Dim wColor As Color
                    Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").Attributes("Type").Value
                    Dim strColorTypeValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").InnerText
                    wColor = clsPs.SetColor(strColorType, strColorTypeValue)
                    Me.cmdCancel.OnMouseLeaveBackColor = wColor
                    Me.cmdOutput.OnMouseLeaveBackColor = wColor
                End If

                'onMouseLeaveForeColor
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor") IsNot Nothing Then
                    Dim wColor As Color
                    Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").Attributes("Type").Value
                    Dim strColorTypeValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").InnerText
                    wColor = clsPs.SetColor(strColorType, strColorTypeValue)
                    Me.cmdCancel.OnMouseLeaveForeColor = wColor
                    Me.cmdOutput.OnMouseLeaveForeColor = wColor
                End If

                'OnMouseOnBackColor
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor") IsNot Nothing Then
                    Dim wColor As Color
                    Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").Attributes("Type").Value
                    Dim strColorTypeValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").InnerText
                    wColor = clsPs.SetColor(strColorType, strColorTypeValue)
                    Me.cmdCancel.OnMouseOnBackColor = wColor
                    Me.cmdOutput.OnMouseOnBackColor = wColor
                End If

                'OnMouseOnForeColor
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor") IsNot Nothing Then
                    Dim wColor As Color
                    Dim strColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").Attributes("Type").Value
                    Dim strColorTypeValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").InnerText
                    wColor = clsPs.SetColor(strColorType, strColorTypeValue)
                    Me.cmdCancel.OnMouseOnForeColor = wColor
                    Me.cmdOutput.OnMouseOnForeColor = wColor
                End If
            End If

            ' TopMost is True only while loading, which brings the dialog to the front. It is
            ' cleared here, and in the Catch, so the dialog does not stay above other windows
            ' afterwards.
            Me.TopMost = False

        Catch ex As Exception
            Me.TopMost = False
            ' The error is only reported. The form still opens with the table already bound and
            ' whichever colors were set before the failure.
            Me.ShowMessageForm("一時フォルダへの展開後のファイル存在確認画面のロードイベントでエラーが発生しました。", "frmFileCheck_Load", "Warning", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 一時展開したフォルダを開くリンククリック後のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lnklblTempDir_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblTempDir.LinkClicked
        ' Process.Start on a folder path lets the shell open that folder in the file browser. A
        ' missing path or a shell failure throws here and is reported through the message dialog,
        ' and the form stays open.
        Try
            '展開先のパスを開く
            System.Diagnostics.Process.Start(clsDirectory.App_Directory)

        Catch ex As Exception
            Me.ShowMessageForm("一時展開したフォルダを開く処理でエラーが発生しました。", "lnklblTempDir_LinkClicked", "Warning", ex)
        End Try
    End Sub
End Class
