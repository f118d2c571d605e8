''' <summary>
''' ディレクトリ情報
''' </summary>
Public Class clsDirectory

    ''' <summary>実行ディレクトリ（Setting.xml、Main.ico、MSI、コマンドファイル、カスタムDLLの格納先）</summary>
    Public Shared App_Directory As String = ""

    ''' <summary>作業用一時フォルダ（frmMain_Loadで作成、終了時に削除）</summary>
    Public Shared Temp_Directory As String = ""

End Class
