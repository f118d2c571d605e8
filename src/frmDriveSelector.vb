' Enables the .NET Framework 3.5 Windows feature with DISM, taking the source files either from an
' optical drive or from a folder the user picks. The load handler fills the drive list and applies
' optional button colours from docSettingXml. The Shown handler then selects folder mode, whose
' CheckedChanged handler swaps the visible panel and instruction labels through PanelLabelChange.
' The start handler writes a batch file to the temp directory, checks that the source folder
' exists, and runs the batch through clsPs.CmdFileWriteProcessStart with NdList. It then reports
' completion, a required restart or an error. docSettingXml must be assigned before the form
' loads; otherwise the load handler's catch shows a warning and closes the form.
Option Explicit On

Imports System.IO
Imports Microsoft.Win32

Public Class frmDriveSelector
    ''' <summary>
    ''' Not read by this form; it is passed unchanged to CmdFileWriteProcessStart when the batch
    ''' runs.
    ''' </summary>
    Public NdList As Xml.XmlNodeList                'XMLManagerから渡されるNodeの一覧
    ''' <summary>
    ''' Starts True and is set to False only when the batch run reports failure, so it stays True if
    ''' the user cancels or a check fails.
    ''' </summary>
    Public blnSuccess As Boolean = True
    Public docSettingXml As Xml.XmlDocument

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp = MyBase.CreateParams
            ' &H200 is the Win32 CS_NOCLOSE class style, which disables the window's close box so
            ' the form is left through the buttons.
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' 閉じるボタンを押した際に処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 開始ボタンを押した際に処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cmdStart_Click(sender As System.Object, e As System.EventArgs) Handles cmdStart.Click
        ' The batch file gets a fixed name in the temp directory; the outer Finally deletes it on
        ' every path out of this handler.
        Dim batpath As String = clsDirectory.Temp_Directory & "\" & ".net3.5_MediaInstall.bat"       'batファイルパス

        Try
            Try
                ' Locking the controls prevents a second start while the batch runs. They are
                ' re-enabled below only when no exception occurs; on an exception the form closes
                ' instead.
                cmdCancel.Enabled = False                   '各コントロールは操作を受け付けなくする
                cmdStart.Enabled = False
                pnlMedia.Enabled = False
                pnlPath.Enabled = False

                ' A drive Id from GetLogicalDrives ends in a backslash, so appending "Sources\sxs"
                ' works directly: "D:\" gives "D:\Sources\sxs".
                Dim foldername As String = CStr(cmbDrive.SelectedValue)
                If rgbFile.Checked = True Then foldername = txtSetupPath.Text

                'Batの作成
                Dim strline As String = "@echo off" & vbCrLf & "Dism /online /enable-feature /featurename:NetFx3 /All /Source:""" & foldername & "Sources\sxs"" /LimitAccess"

                Dim blnRestart As Boolean = False               'Bat実行後、再起動を行うかどうか
                Dim strErrMessage As String = ""                'エラーメッセージ
                Dim strErrNumber As String = ""                 'エラー番号

                ' In media mode, both the existence check and the DISM source point at Sources\sxs
                ' under the drive root.
                Dim ChkFolder As String = foldername & "Sources\sxs"
                If rgbFile.Checked = True Then
                    ChkFolder = txtSetupPath.Text
                    ' In folder mode, the chosen folder itself is the DISM source and nothing is
                    ' appended. For example, "C:\work\sxs" gives /Source:"C:\work\sxs". The line
                    ' built above would lack a separator, so it is rebuilt here.
                    strline = "@echo off" & vbCrLf & "Dism /online /enable-feature /featurename:NetFx3 /All /Source:""" & foldername & """ /LimitAccess"
                End If

                ' Only the folder's existence is checked, not its contents; a wrong folder still
                ' reaches DISM and fails there.
                If Directory.Exists(ChkFolder) = False Then
                    Dim strmsg As String = "設定に必要なファイルが存在しません。" & vbCrLf & "インストールメディアがドライブに挿入されているか、もしくは、正しいインストールメディアを挿入したかを確認してください。"
                    If rgbFile.Checked = True Then
                        strmsg = "設定に必要なファイルが存在しません。" & vbCrLf & "選択したフォルダに対象のファイルが存在するかを確認してください。"
                    End If
                    Call clsFm.MessageShowWarning(strmsg, "確認")
                Else
                    'bat処理の実行
                    Dim blnResult As Boolean = clsPs.CmdFileWriteProcessStart(batpath, strline, Diagnostics.ProcessWindowStyle.Normal, NdList, blnRestart, strErrMessage, strErrNumber)

                    If blnResult = True Then
                        If blnRestart = False Then      'コンピュータの再起動不要の場合
                            Call clsFm.MessageShowInfo(".Net Framework3.5のインストールが完了しました。", "完了")
                            Me.Close()
                        Else                            'コンピュータの再起動が必要な場合
                            Call clsFm.MessageShowInfo("コンピュータの再起動が必要です。セットアップガイドは終了します。" & vbCrLf & "再起動後、再度セットアップを開始してください。", "再起動")
                            ' Application.Exit ends the whole application, not just this form, so
                            ' the user must start setup again after restarting.
                            Application.Exit()
                        End If
                    Else
                        ' strErrNumber and strErrMessage are filled by CmdFileWriteProcessStart and
                        ' shown as the error number and the error text.
                        Call clsFm.MessageShowError(".Net Framework3.5のインストールの途中でエラーが発生しました。エラー内容を確認してください。" & vbCrLf & "【エラー番号 " & strErrNumber & "】" & vbCrLf & strErrMessage, "失敗")
                        blnSuccess = False
                    End If
                End If

                cmdCancel.Enabled = True
                cmdStart.Enabled = True
                pnlMedia.Enabled = True
                pnlPath.Enabled = True
            Catch ex As Exception
                Call clsFm.MessageShowWarning(".Net Framework3.5[インストール開始]ボタンの処理でエラーが発生しました。", "警告")
                Me.Close()
            End Try
        Finally
            ' This also runs when the inner Catch closes the form. File.Delete does not throw when
            ' the file was never written.
            File.Delete(batpath)
        End Try
    End Sub

    ''' <summary>
    ''' ロード時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmDriveSelector_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            Me.MaximizeBox = False
            ' The form is kept on top only while it is being built and is released at the end of
            ' this handler.
            Me.TopMost = True
            Me.Text = ".net framework3.5のインストール"
            cmbDrive.FlatStyle = clsFm.ChangeComboboxFlatStyle(6, 2)

            'コンボボックスの内容を作成
            Dim tbl As New DataTable
            tbl.Columns.Add("Id", GetType(String))
            tbl.Columns.Add("Name", GetType(String))
            ' A blank first row with Id "" lets the combo start with no drive selected; choosing
            ' it disables the start button.
            Dim dr As DataRow = tbl.NewRow
            dr("Id") = ""
            dr("Name") = ""
            tbl.Rows.Add(dr)

            Dim drives As String() = System.IO.Directory.GetLogicalDrives()
            For Each drive As String In drives
                Dim dInfo As New System.IO.DriveInfo(drive)
                ' Only CD-ROM type drives are listed. Fixed and removable drives never appear, so
                ' files on them must be reached through folder mode.
                If dInfo.DriveType = IO.DriveType.CDRom Then
                    dr = tbl.NewRow
                    dr("Id") = drive
                    dr("Name") = "(" & drive & ")  光ディスクドライブ(CD-ROM, DVD-ROMなど)"
                    tbl.Rows.Add(dr)
                End If
            Next
            ' Binding the DataTable makes SelectedValue return the Id column, such as "E:\", which
            ' the start handler uses as the source root.
            cmbDrive.DataSource = tbl
            cmbDrive.DisplayMember = "Name"
            cmbDrive.ValueMember = "Id"

            'Option Nodeがある場合、その設定に合わせて
            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor") IsNot Nothing Then
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor") IsNot Nothing Then
                    Dim ColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").Attributes("Type").Value
                    Dim ColorString As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").InnerText
                    Dim ctlColor As Color = clsPs.SetColor(ColorType, ColorString)
                    cmdCancel.BackColor = ctlColor
                    cmdStart.BackColor = ctlColor
                End If
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor") IsNot Nothing Then
                    Dim ColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").Attributes("Type").Value
                    Dim ColorString As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").InnerText
                    Dim ctlColor As Color = clsPs.SetColor(ColorType, ColorString)
                    cmdCancel.OnMouseLeaveBackColor = ctlColor
                    cmdStart.OnMouseLeaveBackColor = ctlColor
                End If
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor") IsNot Nothing Then
                    Dim ColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").Attributes("Type").Value
                    Dim ColorString As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").InnerText
                    Dim ctlColor As Color = clsPs.SetColor(ColorType, ColorString)
                    cmdCancel.OnMouseLeaveForeColor = ctlColor
                    cmdStart.OnMouseLeaveForeColor = ctlColor
                End If
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor") IsNot Nothing Then
                    Dim ColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").Attributes("Type").Value
                    Dim ColorString As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").InnerText
                    Dim ctlColor As Color = clsPs.SetColor(ColorType, ColorString)
                    cmdCancel.OnMouseOnBackColor = ctlColor
                    cmdStart.OnMouseOnBackColor = ctlColor
                End If
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor") IsNot Nothing Then
                    Dim ColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").Attributes("Type").Value
                    Dim ColorString As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").InnerText
                    Dim ctlColor As Color = clsPs.SetColor(ColorType, ColorString)
                    cmdCancel.OnMouseOnForeColor = ctlColor
                    cmdStart.OnMouseOnForeColor = ctlColor
                End If
            End If
            Me.TopMost = False
        Catch ex As Exception
            Call clsFm.MessageShowWarning(".Net Framework3.5インストール画面のロード処理でエラーが発生しました。", "警告")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' コンボボックスの内容が変わったときの処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cmbDrive_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles cmbDrive.SelectionChangeCommitted
        Try
            ' SelectedValue is an Object compared with a string, so the blank row (Id "") disables
            ' start and any drive row enables it.
            If cmbDrive.SelectedValue <> "" Then
                cmdStart.Enabled = True
                cmdStart.Focus()
            Else
                cmdStart.Enabled = False
                cmdCancel.Focus()
            End If
        Catch ex As Exception
            Call clsFm.MessageShowWarning("コンボボックスの選択変更処理でエラーが発生しました。", "警告")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' フォーム表示後にフォーカスを設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmDriveSelector_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so it does not
        ' change the start button's state. Checking rgbFile raises its CheckedChanged, which shows
        ' the folder panel.
        cmbDrive.SelectedIndex = 0
        rgbFile.Checked = True
        cmdCancel.Focus()
    End Sub

    ''' <summary>
    ''' Writing the chosen path into txtSetupPath raises its TextChanged, which enables the start
    ''' button. Cancelling the dialog leaves the old path.
    ''' </summary>
    Private Sub cmdSelectSetupPath_Click(sender As System.Object, e As System.EventArgs) Handles cmdSelectSetupPath.Click
        Dim objFolderBrowserDialog As FolderBrowserDialog
        Try
            objFolderBrowserDialog = New FolderBrowserDialog
            objFolderBrowserDialog.Description = ".Net Framework3.5 セットアップ用ファイルが存在するフォルダを選択してください。"
            objFolderBrowserDialog.RootFolder = Environment.SpecialFolder.MyComputer
            objFolderBrowserDialog.ShowNewFolderButton = True                   '「新しいフォルダの作成」ボタンを表示する

            ' ダイアログを表示する
            If objFolderBrowserDialog.ShowDialog() = DialogResult.OK Then
                txtSetupPath.Text = objFolderBrowserDialog.SelectedPath
            End If
        Catch ex As Exception
            Call clsFm.MessageShowWarning("コンボボックスの選択変更処理でエラーが発生しました。", "警告")
            Me.Close()
        Finally
            ' The dialog is disposed even when ShowDialog throws and the form closes.
            If objFolderBrowserDialog IsNot Nothing Then objFolderBrowserDialog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Places whichever panel becomes visible at a fixed position and size through
    ''' clsPs.PanelControlPoint. It then hides the other panel and rewrites both instruction labels
    ''' for the current mode.
    ''' </summary>
    Private Sub PanelLabelChange()
        Try
            Dim backPoint As Point = New Point(45, 170)
            Dim backSize As Size = New Size(450, 50)
            Dim backColor As System.Drawing.Color = System.Drawing.Color.FromName("Control")
            If rgbFile.Checked = True Then
                Call clsPs.PanelControlPoint(pnlPath, backPoint, backSize, backColor)
                pnlMedia.Visible = False
                pnlPath.Visible = True
                lblDescription1.Text = "②.Net Framework3.5 セットアップ用ファイルが存在するフォルダを選択してください"
                lblDescription2.Text = "③対象のフォルダを選択したら、[開始]ボタンをクリックしてください"
            Else
                Call clsPs.PanelControlPoint(pnlMedia, backPoint, backSize, backColor)
                pnlPath.Visible = False
                pnlMedia.Visible = True
                lblDescription1.Text = "②PC付属のOSインストールメディアを挿入し、挿入したドライブを選択してください"
                lblDescription2.Text = "③インストールメディアを挿入したドライブを選択したら、[開始]ボタンをクリックしてください"
            End If
        Catch ex As Exception
            Call clsFm.MessageShowWarning("パネルの変更処理でエラーが発生しました。", "警告")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when a radio button is checked and when it is unchecked. Testing
    ''' Checked means each mode switch runs PanelLabelChange only once, from the newly checked
    ''' button.
    ''' </summary>
    Private Sub rgbFile_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rgbFile.CheckedChanged
        If rgbFile.Checked = True Then Call PanelLabelChange()
    End Sub

    Private Sub rgbMedia_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rgbMedia.CheckedChanged
        If rgbMedia.Checked = True Then Call PanelLabelChange()
    End Sub

    Private Sub txtSetupPath_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSetupPath.TextChanged
        ' Any non-empty text enables start; whether the folder exists is checked only when start
        ' is clicked.
        If txtSetupPath.Text <> "" Then
            cmdStart.Enabled = True
        Else
            cmdStart.Enabled = False
        End If
    End Sub
End Class
