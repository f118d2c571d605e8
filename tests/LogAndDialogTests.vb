Imports System.IO
Imports System.Text
Imports System.Xml
Imports Set_upTool_4

''' <summary>The execution log, closing, the error dialogs, the missing-files dialog and the look from Setting.xml.</summary>
Public Class LogAndDialogTests

    ''' <summary>
    ''' Folder for written logs and exported lists. The constructor empties it, so LogFiles and the
    ''' file reads see only the current test's output.
    ''' </summary>
    Private ReadOnly strLogDir As String = Path.Combine(Wizard.AppDir, "logs")
    ''' <summary>
    ''' Exported lists and error details are compared after decoding them with this encoding.
    ''' </summary>
    Private Shared ReadOnly ShiftJis As Encoding = Encoding.GetEncoding("shift_jis")

    ''' <summary>
    ''' Delete and recreate, so each test starts with a folder that exists and is empty.
    ''' </summary>
    Public Sub New()
        If Directory.Exists(strLogDir) Then Directory.Delete(strLogDir, True)
        Directory.CreateDirectory(strLogDir)
    End Sub

    ''' <summary>Answers Yes (OK) and picks strPath in a folder or file dialog.</summary>
    Private Function PickIn(ByVal strPath As String) As Func(Of Form, String, DialogResult)
        ' File and folder dialogs get strPath chosen. Every other prompt is answered Yes.
        Return Function(f, text) If(DialogWatcher.IsFileOrFolderDialog(f), DialogWatcher.Choose(f, strPath), DialogResult.Yes)
    End Function

    Private Function LogFiles() As String()
        ' Only files that match the log's naming pattern are counted, so other files written to
        ' this folder do not disturb the counts.
        Return Directory.GetFiles(strLogDir, "実行状況ログ_*.xml")
    End Function

    <Fact>
    Public Sub OutputLogWritesHeaderAndTheRowsOfSteps3To5()
        ' The folder dialog opened by the log button picks strLogDir.
        Using w As New Wizard(answer:=PickIn(strLogDir))
            w.ToStep5()
            w.RunStep5()
            w.Form.cmdOutputLog.PerformClick()
            Wizard.Pump()
            ' The completion message names the chosen folder after a line break.
            Assert.True(w.Dialogs.Saw("実行状況ログファイルが出力されました。" & vbCrLf & "出力先：" & strLogDir))
            Dim doc As New XmlDocument
            ' Single() throws if more than one log exists. The folder emptied by the constructor
            ' keeps it to this run's one file.
            doc.Load(LogFiles().Single())
            ' The name ends in two digit groups of eight and six, followed by .xml.
            Assert.Matches("実行状況ログ_\d{8}_\d{6}\.xml$", LogFiles().Single())
            ' Each header element name is paired by position with its expected value. The setup
            ' path is taken from the form's own text box rather than a fixed string.
            Assert.Equal({"SampleProduct", "Version ： 1.0.0", w.Form.txtSetupPath.Text, "新規自動インストール", "/opt/SQLServer"},
                         {"ProductName", "VersionNumber", "ProductSetupPath", "SQLServerOption", "SQLServerSetupPath"}.Select(Function(n) doc.SelectSingleNode("Root/" & n).InnerText))
            Assert.Equal("Success", doc.SelectSingleNode("Root/Process/Step[@Number='3']/@Result").Value)
            ' Step 3 contributes five rows, and the first row's Col1 is 権限. Step 4 contributes no
            ' Item rows here.
            Assert.Equal(5, doc.SelectNodes("Root/Process/Step[@Number='3']/Item").Count)
            Assert.Equal("権限", doc.SelectSingleNode("Root/Process/Step[@Number='3']/Item/@Col1").Value)
            Assert.Equal(0, doc.SelectNodes("Root/Process/Step[@Number='4']/Item").Count)
            Dim step5 As XmlNode = doc.SelectSingleNode("Root/Process/Step[@Number='5']")
            ' Checks step 5's Result attribute together with its first row's first and fourth
            ' columns.
            Assert.Equal({"Success", "成功", "正常完了"}, {step5.Attributes("Result").Value, step5.SelectSingleNode("Item/@Col1").Value, step5.SelectSingleNode("Item/@Col4").Value})
        End Using
    End Sub

    <Fact>
    Public Sub ClosingAsksMidSetupAndDemandsLogAfterFailure()
        ' The lambda captures this variable, so changing it later changes every answer given
        ' afterwards.
        Dim answer As DialogResult = DialogResult.No
        ' File and folder dialogs pick strLogDir only while answer is Yes and are cancelled
        ' otherwise. Every other prompt gets the current answer.
        Using w As New Wizard(answer:=Function(f, text) If(DialogWatcher.IsFileOrFolderDialog(f), If(answer = DialogResult.Yes, DialogWatcher.Choose(f, strLogDir), DialogResult.Cancel), answer))
            ' Folder created to check that a completed close deletes it together with the temp
            ' directory.
            Dim strSqlDir As String = Path.Combine(Wizard.AppDir, "SQLEXPR_x86_JPN")
            Directory.CreateDirectory(strSqlDir)
            w.ToStep2()
            ' Closing mid-setup asks for confirmation, and answering No keeps the form open.
            w.Form.Close()
            Wizard.Pump()
            Assert.True(w.Dialogs.Saw("セットアップの途中ですが、終了してもよいですか？"))
            Assert.True(w.Form.Visible)

            ' After a failure the log is demanded; without one the wizard stays open.
            w.SetField("blnSuccess", False)
            ' With blnSuccess false, closing demands a log. The folder dialog is cancelled, so no
            ' log is written, the form stays open and Temp remains.
            w.Form.Close()
            Wizard.Pump()
            Assert.True(w.Dialogs.Saw("処理の途中でエラーが発生しています。実行状況ログを出力してください。"))
            Assert.True(w.Form.Visible)
            Assert.Empty(LogFiles())
            Assert.True(Directory.Exists(clsDirectory.Temp_Directory))

            ' After switching to Yes, the close is confirmed and the folder dialog picks
            ' strLogDir.
            answer = DialogResult.Yes
            w.Form.Close()
            Wizard.Pump()
            ' Exactly one log is written before the form closes, and Temp and the SQL folder are
            ' both removed.
            Assert.Single(LogFiles())
            Assert.False(w.Form.Visible)
            Assert.False(Directory.Exists(clsDirectory.Temp_Directory))
            Assert.False(Directory.Exists(strSqlDir))
        End Using
    End Sub

    <Fact>
    Public Sub ErrorDialogShowsExceptionDetailsAndWritesThemInShiftJis()
        ' Target of the detail export, chosen through the save dialog that the output button
        ' opens.
        Dim strLog As String = Path.Combine(strLogDir, "技術情報.log")
        ' Collects values in display order: five from frmMessage (indexes 0-4), then the detail
        ' text and a colour from frmExceptMessage (indexes 5 and 6).
        Dim seen As New List(Of Object)
        Dim answer As Func(Of Form, String, DialogResult) =
            Function(f, text)
                ' The dialog is read as soon as it is shown. The link click and the close are
                ' queued with Later so they run while it is open.
                If TypeOf f Is frmMessage Then
                    Dim frm As frmMessage = f
                    seen.AddRange({frm.Text, frm.lblMessage.Text, frm.lnklblExceptDetail.Visible, frm.pcbMain.Image IsNot Nothing, frm.cmdClose.BackColor})
                    ' The detail link opens frmExceptMessage over this dialog.
                    DialogWatcher.Later(frm, Sub()
                                                 ' The private handler is called with the link as
                                                 ' sender. The frmExceptMessage it opens is handled
                                                 ' by the ElseIf branch below.
                                                 GetType(frmMessage).GetMethod("lnklblExceptDetail_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {frm.lnklblExceptDetail, Nothing})
                                                 frm.cmdClose.PerformClick()
                                             End Sub)
                    ' None leaves the dialog open for the queued actions.
                    Return DialogResult.None
                ElseIf TypeOf f Is frmExceptMessage Then
                    Dim frm As frmExceptMessage = f
                    ' Records the detail text as seen(5) and the output button's hover fore colour
                    ' as seen(6).
                    seen.AddRange({frm.txtMessage.Text, frm.cmdOutput.OnMouseOnForeColor})
                    DialogWatcher.Later(frm, Sub()
                                                 frm.cmdOutput.PerformClick()
                                                 frm.cmdClose.PerformClick()
                                             End Sub)
                    Return DialogResult.None
                End If
                ' Remaining prompts: the save dialog picks strLog, and anything else is answered
                ' Yes.
                Return If(DialogWatcher.IsFileOrFolderDialog(f), DialogWatcher.Choose(f, strLog), DialogResult.Yes)
            End Function
        ' Sets the BackColor node's Type attribute to Name and its text to Red. seen(4) confirms
        ' that cmdClose's back colour becomes Color.Red.
        Dim colors As Action(Of XmlDocument) =
            Sub(doc)
                Wizard.SetNode(doc, "Root/Interface/ButtonColor/BackColor", "Type", "Name")
                Wizard.SetNode(doc, "Root/Interface/ButtonColor/BackColor", Nothing, "Red")
            End Sub
        Using w As New Wizard(colors, answer)
            ' The exception is thrown and caught so that it carries a stack trace, which the
            ' detail text has to contain.
            Dim ex As Exception
            Try
                Throw New InvalidOperationException("壊れました")
            Catch e As Exception
                ex = e
            End Try
            ' Calls the private ShowMessageForm with a message, a target, the kind "Error" and the
            ' exception. The title becomes 例外エラー followed by the target in brackets.
            w.Invoke("ShowMessageForm", "表示メッセージ", "対象", "Error", ex)
            Assert.Equal({"例外エラー (対象)", "表示メッセージ", True, True, Color.Red}, seen.Take(5))
            Dim strDetails As String = seen(5)
            Assert.StartsWith("【対象名】" & vbCrLf & "対象" & vbCrLf & vbCrLf & "【表示メッセージ】" & vbCrLf & "表示メッセージ" & vbCrLf & vbCrLf & "【エラーメッセージ】" & vbCrLf & "壊れました", strDetails)
            Assert.Contains("【詳細】" & vbCrLf & ex.StackTrace, strDetails)
            Assert.Equal(Color.FromArgb(255, 255, 230), seen(6))
            ' The exported file holds exactly the detail text when it is decoded as Shift-JIS.
            Assert.Equal(strDetails, File.ReadAllText(strLog, ShiftJis))
            Assert.True(w.Dialogs.Saw("完了|ログファイルの出力が完了しました。"))
        End Using
    End Sub

    <Fact>
    Public Sub MissingFilesDialogListsThemAndExportsTheList()
        ' Export target, chosen in the save dialog that frmFileCheck's output button opens.
        Dim strList As String = Path.Combine(strLogDir, "list.txt")
        ' -1 shows that the grid was never read.
        Dim intRows As Integer = -1
        Dim answer As Func(Of Form, String, DialogResult) =
            Function(f, text)
                ' Records the grid's row count, then queues the export and the cancel while the
                ' dialog is open.
                If TypeOf f Is frmFileCheck Then
                    Dim frm As frmFileCheck = f
                    intRows = frm.dgvFileList.Rows.Count
                    DialogWatcher.Later(frm, Sub()
                                                 frm.cmdOutput.PerformClick()
                                                 frm.cmdCancel.PerformClick()
                                             End Sub)
                    Return DialogResult.None
                End If
                Return If(DialogWatcher.IsFileOrFolderDialog(f), DialogWatcher.Choose(f, strList), DialogResult.Yes)
            End Function
        ' The dialog is shown without a Wizard, so a DialogWatcher is set up directly to answer
        ' it.
        Using watcher As New DialogWatcher(answer)
            ' As frmMain_Load builds it for the files of Root/FileCheckList missing from App_Directory.
            Dim doc As New XmlDocument
            doc.Load(Path.Combine(Wizard.AppDir, "Setting.shipped.xml"))
            Dim dt As New DataTable
            dt.Columns.Add("FileName")
            dt.Columns.Add("FilePath")
            ' Two rows, so the grid shows two and the export has three lines including the header.
            dt.Rows.Add("必要.dat", Path.Combine(Wizard.AppDir, "必要.dat"))
            dt.Rows.Add("other.dll", Path.Combine(Wizard.AppDir, "other.dll"))
            Using frm As New frmFileCheck
                frm.dt_FileCheckList = dt
                frm.docSettingXml = doc
                frm.ShowDialog()
            End Using
            Assert.Equal(2, intRows)
            ' The export is tab separated, with the column names as its first line, and is read
            ' back as Shift-JIS.
            Assert.Equal({"FileName" & vbTab & "FilePath", "必要.dat" & vbTab & Path.Combine(Wizard.AppDir, "必要.dat"), "other.dll" & vbTab & Path.Combine(Wizard.AppDir, "other.dll")},
                         File.ReadAllLines(strList, ShiftJis))
            Assert.True(watcher.Saw("展開後ファイル存在確認結果ファイルの出力が完了しました。"))
        End Using
    End Sub

    <Fact>
    Public Sub ExportWithProgressWritesNumericColumns()
        Dim strList As String = Path.Combine(strLogDir, "progress.txt")
        Dim dt As New DataTable
        ' An Integer column shows that numeric values are written as their plain text.
        dt.Columns.Add("No", GetType(Integer))
        dt.Columns.Add("FileName")
        dt.Rows.Add(1, "必要.dat")
        dt.Rows.Add(2, "other.dll")
        Using bar As New ProgressBar, lbl As New Label
            ' Exports dt tab separated to strList with a progress bar and label. With these flags
            ' the header line is written first.
            clsPs.DatatableToOutputFile(dt, vbTab, strList, False, True, bar, lbl)
            Assert.Equal({"No" & vbTab & "FileName", "1" & vbTab & "必要.dat", "2" & vbTab & "other.dll"}, File.ReadAllLines(strList, ShiftJis))
            ' The label shows rows done over total rows, so after both rows it reads 2 / 2.
            Assert.Equal("2 / 2", lbl.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LookComesFromSettingXml()
        ' An 8 by 8 PNG saved beside the program, which pcbIconFile names.
        Dim strIcon As String = Path.Combine(Wizard.AppDir, "title.png")
        Using bmp As New Bitmap(8, 8)
            bmp.Save(strIcon, Imaging.ImageFormat.Png)
        End Using
        Dim look As Action(Of XmlDocument) =
            Sub(doc)
                Dim ui As XmlNode = doc.SelectSingleNode("Root/Interface")
                ' Appends elements to Interface, with sizes and locations given as "w, h" and "x,
                ' y" strings: 48, 32 and 10, 20.
                ui.InnerXml &= "<pcbIconFile>title.png</pcbIconFile><pcbIconSize>48, 32</pcbIconSize><pcbIconLocation>10, 20</pcbIconLocation>" &
                               "<TopTitleFontSize>20</TopTitleFontSize><Copyright>(c) 1</Copyright>"
                Wizard.SetNode(doc, "Root/Interface/TitleBackColor", Nothing, "LightBlue")
                Wizard.SetNode(doc, "Root/Interface/LogoVisible", Nothing, "True")
                ' "1, 2, 3" is read as red, green and blue, which gives Color.FromArgb(1, 2, 3).
                Wizard.SetNode(doc, "Root/Interface/ButtonColor/OnMouseLeaveBackColor", Nothing, "1, 2, 3")
            End Sub
        Using w As New Wizard(look)
            Dim frm As frmMain = w.Form
            Assert.Equal(Color.LightBlue, frm.pnlTitle.BackColor)
            Assert.Equal({New Size(48, 32), New Point(10, 20)}, {CObj(frm.pcbIcon.Size), frm.pcbIcon.Location})
            ' In this configuration the title label is hidden, and the logo is shown because
            ' LogoVisible is True.
            Assert.False(frm.lblTopTitle.Visible)
            Assert.True(frm.pcbLogo.Visible)
            Assert.Equal(20.0F, frm.lblTopTitle.Font.Size)
            ' CopyrightText is read after Copyright and wins.
            Assert.Equal("Copyright (C) SampleMaker", frm.lblCopyright.Text)
            ' Every one of the six buttons gets the same three colours, and only the mouse-leave
            ' back colour comes from the edited node.
            For Each button As ExButton.Ex2Button In {frm.cmdOutputLog, frm.cmdPrevious, frm.cmdNext, frm.cmdCancel, frm.cmdStartComponent, frm.cmdStart}
                Assert.Equal({Color.FromArgb(208, 172, 120), Color.FromArgb(1, 2, 3), Color.White}, {button.BackColor, button.OnMouseLeaveBackColor, button.OnMouseLeaveForeColor})
            Next
        End Using
        ' Without a title image, Main.ico is the image, or the title moves where it cannot be read.
        Using w As New Wizard()
            Assert.True(w.Form.pcbIcon.Image IsNot Nothing OrElse w.Form.lblTopTitle.Location = New Point(18, 17))
            ' With the default settings the title label is visible and the logo hidden, the
            ' reverse of the edited settings above.
            Assert.True(w.Form.lblTopTitle.Visible)
            Assert.False(w.Form.pcbLogo.Visible)
        End Using
    End Sub

End Class
