' Builds the setup wizard's main form when it loads, using Setting.xml as the single source of
' configuration. It first checks that the listed files are present; if any are missing it shows
' them in frmFileCheck and ends the process. Otherwise it loads the custom DLLs into
' dictCustomDllList and styles the title, icon, buttons and six step panels from docSettingXml and
' the step nodes. It then compares the installed product version with the MSI's version, which
' decides between a new install, an upgrade (blnVersionUp) and exit, and configures SQL instance
' selection from that result. Order matters: CreateVariableList must run before any
' ReplaceVariable call, dictCustomDllList must be filled before the SQL auto-instance lookup, and
' blnVersionUp must be set before the SQL section reads it.
Imports System.IO
Imports System.Xml
Imports System.Reflection

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " メインPartのフォームイベント群 "
    ''' <summary>
    ''' All setup work sits in one Try block. Any exception, such as a missing required XML node or
    ''' attribute, a number that cannot be parsed, or a duplicate dictionary key, goes to the Catch
    ''' block, which shows an error form and closes the main form.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

#Region " 宣言部 "
        ' Declared before the Try block so that the Finally block can close and dispose it on
        ' every path that reaches Finally.
        Dim frmWait As New frmWaitMessage '処理待ちメッセージ（WaitMessage）のフォーム
