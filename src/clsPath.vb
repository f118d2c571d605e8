''' <summary>
''' 実行ディレクトリとファイルのパスを設定します
''' </summary>
Public Class clsPath

    ''' <summary>
    ''' ディレクトリの設定（作業用一時フォルダは実行ディレクトリ配下のTemp）
    ''' </summary>
    ''' <param name="AppDirectory">実行ディレクトリ</param>
    Public Shared Sub SetDirectory(ByVal AppDirectory As String)
        ' Must run before SetFile, which builds both file paths from App_Directory; while it is
        ' still empty they come out as bare relative names such as Setting.xml.
        clsDirectory.App_Directory = AppDirectory
        ' Path.Combine adds a separator only when one is missing, so C:\App and C:\App\ both give
        ' C:\App\Temp.
        clsDirectory.Temp_Directory = IO.Path.Combine(AppDirectory, "Temp")
    End Sub

    ''' <summary>
    ''' ファイルの設定（実行ディレクトリ直下のSetting.xml、Main.ico）
    ''' </summary>
    Public Shared Sub SetFile()
        clsFile.Setting_Xml = IO.Path.Combine(clsDirectory.App_Directory, "Setting.xml")
        clsFile.Main_ico = IO.Path.Combine(clsDirectory.App_Directory, "Main.ico")
    End Sub

End Class
