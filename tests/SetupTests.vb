Imports System.IO
Imports System.Text
Imports System.Xml
Imports ICSharpCode.SharpZipLib.Zip
Imports Set_upTool_4

''' <summary>Step 5: the setup steps run by the timer and StepN, and their rules.</summary>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' Install target. The constructor recreates it for each test with master.dat holding "old",
    ''' while the program folder's copy holds "new", so a copy and a rollback can be told apart.
    ''' </summary>
    Private ReadOnly strInstall As String = Path.Combine(Wizard.AppDir, "target", "SampleProduct")

    ''' <summary>
    ''' Custom's Answer and log are Shared, so they are reset here to keep one test's calls out of
    ''' the next.
    ''' </summary>
    Public Sub New()
        SampleCustom.Custom.Answer = ""
        File.Delete(SampleCustom.Custom.LogPath)
        If Directory.Exists(strInstall) Then Directory.Delete(strInstall, True)
        Directory.CreateDirectory(strInstall)
        File.WriteAllText(Path.Combine(strInstall, "master.dat"), "old")
        File.WriteAllText(Path.Combine(Wizard.AppDir, "master.dat"), "new")
    End Sub

    ''' <summary>
    ''' Removes the SQL Server service key that StepNSkipsInstalledSqlServerUnlessVersionUp
    ''' registers.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Reg.Clear(Reg.Services & "MSSQL$SQLEXPRESS")
    End Sub

    ''' <summary>
    ''' Returns an empty string while no Custom method has been called yet.
    ''' </summary>
    Private Shared Function CustomLog() As String
        Return If(File.Exists(SampleCustom.Custom.LogPath), File.ReadAllText(SampleCustom.Custom.LogPath), "")
    End Function

    ''' <summary>The shipped steps with a master file, the tests' custom DLL and, when given, other Step 5 items before the product MSI.</summary>
    Private Shared Function Setup(Optional ByVal items As String = "", Optional ByVal msi As Action(Of XmlElement) = Nothing,
                                  Optional ByVal more As Action(Of XmlDocument) = Nothing) As Action(Of XmlDocument)
        ' Adds SetMasterFile to step 5 and points CustomDll at SampleCustom.Custom, then lets msi
        ' edit the product item. The extra items are numbered from 1 and inserted before the
        ' product, which takes the next number. Example: two items become 1 and 2 and the product
        ' 3. With none, the product is 1.
        Return Sub(doc)
                   Dim step5Node As XmlNode = doc.SelectSingleNode(Wizard.StepNode(5))
                   Dim master As XmlElement = doc.CreateElement("SetMasterFile")
                   master.InnerText = "master.dat"
                   step5Node.AppendChild(master)
                   doc.SelectSingleNode("Root/CustomDll").InnerXml = "<Item Name=""SampleCustom"" ClassName=""Custom"" />"
                   Dim product As XmlElement = doc.SelectSingleNode(Wizard.StepNode(5) & "/ListView/Item")
                   If msi IsNot Nothing Then msi(product)
                   ' An empty items string parses to no children, so the loop is skipped.
                   Dim fragment As XmlDocumentFragment = doc.CreateDocumentFragment()
                   fragment.InnerXml = items
                   Dim intNumber As Integer = 1
                   ' Each child is cast to XmlElement, so items must hold only elements.
                   For Each item As XmlElement In fragment.ChildNodes
                       item.SetAttribute("Number", intNumber.ToString())
                       intNumber += 1
                   Next
                   product.SetAttribute("Number", intNumber.ToString())
                   ' Inserting the fragment moves its children, in order, ahead of the product
                   ' item.
                   product.ParentNode.InsertBefore(fragment, product)
                   ' more runs last, so it sees the complete step 5 list.
                   If more IsNot Nothing Then more(doc)
               End Sub
    End Function

    ''' <summary>The product MSI step run by sh with the given arguments instead.</summary>
    Private Shared Function ShStep(ByVal arguments As String) As Action(Of XmlElement)
        ' The argument file is written when ShStep is called, before the returned edit ever runs.
        File.WriteAllText(Path.Combine(Wizard.AppDir, "sh.cmd"), arguments)
        ' Exit code 0 means success, 194 means success with a reboot, and 3 means failure with a
        ' message in which %ProductName% is expanded.
        Return Sub(msi)
                   msi.SetAttribute("ExeName", "sh")
                   msi.SetAttribute("Id", "sh.cmd")
                   ' ErrorProcessDllName points at Custom, whose ErrorProcess call the failure
                   ' test finds in custom.log.
                   msi.SetAttribute("ErrorProcessDllName", "Custom")
                   msi.InnerXml = "<ExitCode Value=""0"" Result=""Success"" /><ExitCode Value=""194"" Result=""SuccessReboot"" />" &
                                  "<ExitCode Value=""3"" Result=""Fail"" Message=""%ProductName% の失敗"" />"
               End Sub
    End Function

    <Fact>
    Public Sub ShippedStepInstallsProductMsiAndPlacesMasterFile()
        Using w As New Wizard(Setup())
            w.ToStep5()
            w.RunStep5()
            Dim row As ListViewItem = w.Form.lvwProgress.Items(0)
            ' The first progress row holds its status, number, name and result.
            Assert.Equal({"成功", "1", "SampleProduct のインストール", "正常完了"}, Wizard.Cells(row).Take(4))
            Assert.True(File.Exists(Path.Combine(strInstall, "Program Files", "SampleProduct", "Product.txt")))
            ' On success master.dat is replaced by the program-folder copy, and no .bak file is
            ' left behind.
            Assert.Equal("new", File.ReadAllText(Path.Combine(strInstall, "master.dat")))
            Assert.False(File.Exists(Path.Combine(strInstall, "master.dat.bak")))
            ' After the run the selected step moves on to 6.
            Assert.Equal(6, w.Field("intSelectStepNumber"))
            Assert.Equal("SampleProduct のセットアップが完了しました。", w.Form.lblStep6SuccessMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ZippedCommandFileIsUnpackedIntoTempAndUsed()
        ' A GZip copy of the command file beside the program wins over the plain one.
        Using gz As New IO.Compression.GZipStream(File.Create(Path.Combine(Wizard.AppDir, "ProductMsi.cmd.zip")), IO.Compression.CompressionMode.Compress)
            ' The unpacked arguments extract into a "zipped" subfolder, so the output's location
            ' shows which command file was used.
            Dim bytes As Byte() = Encoding.UTF8.GetBytes("-C ""%ProductInstallPath%/zipped"" ""%AppPath%/Product.msi""")
            gz.Write(bytes, 0, bytes.Length)
        End Using
        Try
            ' With ZipDevelopment set to True, the step uses the GZip copy instead of the plain
            ' command file.
            Using w As New Wizard(Setup(msi:=Sub(msi) msi.SetAttribute("ZipDevelopment", "True")))
                w.ToStep5()
                w.RunStep5()
                Assert.True(File.Exists(Path.Combine(strInstall, "zipped", "Program Files", "SampleProduct", "Product.txt")))
                ' The unpacked command file remains in the temp directory after the run.
                Assert.True(File.Exists(Path.Combine(clsDirectory.Temp_Directory, "ProductMsi.cmd")))
            End Using
        Finally
            ' Finally removes the zip so that the other tests use the plain command file.
            File.Delete(Path.Combine(Wizard.AppDir, "ProductMsi.cmd.zip"))
        End Try
    End Sub

    <Fact>
    Public Sub FailedProductStepRollsBackMasterFileAndRunsErrorProcess()
        ' sh exits with 3, the code mapped to Fail with a message.
        Using w As New Wizard(Setup(msi:=ShStep("-c ""exit 3""")))
            w.ToStep5()
            w.RunStep5()
            Dim row As ListViewItem = w.Form.lvwProgress.Items(0)
            Assert.Equal("失敗", row.Text)
            ' The status column joins "エラー終了 (No.3)" with the ExitCode's Message after
            ' %ProductName% is expanded.
            Assert.Equal("エラー終了 (No.3)SampleProduct の失敗", row.SubItems(3).Text)
            Assert.True(w.Dialogs.Saw("セットアップの途中でエラーが発生しました。" & vbCrLf & "【エラー番号 3】"))
            ' On failure master.dat is restored to "old" and no .bak file remains.
            Assert.Equal("old", File.ReadAllText(Path.Combine(strInstall, "master.dat")))
            Assert.False(File.Exists(Path.Combine(strInstall, "master.dat.bak")))
            ' ErrorProcess receives the product name for both of its arguments.
            Assert.Contains("ErrorProcess SampleProduct SampleProduct", CustomLog())
            Assert.True(w.Form.lblErrorMessage.Visible)
            Assert.False(w.Form.cmdNext.Enabled)
            ' The step 5 result is Error, Next stays disabled and the error label is shown.
            Assert.Equal("Error", w.Field("strStep5_Result"))
        End Using
    End Sub

    <Fact>
    Public Sub ExitCodeMapsToSuccessRebootOrItsMessage()
        Dim doc As New XmlDocument
        ' AppFileProcessStart is called directly against a standalone ExitCode list.
        doc.LoadXml("<Item><ExitCode Value=""0"" Result=""Success"" /><ExitCode Value=""194"" Result=""SuccessReboot"" /><ExitCode Value=""3"" Result=""Fail"" Message=""三"" /></Item>")
        Dim nodes As XmlNodeList = doc.SelectNodes("Item/ExitCode")
        ' Code 0 succeeds, and 194 succeeds with a reboot. Code 3 fails with its own Message, and
        ' code 5, which is unmapped, fails with the generic text. Both successes still return the
        ' generic text, and strNumber is always the exit code.
        For Each c In {New With {.Code = 0, .OK = True, .Reboot = False, .Msg = "エラーが発生しました。実行状況ログファイルを出力してご確認ください。"},
                       New With {.Code = 194, .OK = True, .Reboot = True, .Msg = "エラーが発生しました。実行状況ログファイルを出力してご確認ください。"},
                       New With {.Code = 3, .OK = False, .Reboot = False, .Msg = "三"},
                       New With {.Code = 5, .OK = False, .Reboot = False, .Msg = "エラーが発生しました。実行状況ログファイルを出力してご確認ください。"}}
            Dim blnReboot As Boolean, strMessage As String = "", strNumber As String = ""
            ' blnReboot, strMessage and strNumber are filled by the call and then compared.
            Dim blnOK As Boolean = clsPs.AppFileProcessStart("sh", "-c ""exit " & c.Code & """", ProcessWindowStyle.Hidden, nodes, blnReboot, strMessage, strNumber)
            Assert.Equal({c.OK, c.Reboot}, {blnOK, blnReboot})
            Assert.Equal({c.Msg, c.Code.ToString()}, {strMessage, strNumber})
        Next
        ' A reboot request stops the setup and closes the wizard.
        Using w As New Wizard(Setup(msi:=ShStep("-c ""exit 194""")))
            w.ToStep5()
            w.RunStep5()
            ' Inside the wizard, 194 shows the restart message, marks the row 再起動 and closes the
            ' form.
            Assert.True(w.Dialogs.Saw("コンピュータの再起動が必要です。セットアップガイドは終了します。"))
            Assert.Equal("再起動", w.Form.lvwProgress.Items(0).Text)
            Assert.False(w.Form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub CustomSqlServerAndVersionUpOnlyStepsRunThroughTheCustomDll()
        ' The SQL Server media: a password-protected zip holding the installer, here a shell script
        ' that writes the sa password it is given.
        Dim strSsi As String = Path.Combine(Wizard.AppDir, "target", "sql.ssi")
        ' The script writes its first argument here. The file is deleted first so that a leftover
        ' cannot pass.
        Dim strOut As String = Path.Combine(Wizard.AppDir, "target", "sapwd.out")
        File.Delete(strOut)
        ' The password is set before the entry is put, so setup.sh is stored encrypted.
        Using zip As New ZipOutputStream(File.Create(strSsi))
            zip.Password = "ZIP_PASSWORD_PLACEHOLDER"
            zip.PutNextEntry(New ZipEntry("setup.sh"))
            Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes("echo ""$1"" > '" & strOut & "'" & vbLf)
            zip.Write(bytes, 0, bytes.Length)
        End Using
        ' The command runs setup.sh from %TempPath% with %SAPWD%, so the script must be in Temp
        ' when sh starts. strOut shows which password it received.
        File.WriteAllText(Path.Combine(Wizard.AppDir, "sql.cmd"), """%TempPath%/setup.sh"" ""%SAPWD%""")
        File.WriteAllText(Path.Combine(Wizard.AppDir, "uninstall.cmd"), "remove")
        ' Rows run in this order: three checks, SQL Server, backup, uninstall, and then the
        ' product MSI that Setup numbers last. That makes the seven expected results, with backup
        ' and uninstall as 実行対象外.
        Dim items As String =
            "<Item Name=""サービス確認"" Type=""Custom"" ExcCategory=""Custom"" Id=""SQLServerServiceCheck"" ZipDevelopment=""False"" VersionUpSkip=""False""><ExitCode Result=""Fail"" Value=""11"" Message=""NG"" /></Item>" &
            "<Item Name=""接続設定"" Type=""Custom"" ExcCategory=""Custom"" Id=""SQLServerConnectionSetting"" ZipDevelopment=""False"" VersionUpSkip=""False""><ExitCode Result=""Fail"" Value=""12"" Message=""NG"" /></Item>" &
            "<Item Name=""接続確認"" Type=""Custom"" ExcCategory=""Custom"" Id=""SQLServerConnectionCheck"" ZipDevelopment=""False"" VersionUpSkip=""False""><ExitCode Result=""Fail"" Value=""13"" Message=""NG"" /></Item>" &
            "<Item Name=""SQL Server"" Type=""SQLServer"" ExcCategory=""App"" Id=""sql.cmd"" File=""setup.sh"" ExeName=""sh"" DllName=""Custom"" SQLServerSeparate=""True"" ZipDevelopment=""False"" VersionUpSkip=""False""><ExitCode Value=""0"" Result=""Success"" /></Item>" &
            "<Item Name=""バックアップ"" Type=""FileBackup"" ExcCategory=""Custom"" Id=""FileBackup"" ZipDevelopment=""False"" VersionUpSkip=""False"" />" &
            "<Item Name=""アンインストール"" Type=""UnInstall"" ExcCategory=""Custom"" Id=""UnInstall"" File=""uninstall.cmd"" RegistryDisplayName=""%ProductName%"" ZipDevelopment=""False"" VersionUpSkip=""False"" />"
        Dim sql As Action(Of XmlDocument) =
            Sub(doc)
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "Visible", "True")
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLTargetOS", Nothing, "不明")
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLFileDescription", "Visible", "True")
            End Sub
        Using w As New Wizard(Setup(items, more:=sql))
            w.ToStep2()
            w.Form.txtSQLSetupPath.Text = Path.Combine(Wizard.AppDir, "target", "SQLServer")
            w.Form.txtSQLSetupFilePath.Text = strSsi
            ' Passes the step 2 paths on and reaches step 3, from which RunStep5 runs the setup.
            w.NextStep(3)
            w.RunStep5()
            Dim results As String() = w.Form.lvwProgress.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ":" & i.SubItems(3).Text).ToArray()
            Assert.Equal({"成功:正常完了", "成功:正常完了", "成功:正常完了", "成功:正常完了", "スキップ:実行対象外", "スキップ:実行対象外", "成功:正常完了"}, results)
            Assert.Equal("Pa55word", File.ReadAllText(strOut).Trim())
            ' The checks receive the service name MSSQL$SQLEXPRESS, the setting receives the
            ' instance SQLEXPRESS, and the password fetch comes last. The skipped backup and
            ' uninstall leave no lines.
            Assert.Equal({"SQLServerServiceCheck MSSQL$SQLEXPRESS", "SQLServerConnectionSetting SQLEXPRESS", "SQLServerConnectionCheck MSSQL$SQLEXPRESS", "GetSQLServerPassword"},
                         CustomLog().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
        End Using
    End Sub

    ''' <summary>
    ''' Parses the XML and returns its root element, so one Item can be passed to StepExecution.
    ''' </summary>
    Private Shared Function Node(ByVal xml As String) As XmlNode
        Dim doc As New XmlDocument
        doc.LoadXml(xml)
        Return doc.DocumentElement
    End Function

    <Fact>
    Public Sub FailedSqlServerInstallOffersManualInstall()
        ' sql.cmd exits with 3, a code that has no entry in this item's ExitCode list.
        File.WriteAllText(Path.Combine(Wizard.AppDir, "sql.cmd"), "-c ""exit 3""")
        Dim items As String = "<Item Name=""SQL Server"" Type=""SQLServer"" ExcCategory=""App"" Id=""sql.cmd"" ExeName=""sh"" DllName=""Custom"" ManualStartup=""True"" ZipDevelopment=""False"" VersionUpSkip=""False""><ExitCode Value=""0"" Result=""Success"" /></Item>"
        Dim sql As Action(Of XmlDocument) =
            Sub(doc)
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "Visible", "True")
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLTargetOS", Nothing, "不明")
            End Sub
        ' The manual-install prompt is answered No and everything else Yes, so the failed row
        ' stays as it is.
        Using w As New Wizard(Setup(items, more:=sql), Function(f, text) If(text.Contains("手動インストール"), DialogResult.No, DialogResult.Yes))
            w.ToStep2()
            w.Form.txtSQLSetupPath.Text = Path.Combine(Wizard.AppDir, "target", "SQLServer")
            w.NextStep(3)
            w.RunStep5()
            Assert.True(w.Dialogs.Saw("SQLSERVERの自動インストールに失敗しました。" & vbCrLf & "手動インストールに切り替えて、SQLSERVERのインストールを実行しますか？"))
            ' Because 3 is unmapped, the row shows the number together with the generic message.
            Assert.Equal({"失敗", "エラー終了 (No.3)エラーが発生しました。実行状況ログファイルを出力してご確認ください。"}, {w.Form.lvwProgress.Items(0).Text, w.Form.lvwProgress.Items(0).SubItems(3).Text})
        End Using
    End Sub

    <Fact>
    Public Sub UnInstallRunsOnlyOnVersionUpBelowTargetMaxVersion()
        File.WriteAllText(Path.Combine(Wizard.AppDir, "uninstall.cmd"), "remove")
        Using w As New Wizard(Setup())
            ' Item template with TargetMaxVersion left open. strSetupErrNumber ends as "Skip", or
            ' as "0" when the step runs.
            Dim strItem As String = "<Item Type=""UnInstall"" ExcCategory=""Custom"" Id=""UnInstall"" File=""uninstall.cmd"" RegistryDisplayName=""%ProductName%"" ZipDevelopment=""False"" TargetMaxVersion=""{0}""><ExitCode Result=""Fail"" Value=""1"" Message=""NG"" /></Item>"
            ' The installed version used for the comparisons below.
            w.SetField("strDisplayVersion", "2.1.5")
            ' The step runs only on a version-up where 2.1.5 is below the target, compared part by
            ' part as numbers. So 2.2.0 and 2.1.10 run (5 is less than 10), while 2.1.5 and 1.9.9
            ' are skipped.
            For Each c In {New With {.VersionUp = False, .Target = "2.2.0", .Result = "Skip"},
                           New With {.VersionUp = True, .Target = "2.2.0", .Result = "0"},
                           New With {.VersionUp = True, .Target = "2.1.5", .Result = "Skip"},
                           New With {.VersionUp = True, .Target = "2.1.10", .Result = "0"},
                           New With {.VersionUp = True, .Target = "1.9.9", .Result = "Skip"}}
                w.SetField("blnVersionUp", c.VersionUp)
                ' The private StepExecution is called with the parsed item and False.
                w.Invoke("StepExecution", Node(String.Format(strItem, c.Target)), False)
                Assert.Equal(c.VersionUp & " " & c.Target & " " & c.Result, c.VersionUp & " " & c.Target & " " & CStr(w.Field("strSetupErrNumber")))
            Next
            ' Only the two runs are logged, each with the display name expanded and the command
            ' text "remove".
            Assert.Equal(2, CustomLog().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Count(Function(l) l = "UnInstall SampleProduct remove"))
        End Using
    End Sub

    <Fact>
    Public Sub StepNSkipsInstalledSqlServerUnlessVersionUp()
        ' Registering this service makes SQL Server count as already installed.
        Reg.SetKey(Reg.Services & "MSSQL$SQLEXPRESS", "DisplayName", "SQL Server (SQLEXPRESS)")
        File.WriteAllText(Path.Combine(Wizard.AppDir, "sql.cmd"), "-c ""exit 0""")
        Dim sql As Action(Of XmlDocument) =
            Sub(doc)
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLSetupPathDescription", "Visible", "True")
                Wizard.SetNode(doc, Wizard.StepNode(2) & "/SQLTargetOS", Nothing, "不明")
            End Sub
        ' Without a version-up the row shows as installed, and on a version-up with VersionUpSkip
        ' it does too. Only a version-up without the skip flag runs the install.
        For Each c In {New With {.VersionUp = False, .Skip = "False", .Result = "インストール済み"},
                       New With {.VersionUp = True, .Skip = "True", .Result = "インストール済み"},
                       New With {.VersionUp = True, .Skip = "False", .Result = "正常完了"}}
            Dim items As String = "<Item Name=""SQL Server"" Type=""SQLServer"" ExcCategory=""App"" Id=""sql.cmd"" ExeName=""sh"" DllName=""Custom"" ZipDevelopment=""False"" VersionUpSkip=""" & c.Skip & """><ExitCode Value=""0"" Result=""Success"" /></Item>"
            Using w As New Wizard(Setup(items, more:=sql))
                ' Automatic install has to be the default option for StepN to take the install
                ' path.
                Assert.True(w.Form.rgbAutoInstall.Checked)
                w.SetField("blnVersionUp", c.VersionUp)
                ' A row with seven cells, because StepN writes its result into SubItems(3).
                Dim item As New ListViewItem("")
                For i As Integer = 1 To 6
                    item.SubItems.Add("")
                Next
                ' The private StepN is called with the row and 0.
                w.Invoke("StepN", item, 0)
                Assert.Equal(c.Result, item.SubItems(3).Text)
            End Using
        Next
    End Sub

End Class
