''' <summary>
''' Shows a customer lookup over table M_10_顧客 and hands the chosen customer back through the
''' read-only properties 顧客CD, 顧客名 and 確定. The caller sets ConnectionString (required), TabMode,
''' AppTYPE and 有効区分 before showing the form. Load then calls Init_Form to build the kana tabs and
''' Set_List("") to fill the grid, and every tab click runs Set_List again with that tab's filter.
''' Choosing a row, closing, or a successful run of the external registration program writes the
''' result into m_Local. That program gets its input and returns its output through process.ini in
''' the startup folder.
''' </summary>
Public Class Dia_顧客検索

    ' -----------------------------------------------------------
    ' Win32APIの宣言
    ' -----------------------------------------------------------
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileString" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Declared Auto, so strings marshal in the platform's default character set; the result is
    ''' written into the StringBuilder, and nSize is taken as that buffer's size.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" (<MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Returns nDefault when the key or the file is missing, which the registration branch relies
    ''' on when it reads the status and the customer code.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" (<MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, ByVal nDefault As Integer, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer

#Region "Structure"
    ' このフォームで利用する変数などの構造体です。
    Private Structure STRUCT_LOCAL
        ''' <summary>
        ''' Stored by 会社CD and reset in New; no query in this class filters by it.
        ''' </summary>
        Dim int会社CD As Integer
        Dim strConnectionString As String
        Dim strAppTitle As String
        Dim lng顧客CD As Long
        Dim str顧客名 As String
        Dim int有効区分 As en有効
        ''' <summary>
        ''' 0 builds one tab per distinct first kana found in the table; any other value builds
        ''' fixed tabs of five kana each.
        ''' </summary>
        Dim intTabMode As Integer
        ''' <summary>
        ''' True only after a row is chosen or the external program reports status 0; the close path
        ''' and Init_Form reset it to False.
        ''' </summary>
        Dim bln確定 As Boolean
        Dim intAppTYPE As EN_AppType
    End Structure

    ''' <summary>
    ''' Read by Set_List: en有効のみ keeps 有効FLG 0 (NULL counts as 0), en無効のみ keeps 1, and en全て adds no
    ''' condition.
    ''' </summary>
    Enum en有効 As Integer
        en有効のみ = 0
        en無効のみ = 1
        en全て = 2
    End Enum
    ''' <summary>
    ''' Chooses the column names: CRMIA uses カナ氏名 and 漢字氏名, while PETAT uses KANA and 顧客名.
    ''' </summary>
    Enum EN_AppType As Integer
        CRMIA = 0
        PETAT = 1
    End Enum
#End Region

#Region "Property Define"
    Public WriteOnly Property 会社CD() As Integer
        Set(value As Integer)
            m_Local.int会社CD = value
        End Set
    End Property
    Public WriteOnly Property ConnectionString() As String
        Set(value As String)
            m_Local.strConnectionString = value
        End Set
    End Property
    Public WriteOnly Property AppTitle() As String
        Set(value As String)
            m_Local.strAppTitle = value
        End Set
    End Property
    Public WriteOnly Property AppTYPE() As EN_AppType
        Set(value As EN_AppType)
            m_Local.intAppTYPE = value
        End Set
    End Property
    Public WriteOnly Property 有効区分() As en有効
        Set(value As en有効)
            m_Local.int有効区分 = value
        End Set
    End Property
    ''' <summary>
    ''' Only changes the button's visibility; a hidden button's handler can still run through F2,
    ''' because PerformClick is called on it.
    ''' </summary>
    Public WriteOnly Property 新規登録() As Boolean
        Set(value As Boolean)
            btn_新規登録.Visible = value
        End Set
    End Property

    Public WriteOnly Property 編集() As Boolean
        Set(value As Boolean)
            btn_編集.Visible = value
        End Set
    End Property

    Public WriteOnly Property TabMode() As Integer
        Set(value As Integer)
            m_Local.intTabMode = value
        End Set
    End Property

    ''' <summary>
    ''' Meaningful only when 確定 is True; the close path sets it to 0.
    ''' </summary>
    Public ReadOnly Property 顧客CD() As Long
        Get
            Return m_Local.lng顧客CD
        End Get
    End Property
    Public ReadOnly Property 顧客名() As String
        Get
            Return m_Local.str顧客名
        End Get
    End Property
    Public ReadOnly Property 確定() As Boolean
        Get
            Return m_Local.bln確定
        End Get
    End Property
