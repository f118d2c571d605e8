' Stand-in for the Windows Installer automation objects (Installer, Database, View, Record),
' which are COM objects that do not exist here. Only the members GetMSIVersion calls are given.
' The .msi is read for real: a query of the form
'   SELECT column FROM table [WHERE keycolumn='value']
' is answered from the table that msitools prints with "msiinfo export".
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

<ComVisible(True), ProgId("WindowsInstaller.Installer")>
Public Class Installer

    Public Function OpenDatabase(ByVal DatabasePath As String, ByVal OpenMode As Object) As Database
        Return New Database(DatabasePath)
    End Function

End Class

Public Class Database

    Private ReadOnly strPath As String

    Friend Sub New(ByVal DatabasePath As String)
        strPath = DatabasePath
    End Sub

    Public Function OpenView(ByVal Sql As String) As View
        Return New View(strPath, Sql)
    End Function

End Class

Public Class View

    Private Shared ReadOnly rxQuery As New Regex(
        "^\s*SELECT\s+(?<cols>.+?)\s+FROM\s+`?(?<table>\w+)`?(\s+WHERE\s+`?(?<key>\w+)`?\s*=\s*'(?<value>[^']*)')?\s*$",
        RegexOptions.IgnoreCase)

    Private ReadOnly strPath As String
    Private ReadOnly strSql As String
    Private lstRows As New List(Of Record)
    Private intNext As Integer

    Friend Sub New(ByVal DatabasePath As String, ByVal Sql As String)
        strPath = DatabasePath
        strSql = Sql
    End Sub

    ''' <summary>Runs the query against the table that msiinfo exports.</summary>
    Public Sub Execute(ByVal Params As Object)
        Dim m As Match = rxQuery.Match(strSql)
        If Not m.Success Then
            Throw New COMException("Unsupported query: " & strSql)
        End If

        Dim lines As String() = ExportTable(m.Groups("table").Value)
        ' Line 0 names the columns, line 1 gives their types and line 2 the key; rows follow.
        Dim columns As String() = lines(0).Split(ControlChars.Tab)
        Dim selected As New List(Of Integer)
        For Each strColumn As String In m.Groups("cols").Value.Split(","c)
            selected.Add(ColumnIndex(columns, strColumn.Trim.Trim("`"c)))
        Next
        Dim intKey As Integer = -1
        If m.Groups("key").Success Then
            intKey = ColumnIndex(columns, m.Groups("key").Value)
        End If

        lstRows = New List(Of Record)
        intNext = 0
        For intLine As Integer = 3 To lines.Length - 1
            Dim fields As String() = lines(intLine).Split(ControlChars.Tab)
            If intKey >= 0 AndAlso fields(intKey) <> m.Groups("value").Value Then
                Continue For
            End If
            Dim values As New List(Of String)
            For Each intColumn As Integer In selected
                values.Add(fields(intColumn))
            Next
            lstRows.Add(New Record(values))
        Next
    End Sub

    ''' <summary>The next row of the result, or Nothing after the last one.</summary>
    Public Function Fetch() As Record
        If intNext >= lstRows.Count Then
            Return Nothing
        End If
        intNext += 1
        Return lstRows(intNext - 1)
    End Function

    Private Shared Function ColumnIndex(ByVal Columns As String(), ByVal Name As String) As Integer
        Dim intIndex As Integer = Array.IndexOf(Columns, Name)
        If intIndex < 0 Then
            Throw New COMException("Unknown column: " & Name)
        End If
        Return intIndex
    End Function

    Private Function ExportTable(ByVal Table As String) As String()
        Dim psi As New ProcessStartInfo("msiinfo", "export """ & strPath.Replace("\", "/") & """ " & Table)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Using p As Process = Process.Start(psi)
            Dim strOut As String = p.StandardOutput.ReadToEnd()
            Dim strErr As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then
                Throw New COMException("OpenDatabase,DatabasePath,OpenMode: " & strErr.Trim)
            End If
            Return strOut.Replace(vbCr, "").Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

End Class

Public Class Record

    Private ReadOnly lstFields As List(Of String)

    Friend Sub New(ByVal Fields As List(Of String))
        lstFields = Fields
    End Sub

    ''' <summary>Fields are numbered from 1, as in the automation interface.</summary>
    Public ReadOnly Property StringData(ByVal Field As Integer) As String
        Get
            If Field < 1 OrElse Field > lstFields.Count Then
                Return ""
            End If
            Return lstFields(Field - 1)
        End Get
    End Property

End Class
