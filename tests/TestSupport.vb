Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Set_upTool_4

''' <summary>
''' Answers the modal dialogs the program opens (message boxes and its own forms) from a timer on
''' the UI thread, and records each as "caption|text".
''' </summary>
Friend Class DialogWatcher
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly answer As Func(Of Form, String, DialogResult)
    Private ReadOnly handled As New HashSet(Of Form)
    Private WithEvents tmr As New Timer With {.Interval = 50}

    ''' <summary>answer gets the form and its text; Nothing there answers Yes (OK for one button).</summary>
    Public Sub New(Optional ByVal answer As Func(Of Form, String, DialogResult) = Nothing)
        Me.answer = answer
        tmr.Start()
    End Sub

    Public Shared Function TextOf(ByVal frm As Form) As String
        ' A message box's text, or frmMessage's message and exception.
        Dim fi As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi IsNot Nothing Then Return CStr(fi.GetValue(frm))
        fi = frm.GetType().GetField("exExcept", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi IsNot Nothing Then Return CStr(frm.GetType().GetField("strMessage", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)) & " " & CStr(fi.GetValue(frm)?.ToString())
        Return ""
    End Function

    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmr.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not frm.Modal OrElse handled.Contains(frm) Then Continue For
            handled.Add(frm)
            Dim strText As String = TextOf(frm)
            Seen.Add(frm.Text & "|" & strText)
            Dim result As DialogResult = DialogResult.Yes
            If answer IsNot Nothing Then result = answer(frm, strText)
            If result = DialogResult.None Then Continue For
            Dim buttons As FieldInfo = frm.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance)
            If result = DialogResult.Yes AndAlso buttons IsNot Nothing AndAlso CType(buttons.GetValue(frm), MessageBoxButtons) = MessageBoxButtons.OK Then
                result = DialogResult.OK
            End If
            frm.DialogResult = result
        Next
    End Sub

    ''' <summary>Picks the folder or file in the framework's folder or file dialog; the answer presses OK.</summary>
    Public Shared Function Choose(ByVal frm As Form, ByVal strPath As String) As DialogResult
        Dim fi As FieldInfo = frm.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim owner As Object = fi.GetValue(frm)
        If TypeOf owner Is FolderBrowserDialog Then CType(owner, FolderBrowserDialog).SelectedPath = strPath
        If TypeOf owner Is FileDialog Then
            ' Typed into the file name box, then the Open or Save button.
            Dim t As Type = GetType(FileDialog)
            Later(frm, Sub()
                           CType(t.GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner), ComboBox).Text = strPath
                           t.GetMethod("OnClickOpenSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(owner, {Nothing, EventArgs.Empty})
                       End Sub)
            Return DialogResult.None
        End If
        Return DialogResult.OK
    End Function

    Public Shared Function IsFileOrFolderDialog(ByVal frm As Form) As Boolean
        Return frm.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm"
    End Function

    ''' <summary>Runs what a user does in a dialog once the timer's tick is over, so a dialog it opens is answered too.</summary>
    Public Shared Sub Later(ByVal frm As Form, ByVal action As Action)
        Dim once As New Timer With {.Interval = 10}
        AddHandler once.Tick, Sub()
                                  once.Dispose()
                                  action()
                              End Sub
        once.Start()
    End Sub

    Public Function Saw(ByVal part As String) As Boolean
        Return Seen.Any(Function(s) s.Contains(part))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Stop()
        tmr.Dispose()
    End Sub

End Class

''' <summary>
''' Writes a variant of the shipped Setting.xml beside the program for one test and puts the
''' shipped one back afterwards; opens frmMain on it as the program does.
''' </summary>
Friend Class Wizard
    Implements IDisposable

    Private Shared strShipped As String

    ''' <summary>The texts of a list row: the item's, then its sub-items'.</summary>
    Public Shared Function Cells(ByVal item As ListViewItem) As String()
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
    End Function

    ''' <summary>A step 3 check row for Setting.xml, passing with "OK" and failing with "NG".</summary>
    Public Shared Function CheckRow(ByVal type As String, ByVal name As String, ByVal target As String, Optional ByVal more As String = "") As String
        Return String.Format("<Item Type=""{0}"" Name=""{1}"" TargetValue=""{2}"" Description=""OK"" NGDescription=""NG"" {3}/>", type, name, target, more)
    End Function

    ''' <summary>The XPath of step n's node in Setting.xml.</summary>
    Public Shared Function StepNode(ByVal n As Integer) As String
        Return "Root/Interface/StepPanel/Step[@Number='" & n & "']"
    End Function
    Public ReadOnly Form As frmMain
    Public ReadOnly Dialogs As DialogWatcher

    Public Shared ReadOnly Property AppDir As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public Sub New(Optional ByVal edit As Action(Of XmlDocument) = Nothing,
                   Optional ByVal answer As Func(Of Form, String, DialogResult) = Nothing)
        Dim strPath As String = Path.Combine(AppDir, "Setting.xml")
        If strShipped Is Nothing Then strShipped = File.ReadAllText(Path.Combine(AppDir, "Setting.shipped.xml"))
        Dim doc As New XmlDocument
        doc.LoadXml(strShipped)
        If edit IsNot Nothing Then edit(doc)
        doc.Save(strPath)
        Dialogs = New DialogWatcher(answer)
        Form = New frmMain
        Try
            Form.Show()
        Catch
            ' Load threw: leave no watcher or edited Setting.xml to the next test.
            Dispose()
            Throw
        End Try
        Pump()
    End Sub

    ''' <summary>Lets the UI thread run, for ms milliseconds or until done says so.</summary>
    Public Shared Sub Pump(Optional ByVal ms As Integer = 100, Optional ByVal done As Func(Of Boolean) = Nothing)
        Dim dtEnd As DateTime = DateTime.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            If done IsNot Nothing AndAlso done() Then Exit Do
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < dtEnd
    End Sub

    Public Function Field(ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Public Sub SetField(ByVal name As String, ByVal value As Object)
        GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, value)
    End Sub

    Public Function Invoke(ByVal name As String, ParamArray args As Object()) As Object
        Return GetType(frmMain).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Form, args)
    End Function

    ''' <summary>Presses Next, times times, letting the UI run after each.</summary>
    Public Sub NextStep(Optional ByVal times As Integer = 1)
        For i As Integer = 1 To times
            Form.cmdNext.PerformClick()
            Pump()
        Next
    End Sub

    ''' <summary>Step 1 to step 2, and the step 2 fields the licence check and the install path need.</summary>
    Public Sub ToStep2(Optional ByVal strInstallPath As String = Nothing)
        NextStep()
        ' The write test walks up to the deepest existing folder, here "target".
        Directory.CreateDirectory(Path.Combine(AppDir, "target"))
        Form.txtSetupPath.Text = If(strInstallPath, Path.Combine(AppDir, "target", "SampleProduct"))
        Form.txtLicense.Text = Path.Combine(AppDir, "Setting.xml")
    End Sub

    ''' <summary>On through steps 2, 3 and 4 with the shipped checks, to step 5.</summary>
    Public Sub ToStep5()
        ToStep2()
        NextStep(3)
        Assert.Equal(5, Field("intSelectStepNumber"))
    End Sub

    ''' <summary>Starts step 5 and waits for its timer to stop.</summary>
    Public Sub RunStep5()
        Form.cmdStart.PerformClick()
        Pump(30000, Function() Not Form.timSetupStart.Enabled)
        Pump()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then
            SetField("blnChanged", False)
            SetField("blnSuccess", True)
            Form.Close()
        End If
        Form.Dispose()
        Dialogs.Dispose()
        File.WriteAllText(Path.Combine(AppDir, "Setting.xml"), strShipped)
    End Sub

    ''' <summary>Sets an attribute (or the text, when attr is Nothing) of the node at xpath.</summary>
    Public Shared Sub SetNode(ByVal doc As XmlDocument, ByVal xpath As String, ByVal attr As String, ByVal value As String)
        Dim node As XmlNode = doc.SelectSingleNode(xpath)
        If attr Is Nothing Then
            node.InnerText = value
        Else
            CType(node, XmlElement).SetAttribute(attr, value)
        End If
    End Sub

End Class

''' <summary>Keys of the test's own registry (MONO_REGISTRY_PATH, set by run.sh).</summary>
Friend Class Reg

    Public Const Services As String = "SYSTEM\CurrentControlSet\Services\"

    Public Shared Sub SetKey(ByVal key As String, ParamArray nameValues As Object())
        Using rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(key)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                rk.SetValue(CStr(nameValues(i)), nameValues(i + 1))
            Next
        End Using
    End Sub

    ''' <summary>Removes what a test added under the given keys.</summary>
    Public Shared Sub Clear(ParamArray keys As String())
        For Each key As String In keys
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(key, False)
        Next
    End Sub

End Class
