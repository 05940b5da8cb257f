' 顧客検索ダイアログの使用例です。
' 引数は プロパティ名=値 の形で渡します。（例: ConnectionString="Data Source=127.0.0.1,14330;User ID=sa;Password=x" AppTYPE=1 TabMode=1 有効区分=2 新規登録=True 編集=True）
Module Program

    <STAThread>
    Sub Main(ByVal args() As String)
        Dim dlg As New Dia_顧客検索

        dlg.AppTitle = "顧客検索サンプル"
        For Each stArg As String In args
            Dim stKV() As String = stArg.Split(New Char() {"="c}, 2)
            CallByName(dlg, stKV(0), CallType.Set, stKV(1))
        Next
        dlg.ShowDialog()

        Console.WriteLine("確定={0} 顧客CD={1} 顧客名={2}", dlg.確定, dlg.顧客CD, dlg.顧客名)
    End Sub

End Module
