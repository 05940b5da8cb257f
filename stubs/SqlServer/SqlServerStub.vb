' -----------------------------------------------------------
' SQL Server の代わり（スタブ）です。本物の SQL Server ではありません。
' 127.0.0.1 の指定ポートで、顧客検索ダイアログの SqlClient が使う分だけの TDS 7.4 を話し、
' 受け取った SQL を SQLite（Mono.Data.Sqlite）のデータベースファイルで実行します。
' T-SQL のうち SQLite にないもの（ISNULL(a,b)、LEFT(s,n)、文字列 + 文字列）だけを書き換えます。
' 使い方: mono SqlServerStub.exe ポート DBファイル [起動時に実行する.sql ...]
' -----------------------------------------------------------
Public Module SqlServerStub

    ' 照合順序（SQL_Latin1_General_CP1_CI_AS）。列はすべて NVARCHAR で返すので文字コードには使われません。
    Private ReadOnly m_bytCollation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(ByVal args() As String)
        Dim stConnectionString As String = "Data Source=" & args(1)

        ' 起動時の .sql（スキーマ、データ）を実行
        Using sqlCon As New SqliteConnection(stConnectionString)
            sqlCon.Open()
            For iLoop As Integer = 2 To args.Length - 1
                Using sqlCmd As New SqliteCommand(File.ReadAllText(args(iLoop)), sqlCon)
                    sqlCmd.ExecuteNonQuery()
                End Using
            Next
        End Using

        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SqlServerStub: 127.0.0.1," & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim th As New Thread(Sub() Serve(client, stConnectionString))
            th.IsBackground = True
            th.Start()
        Loop
    End Sub

    ' 1つの接続を処理します。
    Private Sub Serve(ByVal client As TcpClient, ByVal stConnectionString As String)
        Using stream As NetworkStream = client.GetStream(), sqlCon As New SqliteConnection(stConnectionString)
            sqlCon.Open()
            Do
                Dim intType As Integer
                Dim msg() As Byte = ReadMessage(stream, intType)
                If msg Is Nothing Then Exit Do
                ' Message types other than these four, such as an attention request, are read and
                ' dropped with no reply, whereas SQL Server answers each one.
                Select Case intType
                    Case &H12       ' PRELOGIN: VERSION 16.0 と ENCRYPTION 0x02（暗号化なし）
                        SendMessage(stream, {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                    Case &H10       ' LOGIN7: どのログインも受け付ける
                        SendMessage(stream, LoginAck())
                    Case &H1        ' SQL バッチ
                        Dim intHeaders As Integer = BitConverter.ToInt32(msg, 0)
                        SendMessage(stream, Execute(sqlCon, Encoding.Unicode.GetString(msg, intHeaders, msg.Length - intHeaders), New List(Of Object())))
                    Case &H3        ' RPC（sp_executesql）
                        Dim lstParam As List(Of Object()) = ReadRpcParameters(msg)
                        ' The procedure ID or name is never checked: every RPC is run as
                        ' sp_executesql, taking parameter 0 as the statement and dropping
                        ' parameter 1, the parameter declarations.
                        SendMessage(stream, Execute(sqlCon, lstParam(0)(1), lstParam.GetRange(2, lstParam.Count - 2)))
                End Select
            Loop
        End Using
        client.Close()
    End Sub

    ' パケットを EOM まで読み、1つのメッセージにします。接続が閉じられたら Nothing を返します。
    Private Function ReadMessage(ByVal stream As Stream, ByRef intType As Integer) As Byte()
        Dim buf As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadExact(stream, header) Then Return Nothing
            Dim body((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadExact(stream, body) Then Return Nothing
            buf.Write(body, 0, body.Length)
            intType = header(0)
        Loop Until (header(1) And 1) = 1
        Return buf.ToArray()
    End Function

    Private Function ReadExact(ByVal stream As Stream, ByVal buf() As Byte) As Boolean
        Dim intRead As Integer = 0
        While intRead < buf.Length
            Dim n As Integer = stream.Read(buf, intRead, buf.Length - intRead)
            If n <= 0 Then Return False
            intRead += n
        End While
        Return True
    End Function

    ' 応答（表形式の結果、種別 0x04）を 4096 バイト以下のパケットに分けて送ります。
    Private Sub SendMessage(ByVal stream As Stream, ByVal data() As Byte)
        Dim intPos As Integer = 0
        Dim intPacket As Integer = 1
        Do
            Dim intLen As Integer = Math.Min(data.Length - intPos, 4088)
            Dim blnLast As Boolean = (intPos + intLen = data.Length)
            Dim header() As Byte = {4, If(blnLast, 1, 0), CByte((intLen + 8) \ 256), CByte((intLen + 8) Mod 256), 0, 0, CByte(intPacket Mod 256), 0}
            stream.Write(header, 0, 8)
            stream.Write(data, intPos, intLen)
            intPos += intLen
            intPacket += 1
        Loop Until intPos = data.Length
    End Sub

    Private Function LoginAck() As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        ' ENVCHANGE 7（照合順序）
        w.Write(CByte(&HE3)) : w.Write(CShort(8)) : w.Write(CByte(7)) : w.Write(CByte(5)) : w.Write(m_bytCollation) : w.Write(CByte(0))
        ' LOGINACK（TDS 7.4）
        Dim stName As String = "SqlServerStub"
        w.Write(CByte(&HAD)) : w.Write(CShort(10 + stName.Length * 2)) : w.Write(CByte(1))
        w.Write(New Byte() {&H74, 0, 0, 4}) : WriteBVarChar(w, stName) : w.Write(New Byte() {16, 0, 0, 0})
        WriteDone(w, 0, 0)
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    ' RPC の引数を {名前, 値} の並びで返します。NVARCHAR（0xE7）だけを読みます。
    Private Function ReadRpcParameters(ByVal msg() As Byte) As List(Of Object())
        Dim lstParam As New List(Of Object())
        Dim p As Integer = BitConverter.ToInt32(msg, 0)
        p += If(BitConverter.ToUInt16(msg, p) = &HFFFF, 4, 2 + BitConverter.ToUInt16(msg, p) * 2)    ' ProcID または名前
        p += 2                                                                                      ' OptionFlags
        While p < msg.Length
            Dim stName As String = Encoding.Unicode.GetString(msg, p + 1, msg(p) * 2)
            p += 1 + msg(p) * 2 + 1                                                                 ' 名前と StatusFlags
            If msg(p) <> &HE7 Then Throw New NotSupportedException("型 0x" & Hex(msg(p)))
            Dim intMax As Integer = BitConverter.ToUInt16(msg, p + 1)
            p += 8                                                                                  ' 型、最大長、照合順序
            Dim stValue As String = Nothing
            If intMax = &HFFFF Then
                ' PLP: 全長（8バイト）の後に、長さ（4バイト）付きのチャンクが長さ0まで続く
                Dim blnNull As Boolean = (BitConverter.ToInt64(msg, p) = -1)
                p += 8
                Dim sb As New StringBuilder
                Do Until blnNull
                    Dim intLen As Integer = BitConverter.ToInt32(msg, p)
                    p += 4
                    If intLen = 0 Then Exit Do
                    sb.Append(Encoding.Unicode.GetString(msg, p, intLen))
                    p += intLen
                Loop
                If Not blnNull Then stValue = sb.ToString()
            Else
                Dim intLen As Integer = BitConverter.ToUInt16(msg, p)
                p += 2
                If intLen <> &HFFFF Then
                    stValue = Encoding.Unicode.GetString(msg, p, intLen)
                    p += intLen
                End If
            End If
            lstParam.Add(New Object() {stName, stValue})
        End While
        Return lstParam
    End Function

    ' SQL を SQLite で実行し、結果セット（COLMETADATA、ROW、DONE）か ERROR を返します。
    Private Function Execute(ByVal sqlCon As SqliteConnection, ByVal stSQL As String, ByVal lstParam As List(Of Object())) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Try
            Using sqlCmd As New SqliteCommand(ToSQLite(stSQL), sqlCon)
                For Each param As Object() In lstParam
                    sqlCmd.Parameters.AddWithValue(param(0), param(1))
                Next
                Using sqlRdr As SqliteDataReader = sqlCmd.ExecuteReader()
                    Dim lstRow As New List(Of Object())
                    While sqlRdr.Read()
                        Dim row(sqlRdr.FieldCount - 1) As Object
                        sqlRdr.GetValues(row)
                        lstRow.Add(row)
                    End While
                    If sqlRdr.FieldCount = 0 Then
                        WriteDone(w, &H10, sqlRdr.RecordsAffected)
                    Else
                        ' 整数だけの列は INTN（8バイト）、それ以外は NVARCHAR で返す
                        Dim blnInt(sqlRdr.FieldCount - 1) As Boolean
                        w.Write(CByte(&H81)) : w.Write(CShort(sqlRdr.FieldCount))
                        For iCol As Integer = 0 To sqlRdr.FieldCount - 1
                            Dim c As Integer = iCol
                            ' Types come from the returned values, not from the declared columns
                            ' as in SQL Server, so an empty result or an all-null column is sent
                            ' as INTN and REAL values go as text.
                            blnInt(c) = lstRow.TrueForAll(Function(r) IsDBNull(r(c)) OrElse TypeOf r(c) Is Long OrElse TypeOf r(c) Is Integer)
                            w.Write(0) : w.Write(CShort(1))
                            If blnInt(c) Then
                                w.Write(New Byte() {&H26, 8})
                            Else
                                w.Write(CByte(&HE7)) : w.Write(CShort(8000)) : w.Write(m_bytCollation)
                            End If
                            WriteBVarChar(w, sqlRdr.GetName(c))
                        Next
                        For Each row As Object() In lstRow
                            w.Write(CByte(&HD1))
                            For iCol As Integer = 0 To row.Length - 1
                                If blnInt(iCol) Then
                                    If IsDBNull(row(iCol)) Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(CLng(row(iCol)))
                                ElseIf IsDBNull(row(iCol)) Then
                                    w.Write(&HFFFFUS)
                                Else
                                    Dim bytValue() As Byte = Encoding.Unicode.GetBytes(row(iCol).ToString())
                                    w.Write(CUShort(bytValue.Length)) : w.Write(bytValue)
                                End If
                            Next
                        Next
                        WriteDone(w, &H10, lstRow.Count)
                    End If
                End Using
            End Using
        Catch ex As Exception
            ' ERROR トークン（番号 50000、重大度 16）と、エラーを示す DONE
            Dim e As New BinaryWriter(New MemoryStream)
            e.Write(50000) : e.Write(CByte(1)) : e.Write(CByte(16))
            e.Write(CShort(ex.Message.Length)) : e.Write(Encoding.Unicode.GetBytes(ex.Message))
            WriteBVarChar(e, "SqlServerStub") : WriteBVarChar(e, "") : e.Write(1)
            Dim bytError() As Byte = CType(e.BaseStream, MemoryStream).ToArray()
            w.BaseStream.SetLength(0)
            w.Write(CByte(&HAA)) : w.Write(CShort(bytError.Length)) : w.Write(bytError)
            WriteDone(w, &H2, 0)
        End Try
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    ' ダイアログの T-SQL のうち、SQLite にないものだけを書き換えます。
    Private Function ToSQLite(ByVal stSQL As String) As String
        stSQL = Regex.Replace(stSQL, "\bISNULL\(", "IFNULL(", RegexOptions.IgnoreCase)
        ' Only a first argument with no comma or parenthesis is rewritten, e.g. LEFT(name,1)
        ' becomes SUBSTR(name,1,1), while LEFT(IFNULL(a,b),1) stays and SQLite rejects it.
        stSQL = Regex.Replace(stSQL, "\bLEFT\(([^,()]+),", "SUBSTR($1,1,", RegexOptions.IgnoreCase)
        ' Only a + next to a quote becomes ||; a + between two columns stays numeric addition in
        ' SQLite, whereas SQL Server concatenates two string columns.
        Return Regex.Replace(stSQL, "(?<=')\s*\+|\+\s*(?=')", "||")
    End Function

    Private Sub WriteBVarChar(ByVal w As BinaryWriter, ByVal s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub WriteDone(ByVal w As BinaryWriter, ByVal intStatus As Short, ByVal lngCount As Long)
        w.Write(CByte(&HFD)) : w.Write(intStatus) : w.Write(CShort(0)) : w.Write(lngCount)
    End Sub

End Module