#End Region

#Region "Variable Define"
    ''' <summary>
    ''' Holds the caller's settings as well as the return values, so every setter and every handler
    ''' shares this one structure.
    ''' </summary>
    Private m_Local As STRUCT_LOCAL             '・ローカル変数
    Private m_clsICF As New cls_PelnotraCommonFunction
    Private m_clsLog As New cls_Log
#End Region

#Region "Methods"

    Private Sub Init_Form()
        Dim sqlCmd As System.Data.SqlClient.SqlCommand
        Dim sqlCon As System.Data.SqlClient.SqlConnection
        Dim sqlRdr As System.Data.SqlClient.SqlDataReader
        Dim stSQL As String = ""

        ' メッセージエリア設定
        m_clsICF.SetRegionToLabel(lbl_Message)
        ' SetRegionToLabel is passed the message label before its text is set.
        lbl_Message.Text = "顧客を選択して、【選択(F1)】ボタンをクリックしてください"

        ' 一覧クリア
        dgv_一覧.Rows.Clear()
        dgv_一覧.ClearSelection()

        ' 戻り値初期化
        m_Local.bln確定 = False

        ' Keeps only the tab titled "全て"; TabControl1_Click treats index 0 as the unfiltered list,
        ' so this tab needs to stay first.
        For Each tp As TabPage In TabControl1.TabPages
            If tp.Text <> "全て" Then
                TabControl1.TabPages.Remove(tp)
            End If
        Next

        ' In this mode each tab title is the first character of the kana column plus "行", and
        ' TabControl1_Click takes that character back with Substring(0, 1).
        If m_Local.intTabMode = 0 Then
            ' SQL生成
            If m_Local.intAppTYPE = EN_AppType.CRMIA Then
                stSQL += " SELECT DISTINCT LEFT(カナ氏名,1) AS カナ "
                stSQL += " FROM "
                stSQL += " M_10_顧客 "
                stSQL += " ORDER BY "
                stSQL += " カナ"
            Else
                stSQL += " SELECT DISTINCT LEFT(KANA,1) AS カナ "
                stSQL += " FROM "
                stSQL += " M_10_顧客 "
                stSQL += " ORDER BY "
                stSQL += " カナ"
            End If
            sqlCon = New System.Data.SqlClient.SqlConnection(m_Local.strConnectionString)
            sqlCmd = New System.Data.SqlClient.SqlCommand(stSQL, sqlCon)
            sqlCon.Open()
            sqlRdr = sqlCmd.ExecuteReader()
            While sqlRdr.Read()
                Dim tp As New TabPage
                tp.Text = sqlRdr("カナ") & "行"
                TabControl1.TabPages.Add(tp)
                TabControl1.TabStop = False
            End While
            sqlRdr.Close()
            sqlCmd.Dispose()
            sqlCmd = Nothing
            sqlCon.Close()
            sqlCon = Nothing
        Else
            ' Read in blocks of five; the spaces pad the rows that have fewer than five kana, so
            ' every block stays exactly five characters long.
            Dim stKANA1 As String = "ｱｲｳｴｵｶｷｸｹｺｻｼｽｾｿﾀﾁﾂﾃﾄﾅﾆﾇﾈﾉﾊﾋﾌﾍﾎﾏﾐﾑﾒﾓﾔ ﾕ ﾖﾗﾘﾙﾚﾛﾜ ｦ ﾝ"
            For iLoop As Integer = 0 To stKANA1.Length - 1 Step 5
                Dim tp As New TabPage
                tp.Text = stKANA1.Substring(iLoop, 1) & "行"
                ' The whole five-character block becomes the Tag, and TabControl1_Click passes it
                ' to Set_List as the filter string.
                tp.Tag = stKANA1.Substring(iLoop, 5)
                TabControl1.TabPages.Add(tp)
                TabControl1.TabStop = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds a parameterized query for customers that are not deleted, filtered by kana and 有効区分,
    ''' and fills the grid from it; an empty strKANA adds no kana condition, which is how the "全て"
    ''' tab lists everyone.
    ''' </summary>
    Private Sub Set_List(ByVal strKANA As String)
        Dim sqlCmd As System.Data.SqlClient.SqlCommand
        Dim sqlCon As System.Data.SqlClient.SqlConnection
        Dim sqlRdr As System.Data.SqlClient.SqlDataReader
        Dim stSQL As String = ""
        Dim stList(6) As String
        Dim lstKANA As New List(Of String)

        ' SQL生成（共通部分）
        stSQL += " SELECT "
        stSQL += " 顧客CD,"
        stSQL += " 漢字氏名 AS 顧客名,"
        stSQL += " カナ氏名 AS KANA,"
        stSQL += " 生年月日,"
        stSQL += " TEL,"
        stSQL += " 携帯"
        stSQL += " FROM "
        stSQL += " M_10_顧客"
        stSQL += " WHERE"
        stSQL += "  ISNULL(削除済FLG,0)=0 "
        If m_Local.intTabMode = 0 Then
            If strKANA.Length > 0 Then
                ' In DB-tab mode the whole string is one prefix, so for example "ｱ" matches every
                ' kana name that starts with ｱ.
                stSQL += " AND カナ氏名 LIKE @KANA0 + '%'"
                lstKANA.Add(strKANA)
            End If
        Else
            If strKANA.Length > 0 Then
                stSQL += " AND ("
                ' Each character becomes its own parameter and gets three OR'd LIKE terms: a bare
                ' prefix, and a prefix followed by ﾞ or ﾟ. A block such as "ｱｲｳｴｵ" therefore
                ' yields @KANA0 to @KANA4 and 15 terms.
                For iLoop As Integer = 0 To strKANA.Length - 1
                    If iLoop = 0 Then
                        stSQL += " カナ氏名 LIKE @KANA" & iLoop & " + '%'"
                        stSQL += " OR カナ氏名 LIKE @KANA" & iLoop & " + 'ﾞ%'"
                        stSQL += " OR カナ氏名 LIKE @KANA" & iLoop & " + 'ﾟ%'"
                    Else
                        stSQL += " OR カナ氏名 LIKE @KANA" & iLoop & " + '%'"
                        stSQL += " OR カナ氏名 LIKE @KANA" & iLoop & " + 'ﾞ%'"
                        stSQL += " OR カナ氏名 LIKE @KANA" & iLoop & " + 'ﾟ%'"
                    End If
                    ' The list order matches the parameter index used in the SQL, and the loop at
                    ' 234 depends on this to bind @KANAn to the right character.
                    lstKANA.Add(strKANA.Substring(iLoop, 1))
                Next
                stSQL += ")"
            End If
        End If

        Select Case m_Local.int有効区分
            Case en有効.en有効のみ
                stSQL += " AND ISNULL(有効FLG,0) = 0"
            Case en有効.en無効のみ
                stSQL += " AND ISNULL(有効FLG,0) = 1"
        End Select

        stSQL += " ORDER BY"
        stSQL += " カナ氏名"

        If m_Local.intAppTYPE = EN_AppType.PETAT Then
            ' The replacement also rewrites the aliases ("顧客名 AS 顧客名", "KANA AS KANA"), so the
            ' reader columns have the same names for both app types.
            stSQL = stSQL.Replace("漢字氏名", "顧客名")
            stSQL = stSQL.Replace("カナ氏名", "KANA")
        End If

        ' 一覧表示用データ取得
        sqlCon = New System.Data.SqlClient.SqlConnection(m_Local.strConnectionString)
        sqlCon.Open()
        sqlCmd = New System.Data.SqlClient.SqlCommand(stSQL, sqlCon)
        For iParam As Integer = 0 To lstKANA.Count - 1
            sqlCmd.Parameters.AddWithValue("@KANA" & iParam, lstKANA(iParam))
        Next
        sqlRdr = sqlCmd.ExecuteReader()
        sqlCmd.Dispose()

        ' 一覧クリア
        dgv_一覧.Rows.Clear()

        While sqlRdr.Read

            ' The readers use the aliases from the SELECT, so these names stay fixed whatever the
            ' app type.
            stList(0) = sqlRdr.Item("顧客CD").ToString()                                            ' 顧客CD
            stList(1) = sqlRdr.Item("顧客名").ToString()                                            ' 顧客名
            stList(2) = sqlRdr.Item("KANA").ToString()                                           ' カナ氏名
            ' The birth date is formatted as a number, so a value such as 19800115 becomes
            ' "1980/01/15" and then, as a date, "1980年01月15日". Anything that does not form a valid
            ' date shows blank.
            If IsDate(Format(Val(sqlRdr.Item("生年月日").ToString), "0000/00/00")) Then   ' 生年月日
                stList(3) = Format(CDate(Format(Val(sqlRdr.Item("生年月日").ToString), "0000/00/00")), "yyyy年MM月dd日")
            Else
                stList(3) = ""
            End If
            stList(4) = sqlRdr.Item("TEL").ToString()                                               ' 電話番号
            stList(5) = sqlRdr.Item("携帯").ToString()                                              ' 携帯

            ' The cells are added in grid column order; the select and edit paths read the code
            ' from column 0 and the name from column 1.
            dgv_一覧.Rows.Add(stList(0), stList(1), stList(2), stList(3), stList(4), stList(5))
        End While
        sqlRdr.Close()
        sqlCon.Close()
        ' 行が選択されないように
        dgv_一覧.ClearSelection()

        lbl_登録件数.Text = String.Format("登録件数　{0,3:##0}　件", dgv_一覧.RowCount)

    End Sub
#End Region


    ''' <summary>
    ''' Sends the function keys through PerformClick, so the keyboard runs the same handler as the
    ''' mouse; Escape and F12 both close without a result.
    ''' </summary>
    Private Sub Dia_顧客検索_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1            ' 選択
                btn_選択.PerformClick()
            Case Keys.F2            ' 新規登録
                btn_新規登録.PerformClick()
            Case Keys.F3
                btn_編集.PerformClick()
            Case Keys.F12           ' 閉じる
                btn_閉じる.PerformClick()
            Case Keys.Escape
                btn_閉じる.PerformClick()
        End Select

    End Sub

    Private Sub Dia_顧客検索_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' DBへの接続文字列が未設定ならば表示させない
        If m_Local.strConnectionString = "" Then
            MsgBox("ConnectionStringが設定されていません")
            Me.Close()
            Exit Sub
        End If

        ' Init_Form must run first: it resets 確定 and builds the tabs that TabControl1_Click later
        ' reads.
        Init_Form()

        ' 一覧表示
        Set_List("")
    End Sub

    ''' <summary>
    ''' Dispatches on the late-bound control name, so renaming any of these buttons means renaming
    ''' the matching Case string.
    ''' </summary>
    Private Sub btnFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_選択.Click, btn_閉じる.Click, btn_編集.Click, btn_新規登録.Click
        Dim intIDX As Integer
        Select Case sender.name
            Case "btn_選択"
                If dgv_一覧.RowCount > 0 Then
                    ' Uses the row of the current cell, not the grid's selection, because Set_List
                    ' clears the selection after filling the grid.
                    intIDX = dgv_一覧.CurrentCell.RowIndex
                    m_Local.bln確定 = True
                    ' Val turns the text in column 0 back into a number for the Long result.
                    m_Local.lng顧客CD = Val(dgv_一覧(0, intIDX).Value)
                    m_Local.str顧客名 = dgv_一覧(1, intIDX).Value
                    Me.Close()
                Else
                    MessageBox.Show("有効な行が選択されていません。", "確認 - " & m_Local.strAppTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            ' Clears all three return values so that a caller checking 確定 sees that nothing was
            ' chosen.
            Case "btn_閉じる"
                m_Local.bln確定 = False
                m_Local.lng顧客CD = 0
                m_Local.str顧客名 = ""
                Me.Close()

            Case "btn_新規登録", "btn_編集"
                Dim stIniPath As String = System.Windows.Forms.Application.StartupPath
                Dim st顧客CD As String = ""
                Dim st顧客名 As String = ""

                ' 編集は選択行の顧客を渡して、"02" で起動する
                If sender.name = "btn_編集" Then
                    If dgv_一覧.RowCount = 0 Then
                        MessageBox.Show("有効な行が選択されていません。", "確認 - " & m_Local.strAppTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    intIDX = dgv_一覧.CurrentCell.RowIndex
                    st顧客CD = dgv_一覧(0, intIDX).Value
                    st顧客名 = dgv_一覧(1, intIDX).Value
                End If

                ' The keys are reset before launch (for an edit, to the selected row) so values left
                ' from an earlier run are never read back. 検索STS stays 1 unless the registration
                ' program writes 0.
                WritePrivateProfileString("CRM9210", "検索顧客CD", st顧客CD, stIniPath & "\process.ini")
                WritePrivateProfileString("CRM9210", "検索顧客名", st顧客名, stIniPath & "\process.ini")
                WritePrivateProfileString("CRM9210", "検索STS", "1", stIniPath & "\process.ini")

                'CRM9210起動
                With New System.Diagnostics.Process()

                    'プロセスにプロパティをセットする
                    .StartInfo.FileName = "CRM9210_カウンセリング登録.exe"

                    ' "01" means new registration and "02" means edit; the choice follows only
                    ' from whether a customer code was taken from the grid.
                    .StartInfo.Arguments = If(st顧客CD = "", "01", "02")

                    '起動終了を監視する
                    .EnableRaisingEvents = True

                    'CRM9210を起動
                    .Start()

                    'プロセスの完全終了を待つ
                    .WaitForExit()

                    '終了ステータスが0なら正常完了
                    If GetPrivateProfileInt("CRM9210", "検索STS", 1, stIniPath & "\process.ini") = 0 Then

                        ' The Integer from the ini read widens to Long; a missing key gives 0.
                        m_Local.lng顧客CD = GetPrivateProfileInt("CRM9210", "検索顧客CD", 0, stIniPath & "\process.ini")
                        m_Local.bln確定 = True

                        Dim s As New System.Text.StringBuilder(256)

                        ' The buffer holds 256, so up to 255 characters of the name are read
                        ' (255 bytes of UTF-8 under Mono).
                        GetPrivateProfileString("CRM9210", "検索顧客名", "", s, s.Capacity, stIniPath & "\process.ini")
                        m_Local.str顧客名 = s.ToString()

                        ' The dialog closes only on status 0; on any other status it stays open
                        ' and the grid is not refreshed.
                        Me.Close()

                    End If

                    'プロセスを解放する
                    .Dispose()

                End With

        End Select

    End Sub

    ''' <summary>
    ''' Double-click and Enter both go through the same select path as F1, including its empty-grid
    ''' check.
    ''' </summary>
    Private Sub dgv_一覧_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_一覧.CellDoubleClick
        btn_選択.PerformClick()

    End Sub

    Private Sub dgv_一覧_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_一覧.KeyDown

        Select Case e.KeyCode
            Case Keys.Enter            ' 選択
                btn_選択.PerformClick()
        End Select

    End Sub

    ''' <summary>
    ''' The setter properties must be used after construction and before Show, because Load reads
    ''' them immediately.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'ローカル変数の初期化
        m_Local.int会社CD = 0
        m_Local.lng顧客CD = 0
        m_Local.str顧客名 = ""

    End Sub

    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        ' Index 0 is the tab kept by Init_Form, so it loads the full list with no kana filter.
        If TabControl1.SelectedIndex = 0 Then
            Set_List("")
        Else
            If m_Local.intTabMode = 0 Then
                ' In DB-tab mode the tab has no Tag, so the filter is recovered from the first
                ' character of the title.
                Set_List(TabControl1.SelectedTab.Text.Substring(0, 1))
            Else
                ' In fixed-tab mode the five-character block stored in the Tag becomes the filter
                ' string, and Set_List expands each of its characters into LIKE terms.
                Set_List(TabControl1.SelectedTab.Tag)
            End If
        End If
    End Sub

End Class
