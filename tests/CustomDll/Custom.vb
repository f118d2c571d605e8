Imports System.IO

''' <summary>
''' The tests' custom DLL class: each method the program calls through Root/CustomDll notes its
''' call in custom.log beside the program and answers with Answer (a failure message when set).
''' </summary>
Public Class Custom

    ''' <summary>
    ''' custom.log sits in the app domain's base directory. SetupTests deletes it in its constructor
    ''' and reads it back line by line.
    ''' </summary>
    Public Shared ReadOnly Property LogPath As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "custom.log")
        End Get
    End Property

    ''' <summary>A failure message every method gives; "" for success.</summary>
    Public Shared Answer As String = ""

    ''' <summary>
    ''' Appends one line per call, so the log order is the call order. It returns the shared Answer,
    ''' so a test can make every string-returning method report the same failure at once.
    ''' </summary>
    Private Shared Function Note(ByVal text As String) As String
        File.AppendAllText(LogPath, text & vbLf)
        Return Answer
    End Function

    ''' <summary>
    ''' Logs the call but ignores Answer and always returns a fixed password. SetupTests checks that
    ''' the SQL Server installer received that password.
    ''' </summary>
    Public Function GetSQLServerPassword() As String
        Note("GetSQLServerPassword")
        Return "Pa55word"
    End Function

    Public Function SQLServerConnectionCheck(ByVal service As String, ByVal connection As String) As String
        Return Note("SQLServerConnectionCheck " & service)
    End Function

    Public Function SQLServerServiceCheck(ByVal service As String) As String
        Return Note("SQLServerServiceCheck " & service)
    End Function

    Public Function SQLServerConnectionSetting(ByVal connection As String, ByVal instance As String) As String
        Return Note("SQLServerConnectionSetting " & instance)
    End Function

    Public Function FileBackup(ByVal installPath As String) As String
        Return Note("FileBackup " & installPath)
    End Function

    Public Function UnInstall(ByVal displayName As String, ByVal command As String, ByVal exeName As String) As String
        Return Note("UnInstall " & displayName & " " & command.Trim())
    End Function

    ''' <summary>
    ''' The methods returning Exception log the call and return Nothing whatever Answer holds.
    ''' </summary>
    Public Function ErrorProcess(ByVal productName As String, ByVal linkName As String) As Exception
        Note("ErrorProcess " & productName & " " & linkName)
        Return Nothing
    End Function

    Public Function CreateShortcut(ByVal installPath As String) As Exception
        Note("CreateShortcut " & installPath)
        Return Nothing
    End Function

    ''' <summary>
    ''' Logs the call and returns a fixed instance name regardless of Answer.
    ''' </summary>
    Public Function GetInstalledInstance(ByVal installPath As String) As String
        Note("GetInstalledInstance " & installPath)
        Return "SQLEXPRESS"
    End Function

End Class
