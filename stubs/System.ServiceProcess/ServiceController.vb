' Stand-in for Windows' service control manager (System.ServiceProcess.ServiceController), which
' Mono does not implement. Only the members the program calls are given.
' The services are the keys under HKLM\SYSTEM\CurrentControlSet\Services in the registry, which
' Mono keeps in the folder MONO_REGISTRY_PATH names, with their DisplayName values. Mono stores key
' names in lower case; service names are case-insensitive, and they are given here in upper case,
' as SQL Server names its services (MSSQL$SQLEXPRESS).
' No service runs here: a service is Stopped until Start is called on it in this process, and
' Running after that.
Imports Microsoft.Win32

Public Enum ServiceControllerStatus
    Stopped = 1
    Running = 4
End Enum

Public Class ServiceController

    Private Const ServicesKey As String = "SYSTEM\CurrentControlSet\Services"

    Private Shared ReadOnly lstStarted As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Private ReadOnly strName As String

    Public Sub New(ByVal name As String)
        strName = name
    End Sub

    ''' <summary>One controller for each key under the Services key.</summary>
    Public Shared Function GetServices() As ServiceController()
        Dim lstServices As New List(Of ServiceController)
        Using rk As RegistryKey = Registry.LocalMachine.OpenSubKey(ServicesKey, False)
            If rk IsNot Nothing Then
                For Each strKey As String In rk.GetSubKeyNames()
                    lstServices.Add(New ServiceController(strKey.ToUpperInvariant()))
                Next
            End If
        End Using
        Return lstServices.ToArray()
    End Function

    Public ReadOnly Property ServiceName As String
        Get
            Return strName
        End Get
    End Property

    ''' <summary>The key's DisplayName value, else the service name.</summary>
    Public ReadOnly Property DisplayName As String
        Get
            Using rk As RegistryKey = OpenServiceKey()
                Dim value As Object = rk.GetValue("DisplayName")
                Return If(value Is Nothing, strName, value.ToString())
            End Using
        End Get
    End Property

    Public ReadOnly Property Status As ServiceControllerStatus
        Get
            OpenServiceKey().Close()
            Return If(lstStarted.Contains(strName), ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)
        End Get
    End Property

    Public Sub Start()
        OpenServiceKey().Close()
        SyncLock lstStarted
            lstStarted.Add(strName)
        End SyncLock
    End Sub

    ''' <summary>Returns once the service has the status; throws TimeoutException when the time runs out.</summary>
    Public Sub WaitForStatus(ByVal desiredStatus As ServiceControllerStatus, ByVal timeout As TimeSpan)
        Dim dtLimit As DateTime = DateTime.Now + timeout
        Do Until Status = desiredStatus
            If DateTime.Now >= dtLimit Then
                Throw New TimeoutException("Time out has expired and the operation has not been completed.")
            End If
            Threading.Thread.Sleep(250)
        Loop
    End Sub

    ''' <summary>The service's key; a name with no key throws InvalidOperationException, as Windows does.</summary>
    Private Function OpenServiceKey() As RegistryKey
        Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey(ServicesKey & "\" & strName, False)
        If rk Is Nothing Then
            Throw New InvalidOperationException("Service " & strName & " was not found on computer '.'.")
        End If
        Return rk
    End Function

End Class
