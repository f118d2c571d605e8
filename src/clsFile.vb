''' <summary>
''' ファイル情報
''' </summary>
Public Class clsFile

    ''' <summary>環境設定XMLファイルのフルパス</summary>
    Public Shared Setting_Xml As String = ""

    ''' <summary>アイコンファイルのフルパス</summary>
    Public Shared Main_ico As String = ""

End Class
