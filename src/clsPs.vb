' Shared static helpers for a Windows Forms program, grouped around SQL Server connections,
' Shift_JIS text files, DataTable export, control styling, launching processes, archives, and
' inspecting installed software, services, roles and the Windows version. No method keeps state of
' its own. The one piece of shared state is clsGlobal.MyOsVersionName, together with
' clsGlobal.MyServicePackVersion. GetOSVersionName writes MyOsVersionName, and CmdFileProcessStart
' and AppFileProcessStart read it to decide whether to request elevation, so GetOSVersionName has
' to run before them. All three process launchers follow the same path: start the process, block
' until it exits, then take the first rule in an XmlNodeList whose Value attribute matches the
' exit code. That rule's Result and Message attributes decide success, reboot and the error text.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Text
Imports System.Xml
Imports System.Management
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Security.Principal
Imports WindowsInstaller
Imports ICSharpCode.SharpZipLib

Public Class clsPs

    ''' <summary>
    ''' Win32 ShowWindow entry point; CommandDisplayHide passes style 0, which hides a window
    ''' without ending its process.
    ''' </summary>
    <DllImport("USER32.DLL", EntryPoint:="ShowWindow")>
    Public Shared Function ShowWindow(ByVal handle As System.IntPtr, ByVal style As Integer) As Integer
    End Function

    ' OSバージョン用定数
    Const OSVERSIONINFOEX_SIZE As Short = 156
    ''' <summary>
    ''' Byte counts written into dwOSVersionInfoSize. GetOSVersionName first passes the extended
    ''' size and, if GetVersionEx returns zero, retries with this smaller basic size.
    ''' </summary>
    Const OSVERSIONINFO_SIZE As Short = 148

    ''' <summary>
    ''' Platform identifier values for dwPlatformId; GetOSVersionName takes the platform from
    ''' Environment.OSVersion.Platform rather than comparing with these.
    ''' </summary>
    Const VER_PLATFORM_WIN32s As Byte = 0
    Const VER_PLATFORM_WIN32_WINDOWS As Byte = 1
    Const VER_PLATFORM_WIN32_NT As Byte = 2

    ''' <summary>
    ''' Product type codes for wProductType. GetOSVersionName treats VER_NT_WORKSTATION as a client
    ''' edition and every other value, domain controller included, as a server edition.
    ''' </summary>
    Const VER_NT_WORKSTATION As Short = 1
    Const VER_NT_DOMAIN_CONTROLLER As Short = 2
    Const VER_NT_SERVER As Short = 3

    ''' <summary>
    ''' Suite mask bits, tested with a bitwise And against wSuiteMask, where a nonzero result means
    ''' the bit is set.
    ''' </summary>
    Const VER_SUITE_SMALLBUSINESS As Short = 1
    Const VER_SUITE_ENTERPRISE As Short = 2
    Const VER_SUITE_TERMINAL As Short = 16
    Const VER_SUITE_DATACENTER As Short = 128
    Const VER_SUITE_SINGLEUSERTS As Short = 256
    Const VER_SUITE_PERSONAL As Short = 512
    Const VER_SUITE_BLADE As Short = 1024
    Const VER_SUITE_STORAGE_SERVER As Short = 8192
    ''' <summary>
    ''' Declared Integer because 32768 is one above the Short maximum of 32767.
    ''' </summary>
    Const VER_SUITE_WH_SERVER As Integer = 32768

    ''' <summary>
    ''' Index passed to GetSystemMetrics in the version 5.2 branch of GetOSVersionName; a nonzero
    ''' return selects the R2 server name.
    ''' </summary>
    Const SM_SERVERR2 As Short = 89
    Private Const ERR As String = "取得失敗"

    ' OSバージョン用構造体
    Private Structure OSVERSIONINFOEX
        ''' <summary>
        ''' Field order and types mirror the native extended version structure one for one, because
        ''' GetVersionEx fills it through ByRef marshaling; reordering or retyping a field shifts
        ''' every later value.
        ''' </summary>
        Public dwOSVersionInfoSize As Integer
        Public dwMajorVersion As Integer
        Public dwMinorVersion As Integer
        Public dwBuildNumber As Integer
        Public dwPlatformId As Integer
        ''' <summary>
        ''' Fixed 128-character inline buffer; through the ANSI entry point GetVersionExA it is
        ''' marshaled as a single-byte string holding the service pack text.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public szCSDVersion As String
        Public wServicePackMajor As Short
        Public wServicePackMinor As Short
        Public wSuiteMask As Short
        ''' <summary>
        ''' This field and wSuiteMask are the only parts of the structure that GetOSVersionName
        ''' reads after the call.
        ''' </summary>
        Public wProductType As Byte
        Public wReserved As Byte
    End Structure

    Private Structure SYSTEM_INFO
        Public wProcessorArchitecture As Long
        Public wReserved As Long
        Public dwPageSize As Long
        Public lpMinimumApplicationAddress As Long
        Public lpMaximumApplicationAddress As Long
        Public dwActiveProcessorMask As Long
        Public dwNumberOrfProcessors As Long
        Public dwProcessorType As Long
        Public dwAllocationGranularity As Long
        Public dwReserved As Long
    End Structure

    ''' <summary>
    ''' VB Declare statements marshal strings as ANSI by default, which matches the A export named
    ''' here. A zero return signals failure, and GetOSVersionName uses it to retry with the smaller
    ''' size.
    ''' </summary>
    Private Declare Function GetVersionEx Lib "kernel32.dll" Alias _
    "GetVersionExA" (ByRef o As OSVERSIONINFOEX) As Integer

    Private Declare Function GetSystemInfo Lib "kernel32.dll" Alias _
    "GetSystemInfo" (ByRef o As SYSTEM_INFO) As Integer

    ''' <summary>
    ''' The Integer result is tested directly in an If in GetOSVersionName, so any nonzero value
    ''' counts as true.
    ''' </summary>
    Private Declare Function GetSystemMetrics Lib "user32.dll" Alias _
    "GetSystemMetrics" (ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' コマンドプロンプトの自動非表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub CommandDisplayHide()
        Dim myProcess As System.Diagnostics.Process
        Dim myProcesses() As System.Diagnostics.Process
        Dim intShowStyle As Integer
        Dim myIntPtr As System.IntPtr
        ' Scans every process named cmd and hides each one whose main window title contains the
        ' fixed title text, using a case-sensitive substring search. Any exception is swallowed,
        ' such as a process exiting between enumeration and reading its window, so the caller
        ' never sees a failure.
        Try
            intShowStyle = 0
            myProcesses = System.Diagnostics.Process.GetProcessesByName("cmd")
            For Each myProcess In myProcesses
                If myProcess.MainWindowTitle.IndexOf("PRRISMセットアップツール") > -1 Then
                    myIntPtr = myProcess.MainWindowHandle
                    ' SW_HIDE(0) : 非表示
                    ShowWindow(myIntPtr, intShowStyle)
                    ' Pauses 1.5 seconds after each hidden window, so the calling thread is
                    ' blocked that long for every match.
                    System.Threading.Thread.Sleep(1500)
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' データベース接続処理
    ''' </summary>
    ''' <param name="Conn">接続用オブジェクト</param>
    ''' <param name="Connectionstring">接続文字列</param>
    ''' <param name="ErrNumber">エラー番号</param>
    ''' <param name="ErrMessage">エラーメッセージ</param>
    ''' <returns>成功：True、失敗：False</returns>
    ''' <remarks></remarks>
    Public Shared Function ConnectionOpen(ByRef Conn As SqlClient.SqlConnection,
                                    ByVal Connectionstring As String,
                                    Optional ByRef ErrNumber As Integer = Nothing,
                                    Optional ByRef ErrMessage As String = Nothing) As Boolean

        ' Returns True only when Open succeeds. Conn is replaced by a new connection object before
        ' opening, so even after a failure the caller holds a closed, non-Nothing connection that
        ' ConnectionClose can release.
        Dim BoolResult As Boolean = False
        Try
            Conn = New SqlClient.SqlConnection
            Conn.ConnectionString = Connectionstring
            Conn.Open()
            BoolResult = True
            Return BoolResult
        Catch ex As SqlException
            ' Only SqlException is caught and reported through ErrNumber and ErrMessage. Other
            ' exceptions propagate to the caller, such as an ArgumentException raised when the
            ' connection string is malformed.
            ErrNumber = ex.Number
            ErrMessage = ex.Message
            Return BoolResult
        End Try

    End Function

    ''' <summary>
    ''' データベース切断処理
    ''' </summary>
    ''' <param name="Conn">接続用オブジェクト</param>
    ''' <remarks></remarks>
    Public Shared Sub ConnectionClose(ByRef Conn As SqlClient.SqlConnection)
        ' Closes only a connection that exists and is not already Closed, so a second call, or a
        ' call after a failed ConnectionOpen, does nothing more than clear the variable.
        If Not Conn Is Nothing Then
            If Conn.State <> ConnectionState.Closed Then
                ' 接続をクローズする
                Conn.Close()
            End If
        End If
        ' Because Conn is ByRef, the caller's own variable is set to Nothing, not just a local
        ' copy.
        Conn = Nothing
    End Sub

    ''' <summary>
    ''' SQLファイルの文字列取得
    ''' </summary>
    ''' <param name="FilePath">SQLファイルのファイルパス</param>
    ''' <returns>SQL文の文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSqlString(ByVal FilePath As String) As String
        Dim TargetValue As String = ""

        ' Reads the whole file as Shift_JIS and returns it unchanged, line breaks included. A
        ' missing file throws from the StreamReader constructor, and nothing is caught here.
        Dim sr As New System.IO.StreamReader(FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
        TargetValue = sr.ReadToEnd
        sr.Close()
        sr.Dispose()
        Return TargetValue

    End Function

    ''' <summary>
    ''' 文字列取得（改行コードを空白に置換した文字列を返します）
    ''' </summary>
    ''' <param name="FilePath">文字列取得するファイルパス</param>
    ''' <returns>置換した文字列</returns>
    ''' <remarks>すべての行コードを空白に置換する</remarks>
    Public Shared Function GetFileString(ByVal FilePath As String) As String
        Dim TargetValue As String = ""

        Dim sr As New System.IO.StreamReader(FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
        ' Only CR LF pairs become a single space; a lone LF or CR is left as it is. For example,
        ' "SELECT *" CR LF "FROM T" becomes "SELECT * FROM T".
        TargetValue = sr.ReadToEnd.Replace(Chr(13) & Chr(10), " ")
        sr.Close()
        sr.Dispose()

        Return TargetValue
    End Function

    ''' <summary>
    ''' ファイルの置き換え
    ''' </summary>
    ''' <param name="FilePath">読込みファイル</param>
    ''' <param name="WriteFilePath">書込みファイル</param>
    ''' <param name="VariableList">置換リスト</param>
    ''' <remarks>変数を置換した内容を書込みファイルに出力する</remarks>
    Public Shared Sub GetFileStringWriteFile(ByVal FilePath As String, ByVal WriteFilePath As String, ByVal VariableList As Dictionary(Of String, String))
        Dim TargetValue As String = ""

        ' The whole source is read, substituted through ReplaceVariable and the reader closed
        ' before the writer is opened, so FilePath and WriteFilePath may name the same file.
        Dim sr As New System.IO.StreamReader(FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
        TargetValue = ReplaceVariable(sr.ReadToEnd(), VariableList)
        sr.Close()
        sr.Dispose()

        ' Append is False, so an existing output file is overwritten, and the output is written as
        ' Shift_JIS like the input.
        Dim sw As New System.IO.StreamWriter(WriteFilePath, False, System.Text.Encoding.GetEncoding("shift_jis"))
        sw.Write(TargetValue)
        sw.Close()
        sw.Dispose()

    End Sub

    ''' <summary>
    ''' 接続文字列を取得します　ユーザーID、パスワードはログインユーザの情報を使用します。
    ''' </summary>
    ''' <param name="TargetFilePath">接続情報の記載されているXMLファイルのフルパス</param>
    ''' <returns>接続文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function GetConnectionString(ByVal TargetFilePath As String) As String
        ' Builds the connection string piece by piece from child nodes of Root/SQLserver. Example:
        ' ComputerName SRV, InstanceName INST, InitialCatalog DB, ConnectionTimeout 30 and
        ' IntegratedSecurity SSPI give "Data Source=SRV\INST;Initial Catalog=DB;Connection
        ' Timeout=30;Integrated Security=SSPI;".
        Dim strResult As String = ""
        Dim XmlDoc As New XmlDocument
        Dim XmlNd As XmlNode = Nothing
        Dim TargetValue As String = ""

        Try
            XmlDoc.Load(TargetFilePath)

            ' SQLサーバのコンピュータ名を取得
            TargetValue =
            XmlDoc.SelectSingleNode("Root/SQLserver/ComputerName").InnerText()

            ' An empty InstanceName leaves Data Source as the bare computer name. A non-empty one
            ' is appended after a backslash, as in SRV\INST.
            If Not XmlDoc.SelectSingleNode("Root/SQLserver/InstanceName").InnerText() = "" Then
                TargetValue = TargetValue & "\" & XmlDoc.SelectSingleNode("Root/SQLserver/InstanceName").InnerText()
            End If

            ' DataSource：SQLサーバのコンピュータ名を設定
            strResult = strResult & "Data Source=" & TargetValue & ";"

            ' InitialCatalog：データベース名取得 
            TargetValue =
            XmlDoc.SelectSingleNode("Root/SQLserver/InitialCatalog").InnerText()

            strResult = strResult & "Initial Catalog=" & TargetValue & ";"

            ' ConnectionTimeout：接続タイムアウト（秒）
            TargetValue =
            XmlDoc.SelectSingleNode("Root/SQLserver/ConnectionTimeout").InnerText()

            strResult = strResult & "Connection Timeout=" & TargetValue & ";"

            ' IntegratedSecurity：セキュリティー：SSPI or 空白
            XmlNd =
            XmlDoc.SelectSingleNode("Root/SQLserver/IntegratedSecurity")

            ' Only the exact text SSPI selects Windows authentication. Exit Try then leaves before
            ' the UserID and Password nodes are read, so those nodes may be absent. Any other
            ' value, including an empty one, falls through and appends User ID and Password.
            If XmlNd.InnerText = "SSPI" Then
                TargetValue = XmlNd.InnerText()

                strResult = strResult & "Integrated Security=" & TargetValue & ";"
                Exit Try
            End If

            ' UserID：ユーザID設定
            TargetValue =
            XmlDoc.SelectSingleNode("Root/SQLserver/UserID").InnerText()

            strResult = strResult & "User ID=" & TargetValue & ";"

            ' Password：パスワード設定
            TargetValue =
            XmlDoc.SelectSingleNode("Root/SQLserver/Password").InnerText()

            strResult = strResult & "Password=" & TargetValue & ";"

        Catch ex As Exception
        End Try

        ' Any failure is swallowed, and the text built up to that point is returned, which may be
        ' empty or partial. Failures include a missing file, or a missing node: SelectSingleNode
        ' returns Nothing and the InnerText call then throws.
        Return strResult

    End Function

    ''' <summary>
    ''' コンボボックス用のデータテーブルに値を設定します
    ''' </summary>
    ''' <param name="RowData">設定する文字列の配列</param>
    ''' <param name="Dt_item">値を追加するデータテーブル</param>
    ''' <returns>値を設定したデータテーブル</returns>
    ''' <remarks>このメソッドから返ってきたデータテーブルを各コンボボックスコントロールのDataSourceに設定してください。</remarks>
    Public Shared Function SetComboBoxValue(ByVal RowData(,) As String, ByVal Dt_item As DataTable) As DataTable
        ' Row i of the two-dimensional array becomes one new DataRow: column 0 goes to Id and
        ' column 1 to Name, so Dt_item must already define both columns. For
        ' {{"1","A"},{"2","B"}}, two rows are appended after any existing ones.
        For I As Integer = 0 To RowData.GetLength(0) - 1
            Dim ROW As DataRow = Dt_item.NewRow
            ROW("Id") = RowData(I, 0).ToString()
            ROW("Name") = RowData(I, 1).ToString()
            Dt_item.Rows.Add(ROW)
        Next
        ' Returns the same table instance that was passed in, now holding the added rows.
        Return Dt_item
    End Function

    ''' <summary>
    ''' データテーブルのデータをファイル出力します
    ''' </summary>
    ''' <param name="Dt">出力するデータテーブル</param>
    ''' <param name="Separator">区切り文字</param>
    ''' <param name="OutputFilePath">出力ファイルパス</param>
    ''' <param name="blnDoubleQuotation">ダブルクォーテーション</param>
    ''' <param name="blnOutputHeader">ヘッダー行の設定</param>
    ''' <param name="Pprogressbar">プログレスバー</param>
    ''' <param name="lblCount">ラベルコントロール</param>
    ''' <remarks></remarks>
    Public Shared Sub DatatableToOutputFile(ByVal Dt As DataTable,
                                             ByVal Separator As String,
                                             ByVal OutputFilePath As String,
                                             ByVal blnDoubleQuotation As Boolean,
                                             ByVal blnOutputHeader As Boolean,
                                             ByVal Pprogressbar As ProgressBar,
                                             ByVal lblCount As Label)

        ' The bar's range runs from 0 to the row count, so each written row advances it by exactly
        ' one. For an empty table the maximum is 0 and the bar stays at 0.
        Pprogressbar.Minimum = 0
        Pprogressbar.Maximum = Dt.Rows.Count
        Pprogressbar.Value = 0
        Pprogressbar.Visible = True

        ' Append is False and the encoding is Shift_JIS, so an existing file at OutputFilePath is
        ' replaced.
        Using Sw As New System.IO.StreamWriter(OutputFilePath, False, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim strData As String = ""
            Dim intCount As Integer = 0

            ' The header line joins column names with Separator and optionally wraps each in
            ' double quotes; quote characters inside a name are written without change.
            If blnOutputHeader = True Then

                For Each Column As DataColumn In Dt.Columns
                    Dim ColumnName As String = Column.ColumnName
                    If Not strData = "" Then
                        strData = strData & Separator
                    End If

                    If blnDoubleQuotation = True Then
                        strData = strData + """" & ColumnName & """"
                    Else
                        strData = strData + ColumnName

                    End If
                Next
                ' 書込み
                Sw.WriteLine(strData)
            End If

            ' Each row becomes one line with its fields in DataColumn order, joined and optionally
            ' quoted by the same rule as the header.
            For Each Row As DataRow In Dt.Rows
                strData = ""
                For Each Column As DataColumn In Dt.Columns
                    Dim ColumnName As String = Column.ColumnName
                    If Not strData = "" Then
                        strData = strData & Separator

                    End If
                    If blnDoubleQuotation = True Then
                        strData = strData + """" & Row.Item(ColumnName) & """"
                    Else
                        strData = strData & Row.Item(ColumnName)

                    End If
                Next
                ' 書込み
                Sw.WriteLine(strData)

                ' After the third of ten rows the label reads "3 / 10". DoEvents lets the form
                ' repaint the label and bar during a long export, and it also lets other UI events
                ' run while the export is in progress.
                intCount = intCount + 1
                lblCount.Text = intCount & " / " & Dt.Rows.Count
                Pprogressbar.Value = intCount
                Application.DoEvents()
            Next

            Sw.Close()
            Sw.Dispose()

        End Using

    End Sub

    ''' <summary>
    ''' データテーブルのデータをファイル出力します
    ''' </summary>
    ''' <param name="Dt">出力するデータテーブル</param>
    ''' <param name="Separator">区切り文字</param>
    ''' <param name="OutputFilePath">出力ファイルパス</param>
    ''' <param name="blnDoubleQuotation">ダブルクォーテーション</param>
    ''' <param name="blnOutputHeader">ヘッダー行の設定</param>
    Public Shared Sub DatatableToOutputFile(ByVal Dt As DataTable,
                                             ByVal Separator As String,
                                             ByVal OutputFilePath As String,
                                             ByVal blnDoubleQuotation As Boolean,
                                             ByVal blnOutputHeader As Boolean)


        ' Same output format as the overload with progress reporting, but with no controls to
        ' update. Each value goes through ToString before being concatenated.
        Using Sw As New System.IO.StreamWriter(OutputFilePath, False, System.Text.Encoding.GetEncoding("shift_jis"))

            Dim strData As String = ""


            If blnOutputHeader = True Then

                For Each Column As DataColumn In Dt.Columns
                    Dim ColumnName As String = Column.ColumnName
                    If Not strData = "" Then
                        strData = strData & Separator

                    End If

                    If blnDoubleQuotation = True Then
                        strData = strData + """" & ColumnName & """"
                    Else
                        strData = strData + ColumnName
                    End If

                Next
                ' 書込み
                Sw.WriteLine(strData)
            End If

            For Each Row As DataRow In Dt.Rows
                strData = ""
                For Each Column As DataColumn In Dt.Columns
                    Dim ColumnName As String = Column.ColumnName

                    If Not strData = "" Then
                        strData = strData & Separator

                    End If

                    If blnDoubleQuotation = True Then
                        ' DBNull fields are written as empty text.
                        strData = strData & """" & Row.Item(ColumnName).ToString & """"
                    Else
                        strData = strData & Row.Item(ColumnName).ToString

                    End If

                Next
                ' 書込み
                Sw.WriteLine(strData)

                ' DoEvents keeps the UI message loop running between rows, even though nothing is
                ' updated here.
                Application.DoEvents()
            Next

            Sw.Close()
            Sw.Dispose()

        End Using

    End Sub

    ''' <summary>
    ''' パネルコントロールの位置、サイズ、色を設定します
    ''' </summary>
    ''' <param name="ThisPanel">パネルコントロール</param>
    ''' <param name="PanelPoint">位置情報</param>
    ''' <param name="PanelSize">サイズ情報</param>
    ''' <param name="PanelPointBackColor">色</param>
    ''' <remarks></remarks>
    Public Shared Sub PanelControlPoint(ByVal ThisPanel As Panel, ByVal PanelPoint As Point,
                                        ByVal PanelSize As Size, ByVal PanelPointBackColor As Color)

        ' Sets position, size and color, then BringToFront raises the panel above its siblings in
        ' z-order so overlapping controls do not cover it.
        ThisPanel.Location = PanelPoint
        ThisPanel.Size = PanelSize
        ThisPanel.BackColor = PanelPointBackColor
        ThisPanel.BringToFront()

    End Sub

    ''' <summary>
    ''' パネルコントロールの位置、サイズ、色、ドッキングスタイルを設定します
    ''' </summary>
    ''' <param name="ThisPanel">パネルコントロール</param>
    ''' <param name="PanelDock">ドッキングスタイル</param>
    ''' <param name="PanelPointBackColor">色</param>
    ''' <remarks></remarks>
    Public Shared Sub PanelControlDock(ByVal ThisPanel As Panel, ByVal PanelDock As DockStyle,
                                        ByVal PanelPointBackColor As Color)

        ' With Dock set, the parent's layout decides position and size. BringToFront also affects
        ' docking, since WinForms lays out docked controls in z-order.
        ThisPanel.Dock = PanelDock
        ThisPanel.BackColor = PanelPointBackColor
        ThisPanel.BringToFront()

    End Sub

    ''' <summary>
    ''' ラベルコントロールの文字サイズを変更します（選択されたコントロール用）
    ''' </summary>
    ''' <param name="ThisLabel">ラベルコントロール</param>
    ''' <param name="Size">文字サイズ</param>
    ''' <remarks></remarks>
    Public Shared Sub SelectLabel(ByVal ThisLabel As Label, ByVal Size As Integer)
        ' Selected look: bold and green in the fixed font family at the given point size.
        ' ResetLabel sets the same family back to regular black.
        ThisLabel.Font = New Font("MS UI Gothic", Size, FontStyle.Bold)
        ThisLabel.ForeColor = Color.Green
    End Sub

    ''' <summary>
    ''' ラベルコントロールの文字サイズを変更します（通常）
    ''' </summary>
    ''' <param name="ThisLabel">ラベルコントロール</param>
    ''' <param name="Size">文字サイズ</param>
    ''' <remarks></remarks>
    Public Shared Sub ResetLabel(ByVal ThisLabel As Label, ByVal Size As Integer)
        ThisLabel.Font = New Font("MS UI Gothic", Size, FontStyle.Regular)
        ThisLabel.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' ラベルコントロールの文字サイズ、色、スタイルを設定します
    ''' </summary>
    ''' <param name="ThisLabel">ラベルコントロール</param>
    ''' <param name="size">文字サイズ</param>
    ''' <param name="fontstyle">スタイル</param>
    ''' <remarks></remarks>
    Public Shared Sub SetLabelFont(ByVal ThisLabel As Label, ByVal size As Integer,
                                   ByVal fontstyle As FontStyle, ByVal forecolor As Color)

        ' General form of SelectLabel and ResetLabel, with the style and color chosen by the
        ' caller.
        ThisLabel.Font = New Font("MS UI Gothic", size, fontstyle)
        ThisLabel.ForeColor = forecolor

    End Sub

    ''' <summary>
    ''' 任意の文字列に対して変数が設定されているテキストを変換します
    ''' </summary>
    ''' <param name="Value">任意の文字列</param>
    ''' <param name="VariableList">変数のディクショナリ</param>
    ''' <returns>設定される文字列</returns>
    ''' <remarks>設定されている置き換え文字：$($Property) or $(Property) に対して、値を入れ替えます。</remarks>
    Public Shared Function ReplaceVariable(ByVal Value As String, ByVal VariableList As Dictionary(Of String, String)) As String
        ' Applies each dictionary pair in enumeration order with String.Replace, which is ordinal,
        ' case-sensitive and replaces every occurrence. Keys are used literally, so they must
        ' include their $( ) wrapper: key "$(Dir)" with value "work" turns "cd $(Dir)" into "cd
        ' work". A value that contains a later key is itself replaced by that later pair. An empty
        ' key makes String.Replace throw ArgumentException.
        Dim Result As String = Value
        For Each kvp As KeyValuePair(Of String, String) In VariableList
            Result = Result.Replace(kvp.Key, kvp.Value)

        Next
        Return Result
    End Function

    ''' <summary>
    ''' CMDファイルを作成し実行します
    ''' </summary>
    ''' <param name="CmdFile">CMDファイルのフルパス</param>
    ''' <param name="Line">実行内容</param>
    ''' <param name="Ws">実行状態</param>
    ''' <param name="ResultNdList">CMD実行可否の情報</param>
    ''' <param name="blnReboot">再起動の有無</param>
    ''' <param name="strErrMessage">エラーメッセージ</param>
    ''' <param name="strErrNumber">エラー番号</param>
    ''' <returns></returns>
    ''' <remarks>CMD実行結果リターンコード</remarks>
    Public Shared Function CmdFileWriteProcessStart(ByVal CmdFile As String,
                                                     ByVal Line As String,
                                                     ByVal Ws As System.Diagnostics.ProcessWindowStyle,
                                                     ByVal ResultNdList As XmlNodeList,
                                                     ByRef blnReboot As Boolean,
                                                     ByRef strErrMessage As String,
                                                     ByRef strErrNumber As String) As Boolean
        ' Writes Line as the whole content of CmdFile, then runs that file through the shell with
        ' the RunAs verb so Windows asks for elevation. It blocks until the script exits, then
        ' maps the exit code through ResultNdList. Unlike CmdFileProcessStart, this method leaves
        ' the file on disk.
        Dim Result As Boolean = False
        Dim intExitCode As Integer

        ' Shift_JIS with append False, so the batch file is recreated from scratch on every call.
        Dim sw As New System.IO.StreamWriter(CmdFile, False, System.Text.Encoding.GetEncoding("shift_jis"))
        sw.WriteLine(Line)
        sw.Close()
        sw.Dispose()

        Dim myProcessStartInfo As New System.Diagnostics.ProcessStartInfo
        myProcessStartInfo.FileName = CmdFile
        myProcessStartInfo.WindowStyle = Ws
        ' UseShellExecute must be True for the RunAs verb to take effect. If the elevation prompt
        ' is declined, Process.Start throws, and nothing in this method catches it.
        myProcessStartInfo.UseShellExecute = True
        myProcessStartInfo.Verb = "RunAs"
        Dim myProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(myProcessStartInfo)
        ' WaitForExit blocks the calling thread until the script ends; if the caller is a form,
        ' the UI thread is blocked too.
        myProcess.WaitForExit()
        intExitCode = myProcess.ExitCode

        Dim blnRebootResult As Boolean = False
        ' Fallback message used when no rule matches. It is also used when ResultNdList is
        ' Nothing, in which case the result is always False.
        Dim strErrorMessage As String = "エラーが発生しました。実行状況ログファイルを出力してご確認ください。"
        If Not ResultNdList Is Nothing Then
            ' Rules are checked in document order, and the first node whose Value attribute equals
            ' the exit code decides the outcome. Result Success gives True; SuccessReboot gives
            ' True and flags a reboot; any other Result gives False with that node's Message. For
            ' example, exit code 0 against a node with Value 0 and Result Success returns True.
            ' Missing attributes read as empty strings, so a node without Value never matches.
            For Each Nd As XmlNode In ResultNdList
                Dim strValue As String = ""

                If Not Nd.Attributes("Value") Is Nothing Then
                    strValue = Nd.Attributes("Value").Value
                End If

                Dim strResult As String = ""
                If Not Nd.Attributes("Result") Is Nothing Then
                    strResult = Nd.Attributes("Result").Value
                End If

                Dim strMessage As String = ""
                If Not Nd.Attributes("Message") Is Nothing Then
                    strMessage = Nd.Attributes("Message").Value
                End If

                ' The comparison is textual, so Value must be exactly the decimal form of the
                ' code; "00" does not match exit code 0.
                If intExitCode.ToString = strValue Then

                    If strResult = "Success" Then
                        Result = True
                        Exit For
                    End If

                    If strResult = "SuccessReboot" Then
                        Result = True
                        blnRebootResult = True
                        Exit For
                    End If

                    ' A matching rule whose Result is neither Success nor SuccessReboot, or is
                    ' missing, is a failure, and its Message replaces the default even when that
                    ' Message is empty.
                    Result = False
                    strErrorMessage = strMessage
                    Exit For
                End If
            Next
        End If

        ' All three ByRef outputs are set on every normal return, and strErrNumber carries the
        ' exit code even on success.
        blnReboot = blnRebootResult
        strErrMessage = strErrorMessage
        strErrNumber = intExitCode.ToString

        Return Result

    End Function


    ''' <summary>
    ''' CMDファイルを実行します
    ''' </summary>
    ''' <param name="CmdFile">CMDファイルのフルパス</param>
    ''' <param name="Ws">実行状態</param>
    ''' <param name="ResultNdList">CMD実行可否の情報</param>
    ''' <param name="blnReboot">再起動の有無</param>
    ''' <param name="strErrMessage">エラーメッセージ</param>
    ''' <param name="strErrNumber">エラー番号</param>
    ''' <returns></returns>
    ''' <remarks>CMD実行結果リターンコード</remarks>
    Public Shared Function CmdFileProcessStart(ByVal CmdFile As String,
                                                     ByVal Ws As System.Diagnostics.ProcessWindowStyle,
                                                     ByVal ResultNdList As XmlNodeList,
                                                     ByRef blnReboot As Boolean,
                                                     ByRef strErrMessage As String,
                                                     ByRef strErrNumber As String) As Boolean
        ' Runs an existing command file, maps the exit code with the same rule scan as
        ' CmdFileWriteProcessStart, and deletes the file afterwards.
        Dim Result As Boolean = False
        Dim intExitCode As Integer = 0
        ' clsGlobal.MyOsVersionName is set by GetOSVersionName. For the WindowsXP value the file
        ' starts without the RunAs verb. For any other value, including whatever it holds before
        ' GetOSVersionName has run, elevation is requested.
        If clsGlobal.MyOsVersionName = "WindowsXP" Then
            Dim myProcessStartInfo As New System.Diagnostics.ProcessStartInfo
            myProcessStartInfo.FileName = CmdFile
            myProcessStartInfo.WindowStyle = Ws
            myProcessStartInfo.UseShellExecute = True
            Dim myProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(myProcessStartInfo)
            myProcess.WaitForExit()
            intExitCode = myProcess.ExitCode
        Else
            Dim myProcessStartInfo As New System.Diagnostics.ProcessStartInfo
            myProcessStartInfo.FileName = CmdFile
            myProcessStartInfo.WindowStyle = Ws
            myProcessStartInfo.UseShellExecute = True
            myProcessStartInfo.Verb = "RunAs"
            Dim myProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(myProcessStartInfo)
            myProcess.WaitForExit()
            intExitCode = myProcess.ExitCode
        End If

        Dim blnRebootResult As Boolean = False
        Dim strErrorMessage As String = "エラーが発生しました。実行状況ログファイルを出力してご確認ください。"
        If Not ResultNdList Is Nothing Then
            For Each Nd As XmlNode In ResultNdList
                Dim strValue As String = ""

                If Not Nd.Attributes("Value") Is Nothing Then
                    strValue = Nd.Attributes("Value").Value
                End If

                Dim strResult As String = ""
                If Not Nd.Attributes("Result") Is Nothing Then
                    strResult = Nd.Attributes("Result").Value
                End If

                Dim strMessage As String = ""
                If Not Nd.Attributes("Message") Is Nothing Then
                    strMessage = Nd.Attributes("Message").Value
                End If

                If intExitCode.ToString = strValue Then

                    If strResult = "Success" Then
                        Result = True
                        Exit For
                    End If

                    If strResult = "SuccessReboot" Then
                        Result = True
                        blnRebootResult = True
                        Exit For
                    End If
                    Result = False
                    strErrorMessage = strMessage
                    Exit For
                End If
            Next
        End If

        ' The command file is deleted only after a normal run. If Process.Start throws, control
        ' leaves before this line and the file remains.
        System.IO.File.Delete(CmdFile)

        blnReboot = blnRebootResult
        strErrMessage = strErrorMessage
        strErrNumber = intExitCode.ToString
        Return Result

    End Function

    ''' <summary>
    ''' 任意の実行ファイルを実行します
    ''' </summary>
    ''' <param name="AppFile">任意の実行ファイル名</param>
    ''' <param name="AppArguments">実行ファイルの実行オプション</param>
    ''' <param name="Ws">実行状態</param>
    ''' <param name="ResultNdList">実行結果の条件があった場合</param>
    ''' <param name="blnReboot">再起動要否</param>
    ''' <param name="strErrMessage">エラーメッセージ</param>
    ''' <param name="strErrNumber">エラーコード</param>
    ''' <returns></returns>
    ''' <remarks>条件が合う実行結果か再起動要否かエラーメッセージ、エラーコードが返ります</remarks>
    Public Shared Function AppFileProcessStart(ByVal AppFile As String,
                                                     ByVal AppArguments As String,
                                                     ByVal Ws As System.Diagnostics.ProcessWindowStyle,
                                                     ByVal ResultNdList As XmlNodeList,
                                                     ByRef blnReboot As Boolean,
                                                     ByRef strErrMessage As String,
                                                     ByRef strErrNumber As String) As Boolean
        ' Same launch, wait and exit-code mapping as the command-file methods, but for any
        ' executable with optional arguments, and with start failures caught.
        Dim Result As Boolean = False
        Dim intExitCode As Integer = 0
        Dim myProcessStartInfo As New System.Diagnostics.ProcessStartInfo
        If clsGlobal.MyOsVersionName = "WindowsXP" Then
            myProcessStartInfo.FileName = AppFile
            ' Arguments are set only when supplied; Nothing leaves the start info's default empty
            ' argument string.
            If Not AppArguments Is Nothing Then
                myProcessStartInfo.Arguments = AppArguments
            End If
            myProcessStartInfo.WindowStyle = Ws
            myProcessStartInfo.UseShellExecute = True
        Else
            myProcessStartInfo.FileName = AppFile
            If Not AppArguments Is Nothing Then
                myProcessStartInfo.Arguments = AppArguments
            End If
            myProcessStartInfo.WindowStyle = Ws
            myProcessStartInfo.UseShellExecute = True
            myProcessStartInfo.Verb = "RunAs"

        End If

        Dim myProcess As System.Diagnostics.Process = Nothing

        Try
            myProcess = System.Diagnostics.Process.Start(myProcessStartInfo)
            myProcess.WaitForExit()
        Catch ex As Exception
            ' On any start or wait failure, such as a declined elevation prompt or a missing file,
            ' a warning is shown, Application.Exit is requested and False is returned. The ByRef
            ' outputs are left untouched in that case.
            clsFm.MessageShowWarning("指定したファイルの実行に失敗しました。", "警告")
            Application.Exit()
            Return False
        End Try

        intExitCode = myProcess.ExitCode

        Dim blnRebootResult As Boolean = False
        Dim strErrorMessage As String = "エラーが発生しました。実行状況ログファイルを出力してご確認ください。"
        If Not ResultNdList Is Nothing Then
            For Each Nd As XmlNode In ResultNdList
                Dim strValue As String = ""

                If Not Nd.Attributes("Value") Is Nothing Then
                    strValue = Nd.Attributes("Value").Value
                End If

                Dim strResult As String = ""
                If Not Nd.Attributes("Result") Is Nothing Then
                    strResult = Nd.Attributes("Result").Value
                End If

                Dim strMessage As String = ""
                If Not Nd.Attributes("Message") Is Nothing Then
                    strMessage = Nd.Attributes("Message").Value
                End If

                If intExitCode.ToString = strValue Then

                    If strResult = "Success" Then
                        Result = True
                        Exit For
                    End If

                    If strResult = "SuccessReboot" Then
                        Result = True
                        blnRebootResult = True
                        Exit For
                    End If

                    Result = False
                    strErrorMessage = strMessage
                    Exit For
                End If
            Next
        End If


        blnReboot = blnRebootResult
        strErrMessage = strErrorMessage
        strErrNumber = intExitCode.ToString

        Return Result

    End Function

    ''' <summary>
    ''' ファイルを圧縮ファイル化する
    ''' </summary>
    ''' <param name="CompressionFilePath">圧縮する元ファイルのフルパス</param>
    ''' <param name="ZipFilePath">圧縮後のファイルのフルパス</param>
    ''' <remarks></remarks>
    Public Shared Sub ZipCompression(ByVal CompressionFilePath As String, ByVal ZipFilePath As String)
        ' Produces a single-file GZip stream, not a zip archive, so ZipDevelopment reads its
        ' output. FileMode.Create overwrites an existing target.
        Dim inFile As New System.IO.FileStream(ZipFilePath, System.IO.FileMode.Create)
        Dim zipStream As New System.IO.Compression.GZipStream(inFile, System.IO.Compression.CompressionMode.Compress)

        Dim infile1 As New System.IO.FileStream(CompressionFilePath, _
            IO.FileMode.Open, IO.FileAccess.Read)
        ' New Byte(1024) sets the upper bound, so the buffer holds 1025 bytes. Read may return
        ' fewer bytes, and only readSize bytes are written on each pass.
        Dim buffer() As Byte = New Byte(1024) {}
        Do
            Dim readSize As Integer = infile1.Read(buffer, 0, buffer.Length)
            ' Read returns 0 only at end of file, which ends the copy loop.
            If readSize = 0 Then
                Exit Do
            End If
            zipStream.Write(buffer, 0, readSize)
        Loop
        infile1.Close()
        ' Closing the GZip stream writes the final compressed block and also closes the output
        ' FileStream it wraps; without this the output would be incomplete.
        zipStream.Close()

    End Sub

    ''' <summary>
    ''' ファイルを展開ファイル化する
    ''' </summary>
    ''' <param name="ZipFilePath">展開する圧縮ファイルのフルパス</param>
    ''' <param name="DevelopmentFilePath">展開した後のフルパス</param>
    ''' <remarks></remarks>
    Public Shared Sub ZipDevelopment(ByVal ZipFilePath As String, ByVal DevelopmentFilePath As String)
        ' 解凍後のファイル名・パス
        Using outFile As New System.IO.FileStream(ZipFilePath, System.IO.FileMode.Open, IO.FileAccess.Read),
              zipStream As New System.IO.Compression.GZipStream(outFile, System.IO.Compression.CompressionMode.Decompress),
              outFile1 As New System.IO.FileStream(DevelopmentFilePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)

            ' 解凍処理
            Dim buffer() As Byte = New Byte(1024) {}
            ' Decompresses in chunks until Read returns 0. DevelopmentFilePath was opened with
            ' FileMode.Create, so an existing file there is overwritten.
            Do
                Dim readSize As Integer = zipStream.Read(buffer, 0, buffer.Length)
                If readSize = 0 Then
                    Exit Do
                End If
                outFile1.Write(buffer, 0, readSize)
            Loop
            ' The output file is closed before the GZip stream; closing the GZip stream also
            ' closes the input file. On a failure the Using block closes all three.
            outFile1.Close()
            zipStream.Close()
        End Using
    End Sub

    ''' <summary>
    ''' SharpZipLibにて圧縮ファイルをパス付きで展開する
    ''' </summary>
    ''' <param name="ZipFilePath">展開する圧縮ファイルのフルパス</param>
    ''' <param name="targetDirectory">展開先のフォルダ</param>
    ''' <param name="Password">パスワードが掛かっている場合の設定</param>
    ''' <param name="fileFilter">展開するファイルの指定の場合の設定</param>
    ''' <remarks></remarks>
    Public Shared Sub SharpZipDevelopment(ByVal ZipFilePath As String, ByVal targetDirectory As String, ByVal Password As String, ByVal fileFilter As String)
        ' FastZip extracts each archive entry accepted by fileFilter into targetDirectory,
        ' recreating folders from the entry paths.
        Dim fz As ICSharpCode.SharpZipLib.Zip.FastZip = New ICSharpCode.SharpZipLib.Zip.FastZip

        ' Restores file attributes and timestamps stored in the archive, and creates directory
        ' entries even when they are empty.
        fz.RestoreAttributesOnExtract = True
        fz.RestoreDateTimeOnExtract = True
        fz.CreateEmptyDirectories = True

        fz.Password = Password

        ' fileFilter is interpreted by SharpZipLib's name filtering to choose which entries to
        ' extract. Extraction errors are not caught here.
        fz.ExtractZip(ZipFilePath, targetDirectory, fileFilter)

    End Sub
    ''' <summary>
    ''' MSIファイルに設定Buildバージョンの取得
    ''' </summary>
    ''' <param name="MSIFilePath">MSIファイルのフルパス</param>
    ''' <returns>バージョン</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMSIVersion(ByVal MSIFilePath As String) As String
        ' Reads the ProductVersion value from the package's Property table through the Windows
        ' Installer COM automation object; the database is opened in mode 0, which is read-only.
        ' Record.StringData is 1-based, so field 1 is the selected Value column. No exception is
        ' caught, so a bad path, or a package without ProductVersion (where Fetch returns
        ' Nothing), fails in the caller.
        Dim Version As String = ""

        ' Installerオブジェクトの作成
        Dim Installer As WindowsInstaller.Installer =
            DirectCast(CreateObject("WindowsInstaller.Installer"), WindowsInstaller.Installer)
        ' Databaseオブジェクトの作成
        Dim Database As WindowsInstaller.Database = Installer.OpenDatabase(MSIFilePath, 0)
        ' Viewオブジェクトの作成
        Dim View As WindowsInstaller.View =
            Database.OpenView("SELECT Value FROM Property WHERE Property='ProductVersion'")
        ' View(VIew.Execute)の実施
        View.Execute(Nothing)

        ' レコードの取得
        Dim Record As WindowsInstaller.Record = View.Fetch()
        ' バージョンの取得
        Version = Record.StringData(1)

        Return Version
    End Function

    ''' <summary>
    ''' インストールされているアプリケーションの情報を取得します
    ''' </summary>
    ''' <param name="DisplayName">表示されているアプリケーション名</param>
    ''' <param name="UninstallString">取得するアンインストール文字列</param>
    ''' <param name="DisplayVersion">取得する表示バージョン</param>
    ''' <returns>取得した場合はTrue、失敗した場合はFalse</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckProductInstalled(ByVal DisplayName As String, _
                                                  ByRef UninstallString As String, _
                                                  ByRef DisplayVersion As String) As Boolean

        ' Looks for uninstall entries whose DisplayName equals DisplayName exactly,
        ' case-sensitively, and returns True if any entry matches. The ByRef outputs carry the
        ' data of the matching entry whose DisplayVersion compared highest.
        Dim blnResult As Boolean = False

        ' In a 64-bit process the first path shows native entries and the second the 32-bit view.
        ' In a 32-bit process on 64-bit Windows, registry redirection maps the first path to the
        ' 32-bit view as well.
        Dim RegLists() As String = {"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall",
                                    "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"}

        For Each RegList As String In RegLists

            Dim regkey As Microsoft.Win32.RegistryKey =
                Registry.LocalMachine.OpenSubKey(RegList, False)

            If Not regkey Is Nothing Then

                Dim Names() As String = regkey.GetSubKeyNames()

                For Each Name As String In Names
                    Dim regkey1 As Microsoft.Win32.RegistryKey =
                        regkey.OpenSubKey(Name)

                    Dim DName As String = regkey1.GetValue("DisplayName")
                    If Not DName = "" And Not DName Is Nothing Then

                        If DName = DisplayName Then
                            blnResult = True

                            ' DisplayVersion is compared as text against the best so far, starting
                            ' from the caller's value. A caller passing "" accepts the first entry
                            ' that has a version, and later entries replace it only if they
                            ' compare greater, e.g. "2.1" over "2.0". UninstallString is copied
                            ' only when non-empty, so an entry without one keeps the previous
                            ' value.
                            If DisplayVersion < regkey1.GetValue("DisplayVersion") Then
                                Dim UString As String = regkey1.GetValue("UninstallString")
                                If Not UString = "" And Not UString Is Nothing Then
                                    UninstallString = UString
                                End If
                                DisplayVersion = regkey1.GetValue("DisplayVersion")
                            End If
                        End If
                    End If
                    regkey1.Close()
                Next
                regkey.Close()
            End If
        Next

        Return blnResult

    End Function

    ''' <summary>
    ''' レジストリからファイルのインストール先情報を取得
    ''' </summary>
    ''' <param name="FileName">検索するファイル名</param>
    ''' <param name="DisplayName">表示されるアプリケーション名</param>
    ''' <param name="arrInstallPath">取得したインストール情報の配列（ByRef)</param>
    ''' <returns>情報取得の場合はTrue、失敗した場合はFalse</returns>
    ''' <remarks></remarks>

    Public Shared Function CheckProductInstalledGetInstallPath(ByVal FileName As String, _
                                     ByVal DisplayName As String, _
                                     ByRef arrInstallPath As ArrayList) As Boolean

        ' Collects the distinct directories of installed copies of FileName from three registry
        ' sources into arrInstallPath, which the caller must create. The return value is True when
        ' any scanned key exists, whether or not a path was found.
        Dim blnResult As Boolean = False

        Dim RegLists() As String = {"SOFTWARE\Microsoft\Installer\Assemblies",
                                    "SOFTWARE\Classes\Installer\Assemblies"}
        For Each RegList As String In RegLists

            Dim regkey As Microsoft.Win32.RegistryKey =
                Registry.LocalMachine.OpenSubKey(RegList, False)

            If Not regkey Is Nothing Then
                blnResult = True

                Dim Names() As String = regkey.GetSubKeyNames()

                For Each Name As String In Names
                    ' Subkey names here encode a file path with '|' in place of '\'; restoring the
                    ' backslashes gives a path to test with File.Exists. FileName is matched as a
                    ' case-sensitive substring of that whole path.
                    Dim KeyPath As String = Name.Replace("|", "\")
                    If KeyPath.IndexOf(FileName) > -1 Then
                        If System.IO.File.Exists(KeyPath) Then

                            Dim DirPath As String =
                                System.IO.Path.GetDirectoryName(KeyPath)

                            ' ArrayList.Contains compares with Equals, so only identical text is
                            ' suppressed as a duplicate; the same folder in different letter case
                            ' is added twice.
                            If Not arrInstallPath.Contains(DirPath) Then
                                arrInstallPath.Add(DirPath)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Same scan under the current user's hive, for per-user installations.
        For Each RegList As String In RegLists

            Dim regkey As Microsoft.Win32.RegistryKey =
                Registry.CurrentUser.OpenSubKey(RegList, False)

            If Not regkey Is Nothing Then
                blnResult = True

                Dim Names() As String = regkey.GetSubKeyNames()

                For Each Name As String In Names
                    Dim KeyPath As String = Name.Replace("|", "\")
                    If KeyPath.IndexOf(FileName) > -1 Then
                        If System.IO.File.Exists(KeyPath) Then

                            Dim DirPath As String =
                                System.IO.Path.GetDirectoryName(KeyPath)

                            If Not arrInstallPath.Contains(DirPath) Then
                                arrInstallPath.Add(DirPath)
                            End If
                        End If
                    End If
                Next
            End If
        Next


        ' Installer\Folders stores folder paths as value names rather than subkeys. A folder whose
        ' path contains DisplayName is joined to FileName by plain concatenation, which relies on
        ' the stored path ending with a backslash.
        RegLists = {"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\Folders",
                    "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Installer\Folders"}
        For Each RegList As String In RegLists

            Dim regkey As Microsoft.Win32.RegistryKey =
                Registry.LocalMachine.OpenSubKey(RegList, False)

            If Not regkey Is Nothing Then
                blnResult = True

                Dim Names() As String = regkey.GetValueNames()

                For Each Name As String In Names
                    If Name.IndexOf(DisplayName) >= 0 Then
                        Dim KeyPath As String = Name.Replace("|", "\") & FileName
                        If System.IO.File.Exists(KeyPath) Then

                            Dim DirPath As String =
                                System.IO.Path.GetDirectoryName(KeyPath)

                            If Not arrInstallPath.Contains(DirPath) Then
                                arrInstallPath.Add(DirPath)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        Return blnResult

    End Function

    ''' <summary>
    ''' サービス情報が存在するかを返します
    ''' </summary>
    ''' <param name="ServiceName">サービス名</param>
    ''' <returns>一致する情報は True、一致する情報が無い場合 False</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckService(ByVal ServiceName As String) As Boolean
        ' Case-insensitive exact match on the service key name, not the display name, across all
        ' services on the local machine. The loop continues after a match, which does not change
        ' the result.
        Dim blnResult As Boolean = False
        Dim services() As ServiceProcess.ServiceController =
            ServiceProcess.ServiceController.GetServices()
        For Each sv As ServiceProcess.ServiceController In services
            Dim SName As String = sv.ServiceName
            If SName.ToUpper = ServiceName.ToUpper Then
                blnResult = True
            End If
        Next
        Return blnResult
    End Function

    ''' <summary>
    ''' サービスリストを取得します
    ''' </summary>
    ''' <param name="ServiceNamePattern">一致するサービス名</param>
    ''' <returns>指定された条件に一致するサービス情報を返します（List(Of String()))</returns>
    ''' <remarks></remarks>
    Public Shared Function GetServiceList(ByVal ServiceNamePattern As String) As List(Of String())
        Dim arrLists As New List(Of String())
        Dim services() As ServiceProcess.ServiceController =
            ServiceProcess.ServiceController.GetServices()
        For Each sv As ServiceProcess.ServiceController In services
            Dim SName As String = sv.ServiceName
            Dim StringName As String = sv.DisplayName & "　[" & SName & "]"

            If SName.IndexOf(ServiceNamePattern) > -1 Then
                arrLists.Add(New String() {SName, StringName})
            End If

        Next
        Return arrLists
    End Function

    ''' <summary>
    ''' アカウントのセキュリティグループを取得します
    ''' </summary>
    ''' <returns>arraylist　WindowsBuiltInRoleの構造体</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSecurityGroup() As ArrayList

        ' Tests the current process's Windows identity against each built-in role and adds one
        ' name per match, so the list can hold several entries or none.
        Dim Result As New ArrayList
        ' The check uses the process token, so under User Account Control a non-elevated process
        ' run by an administrator usually does not pass the Administrator test.
        Dim cu As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim p As New WindowsPrincipal(cu)

        If p.IsInRole(WindowsBuiltInRole.AccountOperator) Then
            Result.Add("AccountOperator")
        End If
        If p.IsInRole(WindowsBuiltInRole.Administrator) Then
            Result.Add("Administrator")
        End If
        If p.IsInRole(WindowsBuiltInRole.BackupOperator) Then
            Result.Add("BackupOperator")
        End If
        If p.IsInRole(WindowsBuiltInRole.Guest) Then
            Result.Add("Guest")
        End If
        If p.IsInRole(WindowsBuiltInRole.PowerUser) Then
            Result.Add("PowerUser")
        End If
        If p.IsInRole(WindowsBuiltInRole.PrintOperator) Then
            Result.Add("PrintOperator")
        End If
        If p.IsInRole(WindowsBuiltInRole.Replicator) Then
            Result.Add("Replicator")
        End If
        If p.IsInRole(WindowsBuiltInRole.SystemOperator) Then
            Result.Add("SystemOperator")
        End If
        If p.IsInRole(WindowsBuiltInRole.User) Then
            Result.Add("User")
        End If

        Return Result

    End Function

    ''' <summary>
    ''' 実行プロセスのアーキテクチャを取得します
    ''' </summary>
    ''' <returns>"x86"、"x64" または "不明"</returns>
    ''' <remarks></remarks>
    Public Shared Function GetArchitecture() As String
        Dim strResult As String = "不明"
        ' IntPtr.Size reflects the running process, not the OS, so a 32-bit process on 64-bit
        ' Windows reports x86.
        If IntPtr.Size = 4 Then
            strResult = "x86"
        ElseIf IntPtr.Size = 8 Then
            strResult = "x64"
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Windows Installer のバージョン確認
    ''' </summary>
    ''' <returns>バージョン</returns>
    ''' <remarks></remarks>
    Public Shared Function GetWindowsInstallerVersion() As Double
        Dim Result As Double = 0
        Dim strCheckDllPath As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\msi.dll"
        ' Reads the product version of msi.dll in the system folder; when the file is absent the
        ' result stays 0.
        If IO.File.Exists(strCheckDllPath) Then
            Dim objFileVersionInfo As FileVersionInfo =
                FileVersionInfo.GetVersionInfo(strCheckDllPath)
            ' Folds major and minor into one decimal: product version 4.5 gives 4*10+5 = 45, and
            ' 45/10 = 4.5; version 3.1 gives 3.1.
            Result = objFileVersionInfo.ProductMajorPart * 10 + objFileVersionInfo.ProductMinorPart
            Result = Result / 10
        End If
        Return Result
    End Function

    ''' <summary>
    ''' .Netのバージョン確認
    ''' </summary>
    ''' <returns>"2.0", "3.0", "3.5","4.0/Full", or "4.0/Client"</returns>
    ''' <remarks></remarks>
    Public Shared Function NetFrameworkVersion() As List(Of String())

        Dim Result As New List(Of String())

        ' Subkeys under NDP are checked in this order, and only those whose Install value reads as
        ' the string 1 appear in the result.
        Dim lstKey As New List(Of String)
        lstKey.Add("v2.0.50727")
        lstKey.Add("v3.0")
        lstKey.Add("v3.5")
        lstKey.Add("v4\Full")
        lstKey.Add("v4\Client")
        Dim path As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\"
        For Each k As String In lstKey

            Dim keyName As String = path + k

            'サブキーを開く（第2引数のreadonly:true）
            Dim keyJpn As String = keyName & "\1041"
            Dim Ver As String = ""
            Dim Jpn As String = ""
            Dim Pro As String = ""
            Dim regkey As Microsoft.Win32.RegistryKey =
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyName, False)
            If Not regkey Is Nothing Then

                ' Each installed key adds one entry {version, language flag, profile}. For
                ' example, v4\Full installed with its 1041 subkey also installed gives {"4.0",
                ' "JPN_Installed", "Full"}, while v3.5 without the subkey gives {"3.5", "", ""}.
                If Not regkey.GetValue("Install") Is Nothing Then
                    If regkey.GetValue("Install").ToString = "1" Then
                        If k = "v2.0.50727" Then
                            Ver = "2.0"
                        End If
                        If k = "v3.0" Then
                            Ver = "3.0"
                        End If
                        If k = "v3.5" Then
                            Ver = "3.5"
                        End If
                        If k = "v4\Full" Then
                            Ver = "4.0"
                            Pro = "Full"
                        End If
                        If k = "v4\Client" Then
                            Ver = "4.0"
                            Pro = "Client"
                        End If

                        ' The language subkey is opened only after the main key reports installed;
                        ' a missing subkey leaves the flag empty.
                        Dim regkeyJpn As Microsoft.Win32.RegistryKey =
                            Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyJpn, False)
                        If Not regkeyJpn Is Nothing Then

                            If regkeyJpn.GetValue("Install").ToString = "1" Then
                                Jpn = "JPN_Installed"
                            End If
                            regkeyJpn.Close()
                        End If
                        Result.Add(New String() {Ver, Jpn, Pro})
                    End If
                End If
                regkey.Close()
            End If
        Next

        Return Result

    End Function

    ''' <summary>
    ''' OSバージョンの確認をします
    ''' </summary>
    ''' <param name="MajorNumber">メジャーバージョン(例：1 7 Vista/3 10 XP)</param>
    ''' <param name="MinorNumber">マイナーバージョン(例：0 6 Vista/1 10 XP)</param>
    ''' <returns>設定バージョンより上の場合は True 設定バージョンより下の場合 False</returns>
    ''' <remarks>条件により比較の仕方が異なります。正確な比較を実施するには
    ''' CheckAboveOsVersion_SystemManagement を使用してください　この処理は環境毎の
    ''' 設定につよく依存します　例：PhSDK インストール済環境未インストール環境　
    ''' Release版 Debug 版で取得内容が異なる　状況が見られました　　</remarks>
    Public Shared Function CheckAboveOsVersion(ByVal MajorNumber As Integer, ByVal MinorNumber As Integer) As Boolean

        Dim Result As Boolean = False
        Dim myOperatingSystem As OperatingSystem = Environment.OSVersion

        ' True when the running version is at or above Major.Minor, and the build number is
        ' ignored. With version 6.1: (6,0), (5,1) and (6,1) give True, while (6,2) and (10,0) give
        ' False.
        If myOperatingSystem.Version.Major > MajorNumber Then
            Result = True
        Else
            If myOperatingSystem.Version.Major = MajorNumber AndAlso
                myOperatingSystem.Version.Minor >= MinorNumber Then

                Result = True
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' OSバージョンの確認をします
    ''' </summary>
    ''' <param name="MajorNumber">メジャーバージョン(例：1 7 Vista/3 10 XP)</param>
    ''' <param name="MinorNumber">マイナーバージョン(例：0 6 Vista/1 10 XP)</param>
    ''' <returns>設定バージョンより上の場合は True 設定バージョンより下の場合 False</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckAboveOsVersion_SystemManagement(ByVal MajorNumber As Integer, ByVal MinorNumber As Integer) As Boolean

        Dim Result As Boolean = False
        ' Takes the version from the WMI Win32_OperatingSystem class instead of
        ' Environment.OSVersion; if several instances are returned, the last one read wins.
        Dim QueryClass As New ManagementClass("Win32_OperatingSystem")

        Dim Objects As ManagementObjectCollection =
            QueryClass.GetInstances()
        Dim Version As String = ""
        Dim Caption As String = ""
        Dim COLServicePack As String = ""
        For Each Obj As ManagementObject In Objects
            If Not Obj("Version") Is Nothing Then
                Version = Obj("Version")
            End If
            If Not Obj("Caption") Is Nothing Then
                Caption = Obj("Caption")
            End If
        Next

        ' Version text such as "6.3.5000" splits into major 6 and minor 3. The rule is the same as
        ' CheckAboveOsVersion, so (6,2) gives True and (10,0) gives False.
        Dim strArrVersion As String() = Version.Split(".")
        Dim strMajorVersion As String = strArrVersion(0)
        Dim strMinorVersion As String = strArrVersion(1)
        Dim intMajorVersion As Integer = Integer.Parse(strMajorVersion)
        Dim intMinorVersion As Integer = Integer.Parse(strMinorVersion)

        If intMajorVersion > MajorNumber Then
            Result = True
        Else
            If intMajorVersion = MajorNumber AndAlso intMinorVersion >= MinorNumber Then
                Result = True
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' 環境のOSバージョンを取得、影響を与える可能性のあるバージョンに対してグローバル変数に格納します
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub GetOSVersionName()
        ' Classifies the running Windows edition and stores the name in clsGlobal.MyOsVersionName,
        ' which the process-start methods here read. Three sources are combined: GetVersionEx for
        ' product type and suite mask, WMI for the version string and service pack text, and
        ' Environment.OSVersion for the remaining checks. "不明" remains when no case matches.
        Dim strResult As String = "不明"
        Dim myOperatingSystem As OperatingSystem = Environment.OSVersion
        Dim osv As OSVERSIONINFOEX = New OSVERSIONINFOEX
        ' GetVersionEx requires the size field to be set before the call, since it tells the API
        ' which structure form is being passed.
        osv.dwOSVersionInfoSize = OSVERSIONINFOEX_SIZE

        Dim ret As Integer = GetVersionEx(osv)

        ' A zero return means the extended size was refused. The retry with the basic size fills
        ' only the basic fields, so wProductType and wSuiteMask stay zero.
        If ret = 0 Then
            osv.dwOSVersionInfoSize = OSVERSIONINFO_SIZE
            GetVersionEx(osv)
        End If

        Dim si As SYSTEM_INFO = Nothing
        GetSystemInfo(si)

        Dim QueryClass As New ManagementClass("Win32_OperatingSystem")
        Dim Objects As ManagementObjectCollection =
            QueryClass.GetInstances()
        Dim Version As String = ""
        Dim Caption As String = ""
        Dim COLServicePack As String = ""
        ' If several instances are returned, the last non-null value of each property wins.
        ' CSDVersion is null when no service pack is installed, which leaves COLServicePack empty.
        For Each Obj As ManagementObject In Objects
            If Not Obj("Version") Is Nothing Then
                Version = Obj("Version")
            End If
            If Not Obj("Caption") Is Nothing Then
                Caption = Obj("Caption")
            End If
            If Not Obj("CSDVersion") Is Nothing Then
                COLServicePack = Obj("CSDVersion")
            End If
        Next

        ' Version text such as "10.0.17763" gives major "10", minor "0" and build "17763". These
        ' parts stay strings and are compared as text below.
        Dim strArrVersion As String() = Version.Split(".")
        Dim strMajorVersion As String = strArrVersion(0)
        Dim strMinorVersion As String = strArrVersion(1)
        Dim strBuildNumber As String = strArrVersion(2)

        If myOperatingSystem.Platform = PlatformID.Win32NT Then

            ' Major 10 covers both client and server. A workstation product type gives the client
            ' name; otherwise the build text, compared as a string with "17763", picks between the
            ' two server names.
            If strMajorVersion = "10" Then
                If osv.wProductType = VER_NT_WORKSTATION Then
                    strResult = "Windows10"
                ElseIf strBuildNumber >= "17763" Then
                    strResult = "WindowsServer2019"
                Else
                    strResult = "WindowsServer2016"
                End If
            ElseIf strMajorVersion = "6" And strMinorVersion = "3" Then
                ' This branch uses the WMI strings. The Minor = 3 case further down reaches the
                ' same two names when Environment.OSVersion reports 6.3 but WMI does not.
                If osv.wProductType = VER_NT_WORKSTATION Then
                    strResult = "Windows8.1"
                Else
                    strResult = "WindowsServer2012R2"
                End If
            ElseIf myOperatingSystem.Version.Major = 6 Then

                ' From here on, major and minor come from Environment.OSVersion, whose values can
                ' differ from the WMI string used above. Each 6.x minor maps to a client or server
                ' name by product type alone, and domain controllers get the server names.
                If myOperatingSystem.Version.Minor = 0 Then
                    If osv.wProductType = VER_NT_WORKSTATION Then
                        strResult = "WindowsVista"
                    Else
                        strResult = "WindowsServer2008"
                    End If

                ElseIf myOperatingSystem.Version.Minor = 1 Then
                    If osv.wProductType = VER_NT_WORKSTATION Then
                        strResult = "Windows7"
                    Else
                        strResult = "WindowsServer2008R2"
                    End If

                ElseIf myOperatingSystem.Version.Minor = 2 Then
                    If osv.wProductType = VER_NT_WORKSTATION Then
                        strResult = "Windows8"
                    Else
                        strResult = "WindowsServer2012"
                    End If
                ElseIf myOperatingSystem.Version.Minor = 3 Then
                    If osv.wProductType = VER_NT_WORKSTATION Then
                        strResult = "Windows8.1"
                    Else
                        strResult = "WindowsServer2012R2"
                    End If
                End If
            ElseIf myOperatingSystem.Version.Major = 5 Then
                If myOperatingSystem.Version.Minor = 0 Then
                    strResult = "Windows2000"
                ElseIf myOperatingSystem.Version.Minor = 1 Then
                    strResult = "WindowsXP"
                ElseIf myOperatingSystem.Version.Minor = 2 Then
                    ' Version 5.2 is shared by several editions, which are resolved in this order:
                    ' the R2 system metric, the storage server suite bit, the home server suite
                    ' bit, then a 64-bit workstation (named XP). Anything else gets the plain
                    ' server name.
                    If GetSystemMetrics(SM_SERVERR2) Then
                        strResult = "WindowsServer2003R2"
                    ElseIf (osv.wSuiteMask And VER_SUITE_STORAGE_SERVER) > 0 Then
                        strResult = "WindowsServer2003R2"
                    ElseIf (osv.wSuiteMask And VER_SUITE_WH_SERVER) > 0 Then
                        strResult = "WindowsHomeServer"
                    ElseIf osv.wProductType = VER_NT_WORKSTATION And
                            Environment.Is64BitOperatingSystem Then
                        strResult = "WindowsXP"
                    Else
                        strResult = "WindowsServer2003"
                    End If
                End If
            End If
        Else
            ' Non-NT platforms get one generic name; any other platform leaves "不明".
            If myOperatingSystem.Platform = PlatformID.Win32Windows Then
                strResult = "Win32windows"
            End If
        End If

        ' グローバル変数に格納
        clsGlobal.MyOsVersionName = strResult
        ' Shortens the WMI service pack text step by step. "Service Pack 2" loses its spaces to
        ' become "ServicePack2", then Service becomes S ("SPack2"), then Pack becomes P ("SP2").
        ' An empty value stays empty.
        clsGlobal.MyServicePackVersion = COLServicePack.Replace(" ", "").Replace("Service", "S").Replace("Pack", "P")

    End Sub

    ''' <summary>
    ''' XMLドキュメント オブジェクトを指定されたフォルダに出力します  ファイル名は実行状況ログ_yyyyMMdd_HHmmss.xml
    ''' </summary>
    ''' <param name="OutXmlDocument">XMLドキュメント オブジェクト</param>
    ''' <param name="ProcedureFolderName">実行状況ログファイル出力フォルダ名</param>
    ''' <remarks></remarks>
    Public Shared Sub WriteProcedureLog(ByVal OutXmlDocument As XmlDocument, ByVal ProcedureFolderName As String)

        ' The timestamp has one-second resolution, so two saves within the same second target the
        ' same file, and the later save replaces the earlier. The folder must already exist; it is
        ' not created here.
        Dim strFIleName As String = ProcedureFolderName & "\実行状況ログ_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".xml"

        OutXmlDocument.Save(strFIleName)

    End Sub

    ''' <summary>
    ''' ファイルを指定するダイアログを開く
    ''' </summary>
    ''' <param name="Title">開いた時のタイトル</param>
    ''' <param name="FileName">既定で表示するファイル名</param>
    ''' <param name="Filter">かき出す形式情報</param>
    ''' <param name="blnRestoreDirectory">直前の場所を記憶するか</param>
    ''' <param name="blnMultiselect">複数選択の可否</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetFilePath(ByVal Title As String, ByVal FileName As String,
                                       ByVal Filter As String, ByVal blnRestoreDirectory As Boolean, ByVal blnMultiselect As Boolean) As String

        ' Returns Nothing when the dialog is cancelled. With Multiselect on, FileName yields only
        ' the first selected file, and the others are not returned.
        Dim openFileDialog1 As OpenFileDialog = Nothing
        Dim ResultFilePath As String = Nothing

        openFileDialog1 = New OpenFileDialog()

        openFileDialog1.Title = Title
        openFileDialog1.FileName = FileName
        openFileDialog1.Filter = Filter
        openFileDialog1.RestoreDirectory = blnRestoreDirectory
        openFileDialog1.Multiselect = blnMultiselect

        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            ResultFilePath = openFileDialog1.FileName
        End If

        Return ResultFilePath
    End Function

    ''' <summary>
    ''' ファイル保存先を指定するダイアログを開く
    ''' </summary>
    ''' <param name="Title">開いた時のタイトル</param>
    ''' <param name="FileName">既定で表示するファイル名</param>
    ''' <param name="Filter">かき出す形式情報</param>
    ''' <param name="blnRestoreDirectory">直前の場所を記憶するか</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SaveFilePath(ByVal Title As String, ByVal FileName As String,
                                       ByVal Filter As String, ByVal blnRestoreDirectory As Boolean) As String
        ' Returns Nothing on cancel. The chosen path is only returned; no file is created or
        ' written here.
        Dim SaveFileDialog1 As SaveFileDialog = Nothing
        Dim ResultFilePath As String = Nothing

        SaveFileDialog1 = New SaveFileDialog()

        SaveFileDialog1.Title = Title
        SaveFileDialog1.FileName = FileName
        SaveFileDialog1.Filter = Filter
        SaveFileDialog1.RestoreDirectory = blnRestoreDirectory

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            ResultFilePath = SaveFileDialog1.FileName
        End If

        Return ResultFilePath

    End Function

    ''' <summary>
    ''' Color(System.Drawing.Color) の設定をします
    ''' </summary>
    ''' <param name="Type">設定の仕方  Name：色の名前  RGB：カラー値</param>
    ''' <param name="ColorValue">設定値</param>
    ''' <returns>設定されたColor</returns>
    ''' <remarks></remarks>
    Public Shared Function SetColor(ByVal Type As String, ByVal ColorValue As String) As Color
        ' Type is matched case-sensitively, and any value other than RGB or Name returns
        ' Color.Empty.
        Dim col As Color = Color.Empty

        If Type = "RGB" Then
            ' RGB text is three comma-separated integers with optional spaces: "255, 128, 0" gives
            ' an opaque color with R 255, G 128 and B 0. Extra parts are ignored. Fewer than three
            ' parts throw IndexOutOfRangeException, non-numbers throw FormatException, and values
            ' outside 0 to 255 throw ArgumentException from FromArgb.
            Dim ArrColorValue() As String = ColorValue.Split(",")
            Dim RValue As Integer = Integer.Parse(ArrColorValue(0).Trim)
            Dim GValue As Integer = Integer.Parse(ArrColorValue(1).Trim)
            Dim BValue As Integer = Integer.Parse(ArrColorValue(2).Trim)
            col = Color.FromArgb(RValue, GValue, BValue)
        ElseIf Type = "Name" Then
            ' FromName does not throw for an unknown name. It returns a color whose ARGB
            ' components are all zero but which is not Color.Empty, so comparing with Empty does
            ' not detect a misspelled name.
            col = Color.FromName(ColorValue)
        End If

        Return col
    End Function
End Class
