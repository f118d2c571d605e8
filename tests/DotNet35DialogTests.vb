Imports System.IO
Imports System.Xml
Imports Set_upTool_4

''' <summary>The .NET Framework 3.5 dialog as step 4's install button opens it.</summary>
Public Class DotNet35DialogTests

    Private ReadOnly strSource As String = Path.Combine(Wizard.AppDir, "target", "sxs")
    Private ReadOnly strBatch As String = Path.Combine(Wizard.AppDir, "target", "dism.bat")

    ''' <summary>The 3.5 component, missing here, whose ExitCode nodes the dialog maps Dism's result with.</summary>
    Private Shared Sub Net35(ByVal doc As XmlDocument, ByVal exitCodes As String)
        doc.SelectSingleNode(Wizard.StepNode(4) & "/ListView").InnerXml =
            "<Item Type="".Net Framework"" Name="".Net Framework 3.5"" TargetValue=""3.5"" TargetCategory="""" ExcCategory=""Cmd"" Id=""net35.cmd"" ZipDevelopment=""False"">" &
            "<Condition Architecture=""ANY"" OS=""ANY"" />" & exitCodes & "</Item>"
    End Sub

    ''' <summary>
    ''' The dialog writes its Dism batch into Temp and starts it. Here the batch name is a link to an
    ''' executable file of the test, so the text stays readable and the start reaches it.
    ''' </summary>
    Private Sub LinkBatch()
        File.WriteAllText(strBatch, "")
        Process.Start("chmod", "+x """ & strBatch & """").WaitForExit()
        Process.Start("ln", "-sf """ & strBatch & """ """ & Path.Combine(clsDirectory.Temp_Directory, ".net3.5_MediaInstall.bat") & """").WaitForExit()
    End Sub

    Private Sub ToStep4AndInstall(ByVal w As Wizard)
        w.ToStep2()
        w.NextStep(2)
        Assert.Equal("未設定", w.Form.lvwComponent.Items(0).Text)
        LinkBatch()
        w.Form.cmdStartComponent.PerformClick()
        Wizard.Pump(30000, Function() Not w.Form.timSetupStart.Enabled AndAlso w.Dialogs.Saw("インストール"))
    End Sub

    <Fact>
    Public Sub FolderSourceRunsDismBatchAndMapsItsResult()
        Directory.CreateDirectory(strSource)
        Dim state As New List(Of Object)
        Dim answer As Func(Of Form, String, DialogResult) =
            Function(f, text)
                If TypeOf f Is frmDriveSelector Then
                    Dim dlg As frmDriveSelector = f
                    DialogWatcher.Later(dlg, Sub()
                                                 state.AddRange({dlg.rgbFile.Checked, dlg.pnlPath.Visible, dlg.cmdStart.Enabled})
                                                 dlg.rgbMedia.Checked = True
                                                 ' No optical drive here: only the blank row.
                                                 state.AddRange({dlg.pnlMedia.Visible, dlg.cmbDrive.Items.Count})
                                                 dlg.rgbFile.Checked = True
                                                 dlg.txtSetupPath.Text = Path.Combine(Wizard.AppDir, "target", "nosuch")
                                                 state.Add(dlg.cmdStart.Enabled)
                                                 dlg.cmdStart.PerformClick()
                                                 ' That click's clean-up removed the link.
                                                 LinkBatch()
                                                 dlg.txtSetupPath.Text = strSource
                                                 dlg.cmdStart.PerformClick()
                                             End Sub)
                    Return DialogResult.None
                End If
                Return DialogResult.Yes
            End Function
        ' With no cmd.exe here the batch cannot run as such: its start ends with 255.
        Using w As New Wizard(Sub(doc) Net35(doc, "<ExitCode Value=""255"" Result=""Success"" />"), answer)
            ToStep4AndInstall(w)
            Assert.Equal({True, True, False, True, 1, True}, state)
            Assert.True(w.Dialogs.Saw("選択したフォルダに対象のファイルが存在するかを確認してください。"))
            Assert.Equal("@echo off" & vbCrLf & "Dism /online /enable-feature /featurename:NetFx3 /All /Source:""" & strSource & """ /LimitAccess" & Environment.NewLine, File.ReadAllText(strBatch))
            Assert.True(w.Dialogs.Saw(".Net Framework3.5のインストールが完了しました。"))
            Assert.True(w.Field("blnSuccess"))
        End Using
    End Sub

    <Fact>
    Public Sub UnmappedDismResultIsAnError()
        Directory.CreateDirectory(strSource)
        Dim answer As Func(Of Form, String, DialogResult) =
            Function(f, text)
                If TypeOf f Is frmDriveSelector Then
                    Dim dlg As frmDriveSelector = f
                    DialogWatcher.Later(dlg, Sub()
                                                 dlg.txtSetupPath.Text = strSource
                                                 dlg.cmdStart.PerformClick()
                                                 dlg.cmdCancel.PerformClick()
                                             End Sub)
                    Return DialogResult.None
                End If
                Return DialogResult.Yes
            End Function
        Using w As New Wizard(Sub(doc) Net35(doc, "<ExitCode Value=""0"" Result=""Success"" />"), answer)
            ToStep4AndInstall(w)
            Assert.True(w.Dialogs.Saw("【エラー番号 255】"))
            Assert.False(w.Field("blnSuccess"))
            ' Cancel and the log button work again, so the wizard can be closed with a log.
            Assert.True(w.Form.cmdCancel.Enabled)
            Assert.True(w.Form.cmdOutputLog.Enabled)
        End Using
    End Sub

End Class
