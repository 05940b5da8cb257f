<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The assembly attribute above runs these tests one at a time, so the windows RunExample looks for
''' and the boxes CatchMessageBoxes closes come only from the test in progress.
''' </summary>
Public Class DialogTests

    Private Function NewDialog(Optional ByVal stSchema As String = "CRMIA") As Dia_顧客検索
        Dim dlg As New Dia_顧客検索
        dlg.ConnectionString = ConnectionString(stSchema)
        dlg.AppTitle = "テスト"
        ' Only PETAT changes AppTYPE; any other schema name keeps the dialog's default AppTYPE.
        If stSchema = "PETAT" Then dlg.AppTYPE = Dia_顧客検索.EN_AppType.PETAT
        Return dlg
    End Function

    Private Function Tabs(ByVal dlg As Form) As String
        Return String.Join("|", Find(Of TabControl)(dlg, "TabControl1").TabPages.Cast(Of TabPage).Select(Function(tp) tp.Text))
    End Function

    <Fact>
    Public Sub OpensWithMessageTabsAndList()
        Dim stSeen As String = ""
        Open(NewDialog(), Sub(dlg) stSeen = Find(Of Label)(dlg, "lbl_Message").Text & "/" & Tabs(dlg) & "/" & Find(Of Label)(dlg, "lbl_登録件数").Text & "/" & Column(dlg, 1))
        ' Expects six rows ordered by kana reading rather than by code, and tabs only for kana
        ' rows present in the data.
        Assert.Equal("顧客を選択して、【選択(F1)】ボタンをクリックしてください/全て|ｱ行|ｲ行|ｻ行|ﾊ行|ﾋ行|ﾔ行/登録件数　  6　件/阿部|浜田花子|馬場一郎|朴次郎|平田|山田太郎", stSeen)
    End Sub

    <Fact>
    Public Sub RefusesToOpenWithoutConnectionString()
        Dim lstMessage As New List(Of String)
        Dim dlg As New Dia_顧客検索
        Using CatchMessageBoxes(lstMessage)
            dlg.ShowDialog()
        End Using
        ' Exactly one message box must appear, and the dialog must end without a choice.
        Assert.Single(lstMessage)
        Assert.StartsWith("ConnectionStringが設定されていません|", lstMessage(0))
        Assert.False(dlg.確定)
    End Sub

    ''' <summary>
    ''' Active rows are codes 7, 2, 3, 4, 8 and 1, the inactive one is 5, and 全て lists both in kana
    ''' order; code 6 appears in none, and only code 1 has a birth date.
    ''' </summary>
    <Theory>
    <InlineData(Dia_顧客検索.en有効.en有効のみ, "7|2|3|4|8|1", "|||||1980年01月15日")>
    <InlineData(Dia_顧客検索.en有効.en無効のみ, "5", "")>
    <InlineData(Dia_顧客検索.en有効.en全て, "7|5|2|3|4|8|1", "||||||1980年01月15日")>
    Public Sub ListsByActiveFlagByKanaWithoutDeletedRows(ByVal 有効区分 As Dia_顧客検索.en有効, ByVal stCodes As String, ByVal stBirthDates As String)
        Dim dlg As Dia_顧客検索 = NewDialog()
        Dim stSeen As String = ""
        dlg.有効区分 = 有効区分
        Open(dlg, Sub() stSeen = Column(dlg, 0) & "/" & Column(dlg, 3) & "/" & Find(Of Label)(dlg, "lbl_登録件数").Text)
        Assert.Equal(stCodes & "/" & stBirthDates & "/" & String.Format("登録件数　{0,3}　件", stCodes.Split("|"c).Length), stSeen)
    End Sub

    <Theory>
    <InlineData("CRMIA")>
    <InlineData("PETAT")>
    Public Sub KanaTabsFromDataFilterTheList(ByVal stSchema As String)
        Dim stSeen As String = ""
        Open(NewDialog(stSchema), Sub(dlg)
                                      ' In both schemas ﾊ行 narrows the list to codes 2, 3 and 4,
                                      ' whose readings start ﾊ, ﾊﾞ and ﾊﾟ; 全て then brings back all
                                      ' six rows.
                                      ClickTab(dlg, "ﾊ行")
                                      stSeen = Tabs(dlg) & "/" & Column(dlg, 0) & "/" & Column(dlg, 1) & "/" & Column(dlg, 2)
                                      ClickTab(dlg, "全て")
                                      stSeen &= "/" & Column(dlg, 0)
                                  End Sub)
        Assert.Equal("全て|ｱ行|ｲ行|ｻ行|ﾊ行|ﾋ行|ﾔ行/2|3|4/浜田花子|馬場一郎|朴次郎/ﾊﾏﾀﾞﾊﾅｺ|ﾊﾞﾊﾞｲﾁﾛｳ|ﾊﾟｸｼﾞﾛｳ/7|2|3|4|8|1", stSeen)
    End Sub

    <Fact>
    Public Sub KanaRowTabsListTheWholeRowWithVoicedMarks()
        Dim dlg As Dia_顧客検索 = NewDialog()
        Dim stSeen As String = ""
        ' TabMode 1 shows every kana row from ｱ to ﾜ with or without data, and its ﾊ行 also takes
        ' code 8 (平田), which the default mode lists under a separate ﾋ行 tab.
        dlg.TabMode = 1
        Open(dlg, Sub()
                      ClickTab(dlg, "ﾊ行")
                      stSeen = Tabs(dlg) & "/" & Column(dlg, 0)
                  End Sub)
        Assert.Equal("全て|ｱ行|ｶ行|ｻ行|ﾀ行|ﾅ行|ﾊ行|ﾏ行|ﾔ行|ﾗ行|ﾜ行/2|3|4|8", stSeen)
    End Sub

    <Theory>
    <InlineData("選択")>
    <InlineData("F1")>
    <InlineData("Enter")>
    <InlineData("ダブルクリック")>
    Public Sub ChoosesTheCurrentRow(ByVal stWay As String)
        Dim dlg As Dia_顧客検索 = NewDialog()
        Dim blnClosed As Boolean = Open(dlg, Sub()
                                                 Dim grid As DataGridView = Find(Of DataGridView)(dlg, "dgv_一覧")
                                                 ' Column 0 of row 1 is the second listed row: code
                                                 ' 2, 浜田花子.
                                                 grid.CurrentCell = grid(0, 1)
                                                 Select Case stWay
                                                     Case "選択"
                                                         Find(Of Button)(dlg, "btn_選択").PerformClick()
                                                     Case "ダブルクリック"
                                                         ' Double-clicks 5 pixels inside the name cell of
                                                         ' that same row.
                                                         ClickAt(grid, grid.GetCellDisplayRectangle(1, 1, False).Location + New Drawing.Size(5, 5), 2)
                                                     Case Else
                                                         PressKey(grid, If(stWay = "F1", Keys.F1, Keys.Enter))
                                                 End Select
                                             End Sub)
        Assert.Equal("True/True/2/浜田花子", String.Join("/", blnClosed, dlg.確定, dlg.顧客CD, dlg.顧客名))
    End Sub

    <Theory>
    <InlineData("btn_選択")>
    <InlineData("btn_編集")>
    Public Sub WarnsAndStaysWhenChoosingFromAnEmptyList(ByVal stButton As String)
        Dim lstMessage As New List(Of String)
        Dim dlg As Dia_顧客検索 = NewDialog()
        dlg.編集 = True
        Dim blnClosed As Boolean = Open(dlg, Sub()
                                                 ' ｲ行 is offered as a tab, but none of the listed
                                                 ' rows falls under it, so the list is empty when the
                                                 ' button is clicked.
                                                 ClickTab(dlg, "ｲ行")
                                                 Using CatchMessageBoxes(lstMessage)
                                                     Find(Of Button)(dlg, stButton).PerformClick()
                                                 End Using
                                             End Sub)
        Assert.False(blnClosed)
        ' The title is "確認 - " followed by AppTitle.
        Assert.Equal({"有効な行が選択されていません。|確認 - テスト"}, lstMessage)
        Assert.False(dlg.確定)
    End Sub

    <Theory>
    <InlineData(Keys.None)>
    <InlineData(Keys.F12)>
    <InlineData(Keys.Escape)>
    Public Sub ClosesWithNothingChosen(ByVal key As Keys)
        Dim dlg As Dia_顧客検索 = NewDialog()
        Dim blnClosed As Boolean = Open(dlg, Sub()
                                                 ' Keys.None stands for clicking the close button
                                                 ' instead of pressing a key.
                                                 If key = Keys.None Then
                                                     Find(Of Button)(dlg, "btn_閉じる").PerformClick()
                                                 Else
                                                     PressKey(Find(Of DataGridView)(dlg, "dgv_一覧"), key)
                                                 End If
                                             End Sub)
        ' Closing without a choice leaves 確定 False, 顧客CD 0 and 顧客名 empty.
        Assert.Equal("True/False/0/", String.Join("/", blnClosed, dlg.確定, dlg.顧客CD, dlg.顧客名))
    End Sub

    ''' <summary>
    ''' With a name, the CRM9210 stub writes code 9 and the name, and the dialog returns them and
    ''' closes after F2, so Escape is never pressed; with no name it writes nothing, and Escape
    ''' closes the dialog unconfirmed.
    ''' </summary>
    <Theory>
    <InlineData("新しいお客様の名前はとても長い名前です", "F2 確定=True 顧客CD=9 顧客名=新しいお客様の名前はとても長い名前です")>
    <InlineData("", "F2 Escape 確定=False 顧客CD=0 顧客名=")>
    Public Sub RegistersANewCustomerThroughCRM9210(ByVal st顧客名 As String, ByVal stExpected As String)
        Assert.Equal(stExpected, RunExample("9", st顧客名, "新規登録=True", "F2", "Escape"))
    End Sub

    <Fact>
    Public Sub EditsTheSelectedCustomerThroughCRM9210()
        ' With an empty code the CRM9210 stub keeps the 検索顧客CD already in process.ini; the test
        ' expects 7, the first listed row, together with the edited name.
        Assert.Equal("F3 確定=True 顧客CD=7 顧客名=阿部（編集後）", RunExample("", "阿部（編集後）", "編集=True", "F3", "Escape"))
    End Sub

End Class
