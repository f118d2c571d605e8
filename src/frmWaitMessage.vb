''' <summary>
''' 処理待ちメッセージ画面
''' </summary>
Public Class frmWaitMessage

End Class
