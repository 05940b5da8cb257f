' -----------------------------------------------------------
' CRM9210_カウンセリング登録.exe の代わり（スタブ）です。本物の登録画面ではありません。
' 顧客検索ダイアログが読むとおりに、自分のフォルダの process.ini の [CRM9210] に結果を書きます。
' 環境変数 CRM9210_NAME に顧客名があれば、検索STS=0、検索顧客CD（CRM9210_CD。なければ書かれている値のまま）、
' 検索顧客名 を書きます。顧客名がなければ何も書きません（利用者が取り消したとき）。
' -----------------------------------------------------------
Module CRM9210

    Sub Main()
        Dim stName As String = Environment.GetEnvironmentVariable("CRM9210_NAME")
        Dim stCD As String = Environment.GetEnvironmentVariable("CRM9210_CD")
        If String.IsNullOrEmpty(stName) Then Exit Sub

        Dim stIniPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "process.ini")
        Dim lstLine As New List(Of String)(File.ReadAllLines(stIniPath))
        WriteKey(lstLine, "検索STS", "0")
        If Not String.IsNullOrEmpty(stCD) Then WriteKey(lstLine, "検索顧客CD", stCD)
        WriteKey(lstLine, "検索顧客名", stName)
        File.WriteAllLines(stIniPath, lstLine)
    End Sub

    ' キーの行を書き換えます。ダイアログが起動前に3つのキーを書くので、行は必ずあります。
    Private Sub WriteKey(ByVal lstLine As List(Of String), ByVal stKey As String, ByVal stValue As String)
        lstLine(lstLine.FindIndex(Function(l) l.StartsWith(stKey & "="))) = stKey & "=" & stValue
    End Sub

End Module
