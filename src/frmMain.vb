Imports ExButton

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ステップ一覧(ステップ1)
    ''' </summary>
    ''' <remarks></remarks>
    Private XmlNode_Step1 As Xml.XmlNode

    ''' <summary>
    ''' ステップ一覧(ステップ2)
    ''' </summary>
    ''' <remarks></remarks>
    Private XmlNode_Step2 As Xml.XmlNode

    ''' <summary>
    ''' ステップ一覧(ステップ3)
    ''' </summary>
    ''' <remarks></remarks>
    Private XmlNode_Step3 As Xml.XmlNode

    ''' <summary>
    ''' ステップ一覧(ステップ4)
    ''' </summary>
    ''' <remarks></remarks>
    Private XmlNode_Step4 As Xml.XmlNode

    ''' <summary>
    ''' ステップ一覧(ステップ5)
    ''' </summary>
    ''' <remarks></remarks>
    Private XmlNode_Step5 As Xml.XmlNode

    ''' <summary>
    ''' ステップ一覧(ステップ6)
    ''' </summary>
    ''' <remarks></remarks>
    Private XmlNode_Step6 As Xml.XmlNode

    ''' <summary>
    ''' プロダクト名
    ''' </summary>
    ''' <remarks></remarks>
    Private strProduct_Name As String

    ''' <summary>
    ''' SQL_Serverインスタンス名
    ''' </summary>
    ''' <remarks></remarks>
    Private strSQLServerInstanceName As String

    ''' <summary>
    ''' 環境設定XML文書オブジェクト
    ''' </summary>
    ''' <remarks></remarks>
    Private docSettingXml As New Xml.XmlDocument

    ''' <summary>
    ''' 選択ステップ番号
    ''' </summary>
    ''' <remarks></remarks>
    Private intSelectStepNumber As Integer = 1


