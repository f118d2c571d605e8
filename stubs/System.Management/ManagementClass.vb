' Stand-in for WMI (System.Management), which Mono does not implement. Only the class the
' program queries, Win32_OperatingSystem, is answered, and from the running OS:
' Version is "major.minor.build" of Environment.OSVersion, Caption is the system's name
' (PRETTY_NAME of /etc/os-release where there is one), and CSDVersion (the service pack) is
' absent.
Imports System.Collections
Imports System.IO

Public Class ManagementClass

    Private ReadOnly strPath As String

    Public Sub New(ByVal path As String)
        strPath = path
    End Sub

    Public Function GetInstances() As ManagementObjectCollection
        Dim lstObjects As New List(Of ManagementObject)
        If strPath = "Win32_OperatingSystem" Then
            Dim v As Version = Environment.OSVersion.Version
            Dim dict As New Dictionary(Of String, Object)
            dict("Version") = String.Format("{0}.{1}.{2}", v.Major, v.Minor, Math.Max(v.Build, 0))
            dict("Caption") = OsCaption()
            lstObjects.Add(New ManagementObject(dict))
        End If
        Return New ManagementObjectCollection(lstObjects)
    End Function

    Private Shared Function OsCaption() As String
        Const OsRelease As String = "/etc/os-release"
        If File.Exists(OsRelease) Then
            For Each strLine As String In File.ReadAllLines(OsRelease)
                If strLine.StartsWith("PRETTY_NAME=") Then
                    Return strLine.Substring("PRETTY_NAME=".Length).Trim(""""c)
                End If
            Next
        End If
        Return Environment.OSVersion.VersionString
    End Function

End Class

Public Class ManagementObjectCollection
    Implements IEnumerable

    Private ReadOnly lstObjects As List(Of ManagementObject)

    Friend Sub New(ByVal Objects As List(Of ManagementObject))
        lstObjects = Objects
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return lstObjects.GetEnumerator()
    End Function

End Class

Public Class ManagementObject

    Private ReadOnly dictProperties As Dictionary(Of String, Object)

    Friend Sub New(ByVal Properties As Dictionary(Of String, Object))
        dictProperties = Properties
    End Sub

    ''' <summary>A property's value, or Nothing where the instance has none.</summary>
    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            Dim value As Object = Nothing
            dictProperties.TryGetValue(propertyName, value)
            Return value
        End Get
    End Property

End Class