#End Region

        Try
            'CommandDisplayTrueファイルが存在しない場合、コマンド画面を非表示にする
            If Not File.Exists(Application.StartupPath & "\" & "CommandDisplayTrue") Then clsPs.CommandDisplayHide()

            'ディレクトリとファイルの設定をセット
            clsPath.SetDirectory(Application.StartupPath)
            ' Both path setups must run before anything below reads clsFile or clsDirectory. The
            ' Setting.xml existence test right after this depends on them.
            clsPath.SetFile()

            'Setting.xmlファイルの存在チェック
            If Not File.Exists(clsFile.Setting_Xml) Then
                ' The warning is shown while the form is still in Load, before the wait form
                ' exists.
                clsFm.MessageShowWarning("Setting.Xmlファイルが展開先一時フォルダに存在しません。", "警告")
                ' Environment.Exit ends the process at once with code 0, so control never returns
                ' to this method.
                Environment.Exit(0)
            End If
            'XMLファイル内容の読み込み
            docSettingXml.Load(clsFile.Setting_Xml)

            'フォームを隠す
            Me.Hide()
            ' The main form stays hidden while the wait form is shown, owned by the main form, for
            ' the rest of the setup work.
            frmWait.lblMessage.Text = "セットアップツールの表示画面を構成しています。しばらくお待ちください..."
            frmWait.TopMost = True
            frmWait.Show(Me)
            ' Load keeps the UI thread busy until it finishes, so the wait form is repainted here
            ' explicitly; without this it could appear blank.
            frmWait.Refresh()

            'ファイル存在チェック用のデータテーブルを作成
            Dim dt_FileCheck As New DataTable
            ' The table holds two untyped string columns. frmFileCheck receives it as the list of
            ' files that were not found.
            dt_FileCheck.Columns.Add("FileName")
            dt_FileCheck.Columns.Add("FilePath")

            '必須ファイル一覧があればループ処理
            Dim NoAppFileList As XmlNodeList = docSettingXml.SelectNodes("Root/FileCheckList/File")
            ' Each FileCheckList/File entry is a path relative to App_Directory; for example
            ' "sub\a.dat" is checked as App_Directory & "\sub\a.dat". When the list is empty or
            ' every file exists, the table stays empty and the check passes.
            For Each NoAppFileItem As XmlNode In NoAppFileList
                Dim strFilePath As String = clsDirectory.App_Directory & "\" & NoAppFileItem.InnerText
                'ファイルが存在しない場合
                If Not File.Exists(strFilePath) Then
                    Dim NewRow As DataRow
                    NewRow = dt_FileCheck.NewRow
                    NewRow("FileName") = NoAppFileItem.InnerText
                    ' The full path is kept next to the configured name so that the dialog can
                    ' show both.
                    NewRow("FilePath") = strFilePath
                    dt_FileCheck.Rows.Add(NewRow)
                End If
            Next

            'データテーブルの行数が０値より大きい場合
            If dt_FileCheck.Rows.Count > 0 Then
                'ファイルが不足している場合は警告フォームへ
                Dim frm As New frmFileCheck
                ' The dialog also receives the settings document so that it can read its own
                ' configuration.
                frm.dt_FileCheckList = dt_FileCheck
                frm.docSettingXml = docSettingXml
                frm.ShowDialog()
                ' After the modal dialog closes, the process ends whatever the user did in it.
                ' Setup never continues with missing files.
                frm.Dispose()
                'フォームを閉じる
                Environment.Exit(0)
            End If

            '2.0バージョンか4.0バージョンかを指定
            strFrameWorkVersion = "2.0"
            ' The framework version comes only from the executable's file name. Any "4.0" in the
            ' name without its extension, as in "Setup_4.0.exe", gives "4.0"; every other name
            ' keeps "2.0".
            If Path.GetFileNameWithoutExtension(Application.ExecutablePath).IndexOf("4.0") > -1 Then
                strFrameWorkVersion = "4.0"
            End If

#Region " ステップパネルの各種表示設定 "

            'コンフィグからタイトル部分の背景色情報の値を取得し背景色を設定
            Dim objTitleBackColorNode As XmlNode = docSettingXml.SelectSingleNode("Root/Interface/TitleBackColor")
            If objTitleBackColorNode IsNot Nothing Then
                ' Color.FromName takes a known color name such as "Navy". It does not throw on an
                ' unknown name.
                pnlTitle.BackColor = Color.FromName(objTitleBackColorNode.InnerText)
            End If

            'コンフィグからステップ情報を取得
            XmlNode_Step1 = docSettingXml.SelectSingleNode("Root/Interface/StepPanel/Step[@Number='1']")
            ' SelectSingleNode returns Nothing when a step number is absent. The first Attributes
            ' access on that step below then throws, and the whole load ends in the Catch block.
            XmlNode_Step2 = docSettingXml.SelectSingleNode("Root/Interface/StepPanel/Step[@Number='2']")
            XmlNode_Step3 = docSettingXml.SelectSingleNode("Root/Interface/StepPanel/Step[@Number='3']")
            XmlNode_Step4 = docSettingXml.SelectSingleNode("Root/Interface/StepPanel/Step[@Number='4']")
            XmlNode_Step5 = docSettingXml.SelectSingleNode("Root/Interface/StepPanel/Step[@Number='5']")
            XmlNode_Step6 = docSettingXml.SelectSingleNode("Root/Interface/StepPanel/Step[@Number='6']")

            '製品名を取得（サービス名、レジストリ登録名チェックに使用）
            strProduct_Name = docSettingXml.SelectSingleNode("Root/Interface/ProductName").InnerText

            'クラスター用を想定
            strSQLServerInstanceName = docSettingXml.SelectSingleNode("Root/SQLserver/InstanceName").InnerText

            '著作権表示情報
            If docSettingXml.SelectSingleNode("Root/Interface/Copyright") IsNot Nothing Then
                lblCopyright.Text = docSettingXml.SelectSingleNode("Root/Interface/Copyright").InnerText
            End If

            'バージョンアップ用の変数の一覧を作成（"Setting.xml"ファイル内）
            CreateVariableList()

            '追加用DLLの一覧内容から辞書にDLLの定義を登録
            Dim objListCustomDll As XmlNodeList = docSettingXml.SelectNodes("Root/CustomDll/Item")
            ' Each CustomDll/Item must carry Name and ClassName attributes. An item whose DLL is
            ' not present in App_Directory is skipped silently, so a later lookup by its ClassName
            ' will not find it.
            For Each objNodeCustomDllItem As XmlNode In objListCustomDll
                Dim strDllName As String = objNodeCustomDllItem.Attributes("Name").Value
                Dim strDllPath As String = clsDirectory.App_Directory & "\" & strDllName & ".dll"
                ' The file test uses the full path, but Assembly.Load below resolves the assembly
                ' by name through the runtime's normal probing, not from strDllPath.
                If File.Exists(strDllPath) Then
                    '実行時にフォルダ直下のdllファイルをロードする
                    'MakeSFXをする際、ビルド後のイベントに設定を追加 COPY /Y "$(TargetPath)" "$(ProjectDir)" 
                    Dim objDllAsm As Assembly = Assembly.Load(strDllName.Replace(".dll", ""))
                    Dim strClassName As String = objNodeCustomDllItem.Attributes("ClassName").Value
                    Dim objCustomDllInfo As CustomDllInfo
                    objCustomDllInfo.Name = strDllName
                    objCustomDllInfo.ClassName = strClassName
                    objCustomDllInfo.Asm = objDllAsm
                    ' The dictionary is keyed by ClassName. Two items with the same ClassName make
                    ' Add throw, which fails the whole load through the Catch block.
                    dictCustomDllList.Add(strClassName, objCustomDllInfo)
                End If
            Next

#End Region

            '展開先一時フォルダパスの存在チェック
            If Not Directory.Exists(clsDirectory.Temp_Directory) Then
                'ディレクトリがない場合、作成する
                Call Directory.CreateDirectory(clsDirectory.Temp_Directory)
            End If

            Me.MaximizeBox = False
            ' The form is kept on top only while its panels are configured; TopMost is cleared
            ' again once the step panels are set up.
            Me.TopMost = True

#Region "フォーム初期設定情報"

            'バージョン情報欄を初期化
            lblVersionNumber.Text = " "

            'アイコンの設定
            Dim strlblMainIco As String = clsDirectory.App_Directory & "\" & "Main.ico"
            ' The window icon must be readable from App_Directory; if the file cannot be loaded,
            ' the constructor throws and the load fails.
            Dim icoMainIco As New System.Drawing.Icon(strlblMainIco)
            Me.Icon = icoMainIco

#Region " タイトルのアイコンとテキストを設定する "
            ' There are two title modes. When pcbIconFile is configured, pcbIconSize and
            ' pcbIconLocation are required too and the text title label is hidden. Otherwise the
            ' default image is used and the label stays visible.
            If docSettingXml.SelectSingleNode("Root/Interface/pcbIconFile") IsNot Nothing Then
                '画像モードでタイトルアイコンを設定する
                Dim strImageFilePath As String = Path.Combine(clsDirectory.App_Directory, docSettingXml.SelectSingleNode("Root/Interface/pcbIconFile").InnerText)
                pcbIcon.Image = Image.FromFile(strImageFilePath)
                ' The size is written as "width,height", for example "48, 32", which gives 48 by
                ' 32; Trim allows spaces after the comma. A value with no comma throws on the
                ' second index.
                Dim strArrayPcbIconSize() As String = docSettingXml.SelectSingleNode("Root/Interface/pcbIconSize").InnerText.Split(",")
                Dim intPcbIconSizeWidth As Integer = Integer.Parse(strArrayPcbIconSize(0).Trim)
                Dim intPcbIconSizeHeight As Integer = Integer.Parse(strArrayPcbIconSize(1).Trim)
                pcbIcon.Size = New Size(intPcbIconSizeWidth, intPcbIconSizeHeight)
                ' The location uses the same "left,top" format as the size.
                Dim strArrayPcbIconLocation() As String = docSettingXml.SelectSingleNode("Root/Interface/pcbIconLocation").InnerText.Split(",")
                Dim intPcbIconLocationLeft As Integer = Integer.Parse(strArrayPcbIconLocation(0).Trim)
                Dim intPcbIconLocationTop As Integer = Integer.Parse(strArrayPcbIconLocation(1).Trim)
                pcbIcon.Location = New Point(intPcbIconLocationLeft, intPcbIconLocationTop)
                ' The image is stretched to the configured size rather than drawn at its own size.
                pcbIcon.SizeMode = PictureBoxSizeMode.StretchImage
                'タイトルロゴラベルを非表示
                lblTopTitle.Visible = False
            Else
                Try
                    ' If the default image cannot be loaded, the error is swallowed and only the
                    ' label is moved into the space the image would have used.
                    pcbIcon.Image = Image.FromFile(clsFile.Main_ico)
                Catch
                    'タイトルロゴラベルを移動
                    lblTopTitle.Location = New Point(18, 17)
                End Try
            End If
#End Region

            ' LogoVisible is required. Boolean.Parse accepts "True" or "False" in any letter case
            ' and throws on any other text.
            pcbLogo.Visible = Boolean.Parse(docSettingXml.SelectSingleNode("Root/Interface/LogoVisible").InnerText)

#Region " ボタン処理　ButtonColorの設定が存在する場合の処理群 "

            '【ボタンの色】ボタン関連の色設定がコンフィグに存在するかを調査
            If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor") IsNot Nothing Then

                '【ボタンの色】ボタンの背景色の設定がコンフィグに存在する場合
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor") IsNot Nothing Then
                    'コンフィグファイルからボタンの背景色をセット
                    Dim strButtonBackColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").Attributes("Type").Value
                    ' Each of the five ButtonColor children is optional on its own. Its Type
                    ' attribute and text are turned into a Color by clsPs.SetColor. A missing
                    ' child leaves the buttons' designer value unchanged.
                    Dim strButtonBackColorValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/BackColor").InnerText
                    ' The color is resolved once and applied to all six wizard buttons, so they
                    ' always share the same setting.
                    Dim objButtonBackColor As Color = clsPs.SetColor(strButtonBackColorType, strButtonBackColorValue)
                    Me.cmdOutputLog.BackColor = objButtonBackColor
                    Me.cmdPrevious.BackColor = objButtonBackColor
                    Me.cmdNext.BackColor = objButtonBackColor
                    Me.cmdCancel.BackColor = objButtonBackColor
                    Me.cmdStartComponent.BackColor = objButtonBackColor
                    Me.cmdStart.BackColor = objButtonBackColor
                End If

                '【ボタンの色】ボタンのマウスカーソルが離れた状態の背景色の設定がコンフィグに存在する場合
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor") IsNot Nothing Then
                    'コンフィグファイルからボタンの背景色をセット
                    Dim strButtonBackColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").Attributes("Type").Value
                    ' This block and the three after it follow the same pattern for the custom
                    ' hover properties, each driven by its own XML element.
                    Dim strButtonBackColorValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveBackColor").InnerText
                    Dim objButtonBackColor As Color = clsPs.SetColor(strButtonBackColorType, strButtonBackColorValue)
                    Me.cmdOutputLog.OnMouseLeaveBackColor = objButtonBackColor
                    Me.cmdPrevious.OnMouseLeaveBackColor = objButtonBackColor
                    Me.cmdNext.OnMouseLeaveBackColor = objButtonBackColor
                    Me.cmdCancel.OnMouseLeaveBackColor = objButtonBackColor
                    Me.cmdStartComponent.OnMouseLeaveBackColor = objButtonBackColor
                    Me.cmdStart.OnMouseLeaveBackColor = objButtonBackColor
                End If

                '【ボタンの色】ボタンのマウスカーソルが離れた状態の文字色の設定がコンフィグに存在する場合
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor") IsNot Nothing Then
                    'コンフィグファイルからボタンの文字色をセット
                    Dim strButtonForeColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").Attributes("Type").Value
                    Dim strButtonForeColorValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseLeaveForeColor").InnerText
                    Dim objButtonForeColor As Color = clsPs.SetColor(strButtonForeColorType, strButtonForeColorValue)
                    Me.cmdOutputLog.OnMouseLeaveForeColor = objButtonForeColor
                    Me.cmdPrevious.OnMouseLeaveForeColor = objButtonForeColor
                    Me.cmdNext.OnMouseLeaveForeColor = objButtonForeColor
                    Me.cmdCancel.OnMouseLeaveForeColor = objButtonForeColor
                    Me.cmdStartComponent.OnMouseLeaveForeColor = objButtonForeColor
                    Me.cmdStart.OnMouseLeaveForeColor = objButtonForeColor
                End If

                '【ボタンの色】ボタンのマウスカーソルが乗った状態の背景色の設定がコンフィグに存在する場合
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor") IsNot Nothing Then
                    'コンフィグファイルからボタンの背景色をセット
                    Dim strButtonBackColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").Attributes("Type").Value
                    Dim strButtonBackColorValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnBackColor").InnerText
                    Dim objButtonBackColor As Color = clsPs.SetColor(strButtonBackColorType, strButtonBackColorValue)
                    Me.cmdOutputLog.OnMouseOnBackColor = objButtonBackColor
                    Me.cmdPrevious.OnMouseOnBackColor = objButtonBackColor
                    Me.cmdNext.OnMouseOnBackColor = objButtonBackColor
                    Me.cmdCancel.OnMouseOnBackColor = objButtonBackColor
                    Me.cmdStartComponent.OnMouseOnBackColor = objButtonBackColor
                    Me.cmdStart.OnMouseOnBackColor = objButtonBackColor
                End If

                '【ボタンの色】ボタンのマウスカーソルが乗った状態の文字色の設定がコンフィグに存在する場合
                If docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor") IsNot Nothing Then
                    'コンフィグファイルからボタンの文字色をセット
                    Dim strButtonForeColorType As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").Attributes("Type").Value
                    Dim strButtonForeColorValue As String = docSettingXml.SelectSingleNode("Root/Interface/ButtonColor/OnMouseOnForeColor").InnerText
                    Dim objButtonForeColor As Color = clsPs.SetColor(strButtonForeColorType, strButtonForeColorValue)
                    Me.cmdOutputLog.OnMouseOnForeColor = objButtonForeColor
                    Me.cmdPrevious.OnMouseOnForeColor = objButtonForeColor
                    Me.cmdNext.OnMouseOnForeColor = objButtonForeColor
                    Me.cmdCancel.OnMouseOnForeColor = objButtonForeColor
                    Me.cmdStartComponent.OnMouseOnForeColor = objButtonForeColor
                    Me.cmdStart.OnMouseOnForeColor = objButtonForeColor
                End If

            End If

#End Region

            'コンフィグファイルからタイトルテキストのフォントサイズをセット
            If docSettingXml.SelectSingleNode("Root/Interface/TopTitleFontSize") IsNot Nothing Then
                ' The size is a whole number of points, and the font family is always MS UI
                ' Gothic. A non-numeric value throws.
                Dim intTopTitleFontSize As Integer = Integer.Parse(docSettingXml.SelectSingleNode("Root/Interface/TopTitleFontSize").InnerText)
                ' A new Font object replaces the label's font, so only its size changes and no
                ' style from the designer is kept.
                lblTopTitle.Font = New System.Drawing.Font("MS UI Gothic", intTopTitleFontSize)
            End If

            'コンフィグファイルの情報からコピーライト表示情報をセット
            If docSettingXml.SelectSingleNode("Root/Interface/CopyrightText") IsNot Nothing Then
                lblCopyright.Text = docSettingXml.SelectSingleNode("Root/Interface/CopyrightText").InnerText
            End If

#Region " タイトルの表示を設定する "

            'ウィンドウのタイトルバーを設定する
            Me.Text = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Interface/TitleBar").InnerText, dictVariableList) & " [" & Path.GetFileNameWithoutExtension(Application.ExecutablePath).Replace("_", "") & "]"

            'TopTitleに値をセットする
            lblTopTitle.Text = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Interface/TopTitle").InnerText, dictVariableList)

#End Region

            'OSのバージョン判定処理
            clsPs.GetOSVersionName()

#End Region

#Region "　画面内のステップ・パネル群に名称・コメント文・コントロール配置を登録"

            'ステップ１のメニュー名称、ステップ１のタイトル名称を設定
            lblStep1Menu.Text = XmlNode_Step1.Attributes("Name").Value
            ' Each step node needs a Name attribute; it is used both as the menu entry and as the
            ' panel title.
            lblStep2Menu.Text = XmlNode_Step2.Attributes("Name").Value
            lblStep3Menu.Text = XmlNode_Step3.Attributes("Name").Value
            lblStep4Menu.Text = XmlNode_Step4.Attributes("Name").Value
            lblStep5Menu.Text = XmlNode_Step5.Attributes("Name").Value
            lblStep6Menu.Text = XmlNode_Step6.Attributes("Name").Value

            'ステップ１のパネル色を設定
            Dim objStep1BackColor As Color = Color.FromName(XmlNode_Step1.Attributes("BackColor").Value)
            ' Only Step 1's panel is docked and colored here, and its menu label is highlighted,
            ' so the wizard opens on the first step.
            Call clsPs.PanelControlDock(Me.pnlStep1, DockStyle.Fill, objStep1BackColor)
            'ステップメニューの選択色を設定する
            clsPs.SelectLabel(lblStep1Menu, 11)
            lblStep1Title.Text = XmlNode_Step1.Attributes("Name").Value

            'ステップ１のコメント情報が存在する場合
            For Each objChildXmlNode As XmlNode In XmlNode_Step1.ChildNodes
                ' ChildNodes also yields text and comment nodes, but their LocalName never equals
                ' an element name, so only real Description elements match. If there are several,
                ' the last one wins.
                If objChildXmlNode.LocalName = "Description" Then
                    lblStep1Description.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If
            Next

            'ファイル配置先フォルダ用ダイアログにパス登録する論理ドライブの設定
            Dim arrlogicalDrives As New List(Of String)
            Dim strAllDrive As String() = (Directory.GetLogicalDrives())
            For Each strDrive As String In strAllDrive
                Dim di As DriveInfo = New DriveInfo(strDrive)
                If di.DriveType = DriveType.Fixed Then
                    arrlogicalDrives.Add(strDrive)
                End If
            Next

            ' All Step 2 children are handled in one pass in document order. Later elements can
            ' override earlier ones: SQLFileDescription can resize the SQL path group after
            ' SQLSetupPathDescription has set its text and visibility.
            lblStep2Title.Text = XmlNode_Step2.Attributes("Name").Value

            '新規インストール用のインストール先指定パスを設定する
            For Each objChildXmlNode As XmlNode In XmlNode_Step2.ChildNodes
                'ステップ２のコメント情報が存在する場合
                If objChildXmlNode.LocalName = "Description" Then
                    lblStep2Description.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If

                'ステップ２のインストール先が存在する場合の処理　MSIがベースインストーラーだった場合の対処
                If objChildXmlNode.LocalName = "AlreadyInstalledMessage" Then
                    lblAlreadyInstalled.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If
                'ステップ２のインストール先が存在する場合の処理　MSIがベースインストーラーだった場合の対処
                If objChildXmlNode.LocalName = "SetupPathDescription" Then
                    gpbSetupPath.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If
                'SQLセットアップパス指定の項目が存在する場合の処理
                If objChildXmlNode.LocalName = "SQLSetupPathDescription" Then
                    gpbSQLSetupPath.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                    ' This test is an exact, case-sensitive string compare, so "false" leaves the
                    ' group visible. The later Boolean.Parse of the same attribute ignores case.
                    If objChildXmlNode.Attributes("Visible").Value = "False" Then
                        gpbSQLSetupPath.Visible = False
                    End If
                End If

                '初期表示の既存インストール先を設定する
                If objChildXmlNode.LocalName = "DefaultSetupPath" Then
                    ' The x64 attribute is always read, so it must exist. It is replaced by the
                    ' x86 attribute only when GetArchitecture returns "x86"; any other value keeps
                    ' the x64 path.
                    Dim strAutoSetupPath As String = clsPs.ReplaceVariable(objChildXmlNode.Attributes("x64").Value, dictVariableList)
                    If clsPs.GetArchitecture = "x86" Then
                        strAutoSetupPath = clsPs.ReplaceVariable(objChildXmlNode.Attributes("x86").Value, dictVariableList)
                    End If
                    txtSetupPath.Text = strAutoSetupPath
                End If
                '初期表示の既存SQLインストール先を設定する
                If objChildXmlNode.LocalName = "DefaultSQLSetupPath" Then
                    ' The default SQL path is chosen by the same x64/x86 rule as the default
                    ' install path.
                    Dim strAutoSetupPath As String = clsPs.ReplaceVariable(objChildXmlNode.Attributes("x64").Value, dictVariableList)
                    If clsPs.GetArchitecture = "x86" Then
                        strAutoSetupPath = clsPs.ReplaceVariable(objChildXmlNode.Attributes("x86").Value, dictVariableList)
                    End If
                    txtSQLSetupPath.Text = strAutoSetupPath
                End If

                'コンフィグからライセンス情報を設定
                If objChildXmlNode.LocalName = "License" Then
                    'タイトル
                    gpbLicense.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                    ' The group is made visible first; the "Nothing" type then hides it again.
                    gpbLicense.Visible = True
                    'ライセンス種別情報に応じて設定を変更
                    If objChildXmlNode.Attributes("Type").Value = "Nothing" Then
                        'ライセンス設定なし
                        gpbLicense.Visible = False
                        ' strLicenseMode ends up as "Nothing", "Code" or "File". Any Type other
                        ' than the first two, including an unexpected value, counts as "File".
                        strLicenseMode = "Nothing"
                    ElseIf objChildXmlNode.Attributes("Type").Value = "Code" Then
                        'Code設定　このモードでは格納するコードの設定がコーディングベースになる
                        cmdSelectLicensePath.Visible = False
                        strLicenseMode = "Code"
                    Else
                        'これは１つのXMLに複数の情報が存在する。
                        'このためライセンスファイルが存在するならば実施
                        strLicenseMode = "File"
                    End If
                End If

                ' Unlike the other descriptions, this text is used as it is, without variable
                ' substitution.
                If objChildXmlNode.LocalName = "SQLFileDescription" Then
                    '（SQLファイル解説欄）
                    lblSQLFileDescription.Text = objChildXmlNode.InnerText
                    If objChildXmlNode.Attributes("Visible").Value = "False" Then
                        'SQL関連設定の非表示処理
                        pnlグループ2.Visible = False
                    Else
                        ' When shown, the SQL path group is set to 621 by 170 and the
                        ' already-installed label is moved to (26, 336) to fit.
                        pnlグループ2.Visible = True
                        gpbSQLSetupPath.Size = New Size(621, 170)
                        lblAlreadyInstalled.Location = New Point(26, 336)
                    End If
                End If

            Next

            'ステップ3のタイトル名称を設定
            lblStep3Title.Text = XmlNode_Step3.Attributes("Name").Value
            'ステップ3のコメント情報が存在する場合
            For Each objChildXmlNode As XmlNode In XmlNode_Step3.ChildNodes
                If objChildXmlNode.LocalName = "Description" Then
                    ' Steps 3 to 5 take only a Description child from their nodes, with the same
                    ' last-wins rule as Step 1.
                    lblStep3Description.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If
            Next

            'ステップ4のタイトル名称を設定
            lblStep4Title.Text = XmlNode_Step4.Attributes("Name").Value
            'ステップ4のコメント情報が存在する場合
            For Each objChildXmlNode As XmlNode In XmlNode_Step4.ChildNodes
                If objChildXmlNode.LocalName = "Description" Then
                    lblStep4Description.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If
            Next

            'ステップ5のタイトル名称を設定
            lblStep5Title.Text = XmlNode_Step5.Attributes("Name").Value
            'ステップ5のコメント情報が存在する場合
            For Each objChildXmlNode As XmlNode In XmlNode_Step5.ChildNodes
                If objChildXmlNode.LocalName = "Description" Then
                    lblStep5Description.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If
            Next

            'ステップ5のListView初期化
            Call SetListViewStep5()

            'ステップ6のタイトル名称を設定
            lblStep6Title.Text = XmlNode_Step6.Attributes("Name").Value
            ' Step 6 has no Description; it reads only the success and end messages, and each
            ' keeps its designer text when absent.
            For Each objChildXmlNode As XmlNode In XmlNode_Step6.ChildNodes
                '成功時メッセージ情報が存在する場合
                If objChildXmlNode.LocalName = "SuccessMessage" Then
                    lblStep6SuccessMessage.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If
                '終了時メッセージ情報が存在する場合
                If objChildXmlNode.LocalName = "EndMessage" Then
                    lblStep6EndMessage.Text = clsPs.ReplaceVariable(objChildXmlNode.InnerText, dictVariableList)
                End If
            Next

            'Previouseボタンを押せないようにする
            cmdPrevious.Enabled = False

            'フォームの最前面設定を一旦解除する
            Me.TopMost = False

#End Region

            'nextボタンにフォーカスを当てる
            Me.cmdNext.Focus()

#Region "特別処理　タイトル・バージョンチェック・バージョンアップ扱いのチェック"

            'バージョン情報の読み込み
            Dim strProductDisplayName As String = docSettingXml.SelectSingleNode("Root/Registry/DisplayName").InnerText
            ' These strings start empty; the empty test on strUninstallString below depends on
            ' this starting value when nothing is written to it.
            Dim strUninstallString As String = ""
            Dim strProductDisplayVersion As String = ""
            Dim strAsmVersion As String
            ' strDisplayVersionState is set only in the upgrade branch and holds "Equal", "Old" or
            ' "New".
            Dim strDisplayVersionState As String
            ' And evaluates every operand, left to right, so InstallFileCheck runs even when the
            ' product is not found. The empty test reads strUninstallString only after
            ' CheckProductInstalled has returned. The upgrade branch is taken only when all three
            ' are true; otherwise this is treated as a new install.
            If clsPs.CheckProductInstalled(strProductDisplayName, strUninstallString, strProductDisplayVersion) And Not strUninstallString = "" And InstallFileCheck(strProductDisplayName) Then
                Dim strSetupProductName As String
                '#2018_01_25・製品コード・バージョンの読み先を修正--------
                Dim objProductMsiNode As XmlNode = docSettingXml.SelectSingleNode("Root/Interface/StepPanel/Step[@Number='5']/ListView/Item[@Type='ProductMsi']")
                ' The MSI to install is the Step 5 ListView item of Type ProductMsi. Its File
                ' attribute names a file in App_Directory, and its version is read from the
                ' package itself.
                strSetupProductName = objProductMsiNode.Attributes("File").Value
                Dim strSetupProductPath As String = clsDirectory.App_Directory & "\" & strSetupProductName
                strAsmVersion = clsPs.GetMSIVersion(strSetupProductPath)
                ' The installed side is the registry's DisplayVersion. The label reads, for example,
                ' "Version ： 1.2.3 ⇒ 1.3.0".
                lblVersionNumber.Text = "Version ： " & strProductDisplayVersion & " ⇒ " & strAsmVersion
                lblVersionNumber.Visible = True
                ' The installed version is kept in strDisplayVersion for use beyond this method.
                strDisplayVersion = strProductDisplayVersion

                'バージョンUP時にも対応させる処理
                Dim arrMsiFileVersion() As String = strAsmVersion.Split(".")
                ' Each version must have at least three dot-separated numeric parts; otherwise
                ' Split or Integer.Parse throws and the load fails. A fourth part is read by
                ' neither side.
                Dim intMsiFileVersion_Major As Integer = Integer.Parse(arrMsiFileVersion(0))
                Dim intMsiFileVersion_Minor As Integer = Integer.Parse(arrMsiFileVersion(1))
                Dim intMsiFileVersion_Build As Integer = Integer.Parse(arrMsiFileVersion(2))
                Dim arrDisplayVersion() As String = strProductDisplayVersion.Split(".")
                Dim intDisplayVersion_Major As Integer = Integer.Parse(arrDisplayVersion(0))
                Dim intDisplayVersion_Minor As Integer = Integer.Parse(arrDisplayVersion(1))
                Dim intDisplayVersion_Build As Integer = Integer.Parse(arrDisplayVersion(2))
                ' The parts are compared in order: major, then minor, then build. For example, MSI
                ' 1.3.0 against installed 1.2.9 gives "New" at the minor part, and MSI 1.9.9
                ' against installed 2.0.0 gives "Old" at the major part. "Equal" stays only when
                ' all three parts match.
                strDisplayVersionState = "Equal"
                If intMsiFileVersion_Major < intDisplayVersion_Major Then
                    strDisplayVersionState = "Old"
                ElseIf intMsiFileVersion_Major > intDisplayVersion_Major Then
                    strDisplayVersionState = "New"
                ElseIf intMsiFileVersion_Minor < intDisplayVersion_Minor Then
                    strDisplayVersionState = "Old"
                ElseIf intMsiFileVersion_Minor > intDisplayVersion_Minor Then
                    strDisplayVersionState = "New"
                ElseIf intMsiFileVersion_Build < intDisplayVersion_Build Then
                    strDisplayVersionState = "Old"
                ElseIf intMsiFileVersion_Build > intDisplayVersion_Build Then
                    strDisplayVersionState = "New"
                End If

                ' Application.Exit closes the open forms and then returns. The rest of this method
                ' still runs, and the Finally block sees the closed form.
                If strAsmVersion = "" And strProductDisplayVersion = "" Then
                    clsFm.MessageShowWarning("インストール環境、MSIのバージョンがともに特定できないため起動できません。", "警告")
                    Application.Exit()
                ElseIf strAsmVersion = "" And Not strProductDisplayVersion = "" Then
                    clsFm.MessageShowWarning("MSIのバージョンが特定できないため起動できません。", "警告")
                    Application.Exit()
                ElseIf Not strAsmVersion = "" And strProductDisplayVersion = "" Then
                    clsFm.MessageShowWarning("インストール環境のバージョンが特定できないため起動できません。", "警告")
                    Application.Exit()
                ElseIf strDisplayVersionState = "Equal" Then
                    ' When the same version is already applied, the window is minimized before the
                    ' information message and exit.
                    Me.WindowState = FormWindowState.Minimized
                    clsFm.MessageShowInfo("既に同一のバージョンは適用済みです。セットアップツールを終了します。", "適用済")
                    Application.Exit()
                ElseIf strDisplayVersionState = "Old" Then
                    clsFm.MessageShowWarning("古いバージョンのセットアップEXEは、起動できません。", "警告")
                    Application.Exit()
                ElseIf strDisplayVersionState = "New" Then
                    'バージョンUPセットアップであることの設定
                    blnVersionUp = True
                    ' Only a newer MSI sets blnVersionUp. The SQL section and the install path
                    ' below both switch to upgrade behavior from this flag.
                    Me.WindowState = FormWindowState.Normal
                End If
            Else
                'バージョンは、MSIファイルから取得する方法に訂正（201号対応）　→Setup＿41では既存のコードだったため他に移動
                Dim objProductMsiNode As XmlNode = docSettingXml.SelectSingleNode("Root/Interface/StepPanel/Step[@Number='5']/ListView/Item[@Type='ProductMsi']")
                Dim strFilename As String = objProductMsiNode.Attributes("File").Value
                Dim strFilePath As String = clsDirectory.App_Directory & "\" & strFilename
                ' For a new install there is no installed version to compare with, so only the
                ' MSI's version is displayed.
                Dim strMSIVersion As String = clsPs.GetMSIVersion(strFilePath)

                '#2018_01_25・製品コード・バージョンの読み先を修正--------
                lblVersionNumber.Text = "Version ： " & strMSIVersion
                lblVersionNumber.Visible = True
            End If

#End Region

#Region "特別処理　レジストリチェック・サービスチェック"

            '既存インストールがある場合グレーアウト
            Dim blnSQLPath As Boolean = Boolean.Parse(XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("Visible").Value)
            ' Step 2 must contain SQLSetupPathDescription with a Visible attribute, or this Parse
            ' throws. When it is "False", the whole SQL instance and service setup below is
            ' skipped.
            If blnSQLPath Then

                ' SQLTargetOS is a semicolon-separated list such as "A;B". The OS name must equal
                ' one entry exactly; there is no trimming or case folding.
                Dim arrSetupOS() As String = XmlNode_Step2.SelectSingleNode("SQLTargetOS").InnerText.Split(";")
                Dim blnOsCheck As Boolean = False
                For Each strThisOs As String In arrSetupOS
                    If clsGlobal.MyOsVersionName = strThisOs Then
                        blnOsCheck = True
                        Exit For
                    End If
                Next

                Dim strInstanceType As String = XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("SelectableInstance").Value
                Dim strNewType As String = XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("NewSetupInstance").Value
                Dim strUpType As String = XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("VersionUpInstance").Value
                Dim strAutoClass As String = ""
                ' ClassName and MethodName are optional. Both must be non-empty for instance
                ' detection through a custom DLL to run.
                If Not XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("ClassName") Is Nothing Then
                    strAutoClass = XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("ClassName").Value
                End If
                Dim strAutoMethod As String = ""
                If Not XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("MethodName") Is Nothing Then
                    strAutoMethod = XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("MethodName").Value
                End If

                ' If NewSetupInstance is empty, every SelectableInstance entry is offered.
                ' Otherwise a new install offers only the matching entry and an upgrade offers all
                ' of them. For example, with "X;Y;Z" and NewSetupInstance "Y", a new install
                ' offers Y and an upgrade offers X, Y and Z.
                For Each strItem As String In strInstanceType.Split(";")
                    If Not strNewType = "" Then
                        If Not blnVersionUp Then
                            If strItem = strNewType Then
                                lstSelectableInstanceList.Add(strItem)
                            End If
                        Else
                            lstSelectableInstanceList.Add(strItem)
                        End If
                    Else
                        lstSelectableInstanceList.Add(strItem)
                    End If
                Next

                Dim strCategory As String = XmlNode_Step2.SelectSingleNode("SQLSetupPathDescription").Attributes("Category").Value
                ' On an OS not in the list, manual instance selection is forced and the automatic
                ' option is hidden, whatever Category says.
                If Not blnOsCheck Then
                    rgbSelectInstance.Checked = True
                    rgbAutoInstall.Visible = False
                Else
                    ' "Select" allows only manual selection and "Auto" allows only the automatic
                    ' option. Any other value preselects automatic but leaves both choices
                    ' available.
                    If strCategory = "Select" Then
                        rgbSelectInstance.Checked = True
                        rgbAutoInstall.Visible = False
                    ElseIf strCategory = "Auto" Then
                        rgbAutoInstall.Checked = True
                        rgbSelectInstance.Enabled = False
                    Else
                        rgbAutoInstall.Checked = True
                    End If
                End If

                ' On an upgrade the SQL path and instance controls are locked, and the instance is
                ' only preselected below.
                If blnVersionUp Then
                    'バージョンアップは、インスタンスに対する動作はないと見る
                    cmdSelectSQLSetupPath.Enabled = False
                    txtSQLSetupPath.Enabled = False
                    cmbInstance.Enabled = False

                    Dim strAutoInstalledInstance As String = ""
                    If Not strAutoClass = "" And Not strAutoMethod = "" Then
                        ' ClassName must be a key loaded earlier from CustomDll, or the dictionary
                        ' lookup throws. The type is created as "<DLL name>.<ClassName>", so the
                        ' namespace has to match the DLL's name.
                        Dim AsmClass As Assembly = dictCustomDllList(strAutoClass).Asm
                        Dim namespaceName As String = dictCustomDllList(strAutoClass).Name.Replace(".dll", "")
                        Dim obj As Object = AsmClass.CreateInstance(namespaceName & "." & strAutoClass)
                        Dim CallFunc As Reflection.MethodInfo = obj.GetType.GetMethod(strAutoMethod)
                        ' The configured method is called with the installed path as its only
                        ' argument. Its return value is the instance ID that the code looks for in
                        ' the combo list.
                        strAutoInstalledInstance = CStr(CallFunc.Invoke(obj, New Object() {strAutoInstalledPath}))
                    End If

                    ' Items are DataRowViews whose Id has the form "prefix$suffix"; only the part
                    ' after the first "$" is compared, so "HOST$INST1" compares as "INST1". Ids
                    ' without "$" are skipped.
                    If cmbInstance.Items.Count > 1 Then
                        Dim intSelectIndex As Integer = 0
                        For intCount As Integer = 0 To cmbInstance.Items.Count - 1
                            Dim drv As DataRowView = CType(cmbInstance.Items(intCount), DataRowView)
                            Dim strIdCode As String() = drv("Id").ToString.Split("$")
                            If strIdCode.Length > 1 Then
                                Dim strId As String = strIdCode(1)
                                If Not strAutoInstalledInstance = "" Then
                                    If strAutoInstalledInstance = strId Then
                                        intSelectIndex = intCount
                                        Exit For
                                    End If
                                Else
                                    ' Without a detected instance, the first item matching either
                                    ' NewSetupInstance or VersionUpInstance is chosen. Both are
                                    ' tested on each item before moving on.
                                    If strNewType = strId Then
                                        intSelectIndex = intCount
                                        Exit For
                                    ElseIf strUpType = strId Then
                                        intSelectIndex = intCount
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        ' Index 0 is both the starting value and a possible match. In either case
                        ' the combo keeps its current selection.
                        If Not intSelectIndex = 0 Then
                            cmbInstance.SelectedItem = cmbInstance.Items(intSelectIndex)
                        End If
                    End If
                End If

                'サービスが既に存在する場合はSQLセットアップパス指定欄を使用不能にする
                Dim strServiceName As String = clsPs.ReplaceVariable(docSettingXml.SelectSingleNode("Root/Service/ServiceName").InnerText, dictVariableList)
                ' If the product's service already exists, the whole SQL path group is disabled.
                ' This check runs for new installs as well as upgrades.
                If clsPs.CheckService(strServiceName) Then
                    gpbSQLSetupPath.Enabled = False
                End If
            End If

            'VersionUpインストールの場合、インストール先は既存のデータの場合があるため、隠蔽
            If blnVersionUp Then
                ' On an upgrade the install path is fixed to strAutoInstalledPath and cannot be
                ' edited or browsed.
                txtSetupPath.ReadOnly = True
                cmdSelectSetupPath.Enabled = False
                txtSetupPath.Text = strAutoInstalledPath
                'strAutoInstalledPathが未設定＝インストール判定ができなかった場合
                If strAutoInstalledPath = "" Then
                    ' An empty path is explained by intAutoInstalledPathErrNumber: 1, 2 and 3 each
                    ' have their own message, and any other value is reported as unknown. The
                    ' label appears only in this case.
                    If intAutoInstalledPathErrNumber = 1 Then
                        lblGetInstallPathErr.Text = "※レジストリが取得できませんでした。"
                    ElseIf intAutoInstalledPathErrNumber = 2 Then
                        lblGetInstallPathErr.Text = "※レジストリからインストールパスが特定できませんでした。" & vbCrLf & "（レジストリ取得できたが、指定したファイルが存在しない）"
                    ElseIf intAutoInstalledPathErrNumber = 3 Then
                        lblGetInstallPathErr.Text = "※インストール先のパスが確定できませんでした。" & vbCrLf & "（指定したファイルがすべて存在しない）"
                    Else
                        lblGetInstallPathErr.Text = "※インストール先取得エラー：不明"
                    End If
                    lblGetInstallPathErr.Visible = True
                End If
            End If

#End Region

        Catch ex As Exception
            ' The message form receives the method name as its location tag along with the
            ' exception, so that the failure can be traced.
            ShowMessageForm("画面構成の処理でエラーが発生しました。", "frmMain_Load", "Warning", ex)
            blnChanged = False
            ' Closing here makes the form disposed, which the Finally block checks before deciding
            ' whether to show it.
            Me.Close()
        Finally
            ' Reached on success and after Catch. The wait form is closed on both paths before the
            ' main form is shown, unless Application.Exit above has already closed it.
            frmWait.Close()
            ' The wait form is disposed on every path that reaches Finally; only the
            ' Environment.Exit paths skip it.
            frmWait.Dispose()
            '処理完了～フォームの表示
            If Not Me.IsDisposed Then
                ' The main form, hidden at the start, is shown only after every step above has
                ' finished.
                Me.Show()
            Else
                ' A closed form left minimized would still be shown once more by Mono after Load.
                Me.WindowState = FormWindowState.Normal
            End If
        End Try

    End Sub


#End Region

End Class