#Region "追加メンバー"

    ''' <summary>
    ''' 変数リスト
    ''' </summary>
    ''' <remarks>Key:プロパティ名,Value:値</remarks>
    Private dictVariableList As New Dictionary(Of String, String)

    ''' <summary>
    ''' ステップにて、情報が変更されているかどうかを保持するフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private blnChanged As Boolean = False

    ''' <summary>
    ''' ライセンスの種類
    ''' </summary>
    ''' <remarks></remarks>
    Private strLicenseMode As String = ""

    ''' <summary>
    ''' インストール先ドライブを保持する変数
    ''' </summary>
    ''' <remarks>自動インストールでインストール先フォルダを選択した際に以下の順番で選択されるドライブ
    ''' "C","D","E","F","G","H","I","J","K","L"</remarks>
    Private strSysDr As String = Environment.GetEnvironmentVariable("SystemDrive").Substring(0, 1)

    ''' <summary>
    ''' インストール先ドライブを保持する変数
    ''' (自動インストール時、SqlServerのインスタンスが存在せず、かつ、"rgbSelectInstance"がチェックされている時Cドライブ固定とする)
    ''' </summary>
    ''' <remarks>Const</remarks>
    Private strInstDr As String = "C"

    ''' <summary>
    ''' インストール先ドライブを保持する変数
    ''' (自動インストール時、SqlServerのインスタンスが存在せず、かつ、"rgbAutoInstall"がチェックされている時Cドライブ固定とする)
    ''' </summary>
    ''' <remarks>Const</remarks>
    Private strSqlInstDr As String = "C"

    ''' <summary>
    ''' インストールするステップが格納される変数
    ''' </summary>
    ''' <remarks>[Step2][Step3][Step4][Step5]</remarks>
    Private strStepName As String = ""

    ''' <summary>
    ''' セットアップ開始時刻
    ''' </summary>
    ''' <remarks></remarks>
    Private dateStartDateTime As DateTime

    ''' <summary>
    ''' セットアップ全体が成功したか否か
    ''' </summary>
    ''' <remarks></remarks>
    Private blnAllSetupSuccess As Boolean = True

    ''' <summary>
    ''' セットアップ全体の状態
    ''' </summary>
    ''' <remarks></remarks>
    Private blnSetupComplete As Boolean = False

    ''' <summary>
    ''' 処理実行の有無
    ''' </summary>
    ''' <remarks></remarks>
    Private blnSkip As Boolean = False

    ''' <summary>
    ''' 処理が成功したか否か
    ''' </summary>
    ''' <remarks></remarks>
    Private blnSuccess As Boolean = True

    ''' <summary>
    ''' セットアップ処理のカウンタ
    ''' </summary>
    ''' <remarks></remarks>
    Private intProcessCount As Integer = 0

    ''' <summary>
    ''' 実行中のセットアップ処理
    ''' </summary>
    ''' <remarks></remarks>
    Private intCurrentProcess As Integer = 0

    ''' <summary>
    ''' セットアッププロセスが動作中かを示す
    ''' </summary>
    ''' <remarks></remarks>
    Private blnProcessing As Boolean = False

    ''' <summary>
    ''' セットアップ中の再起動発生による中断を示す
    ''' </summary>
    ''' <remarks></remarks>
    Private blnRebootStop As Boolean = False

    ''' <summary>
    ''' エラー時のエラーメッセージを保持する変数
    ''' </summary>
    ''' <remarks></remarks>
    Private strSetupErrMessage As String = ""

    ''' <summary>
    ''' エラー時のエラーナンバーを保持する変数
    ''' </summary>
    ''' <remarks></remarks>
    Private strSetupErrNumber As String = "0"

    ''' <summary>
    ''' タグのため特に意味を持たない変数
    ''' </summary>
    ''' <remarks></remarks>
    Private lvwDummy As New ListView

    ''' <summary>
    ''' PC構成チェック判定に必要なコンポーネント一覧を保持するハッシュテーブル
    ''' </summary>
    ''' <remarks></remarks>
    Private hasComponentList As New Hashtable

    ''' <summary>
    ''' Step3の処理結果が格納される
    ''' </summary>
    ''' <remarks></remarks>
    Private strStep3_Result As String = "Wait"

    ''' <summary>
    ''' Step4の処理結果が格納される
    ''' </summary>
    ''' <remarks></remarks>
    Private strStep4_Result As String = "Wait"

    ''' <summary>
    ''' Step5の処理結果が格納される
    ''' </summary>
    ''' <remarks></remarks>
    Private strStep5_Result As String = "Wait"

    ''' <summary>
    ''' NET3.5参照設定の表示・非表示を管理する変数
    ''' </summary>
    ''' <remarks></remarks>
    Private blnShow_net35 As Boolean = False

    ''' <summary>
    ''' cmbInstanceのコントロール配列番号（[0]から始まる）
    ''' </summary>
    ''' <remarks></remarks>
    Private intSelectCmbInstanceNo As Integer = 0

    ''' <summary>
    ''' 選択可能なインスタンス一覧を格納する変数
    ''' </summary>
    ''' <remarks></remarks>
    Private lstSelectableInstanceList As New List(Of String)

    ''' <summary>
    ''' バージョンアップモードか否か
    ''' </summary>
    ''' <remarks></remarks>
    Private blnVersionUp As Boolean = False

    ''' <summary>
    ''' 自動インストール時のインストールパス
    ''' </summary>
    ''' <remarks></remarks>
    Private strAutoInstalledPath As String = ""

    ''' <summary>
    ''' インストールパスがとれないエラー発生時にそのエラー番号を保持する
    ''' </summary>
    ''' <remarks></remarks>
    Private intAutoInstalledPathErrNumber As Integer = 0

    ''' <summary>
    ''' Bagシステムを使用するプロダクトのカスタムdll一覧を保持する変数
    ''' </summary>
    ''' <remarks>Key:フォルダ名\dll名, Value:CustomDllInfo構造体</remarks>
    Private dictCustomDllList As New Dictionary(Of String, CustomDllInfo)

    ''' <summary>
    ''' フレームワークのバージョン番号保持する変数
    ''' </summary>
    ''' <remarks></remarks>
    Private strFrameWorkVersion As String = ""

    ''' <summary>
    ''' エラーログ保持フラグ
    ''' </summary>
    ''' <remarks>エラー発生時にエラーログの作成・更新を終了するためのフラグ</remarks>
    Private blnErrorLogOutput As Boolean = False

    ''' <summary>
    ''' インストール画面にてRadioButton(rgbAutoInstall)が選択されている時のインストールパス
    ''' </summary>
    ''' <remarks></remarks>
    Private strInstallPath As String = ""

    ''' <summary>
    ''' アンインストール時のダイアログに表示するバージョン情報
    ''' </summary>
    ''' <remarks></remarks>
    Private strDisplayVersion As String = ""

    ''' <summary>
    ''' インスタンスがすでにインストールされているか否かを判別するフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private blnSqlServerInstanceInstalled As Boolean = False

#End Region

    ''' <summary>
    ''' Field initializers run before this body, ahead of InitializeComponent. The one for strSysDr
    ''' reads the SystemDrive variable and takes its first character, so construction stops there if
    ''' that variable is missing or empty. Control fields are Nothing until InitializeComponent has
    ''' run, so nothing may use them earlier.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call. During finalization it is False, and
        ' managed objects must not be touched. components may be Nothing, so it is checked before
        ' use.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call always runs, whatever the value of disposing, so the Form still releases
        ' its window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

End Class
