''' <summary>
''' グローバル変数（clsPs.GetOSVersionNameで設定）
''' </summary>
Public Class clsGlobal

    ''' <summary>OS名（例：Windows10）</summary>
    Public Shared MyOsVersionName As String = ""

    ''' <summary>サービスパック（例：SP1）</summary>
    Public Shared MyServicePackVersion As String = ""

End Class
