' テストからダイアログを、呼び出し側と利用者と同じように操作するための手順です。
Friend Module DialogDriver

    ''' <summary>
    ''' Caches one connection string per schema name, so each schema's database file and server are
    ''' set up once per test run and shared by every later test.
    ''' </summary>
    Private ReadOnly m_dicServer As New Dictionary(Of String, String)

    ' スタブの SQL Server を空いているポートで起動し（スキーマ CRMIA / PETAT ごとに1つ）、接続文字列を返します。
    Function ConnectionString(ByVal stSchema As String) As String
        If Not m_dicServer.ContainsKey(stSchema) Then
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim intPort As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()
            Dim stDB As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, stSchema & ".db")
            ' Deleting first makes the database hold only what the scripts create, run in order:
            ' the schema's own .sql (for example CRMIA.sql), then customers.sql.
            File.Delete(stDB)
            Dim args() As String = {intPort, stDB, Path.ChangeExtension(stDB, ".sql"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "customers.sql")}
            ' The server runs in this process on a background thread, so its endless accept loop
            ' ends with the test host instead of keeping it alive.
            Dim th As New Thread(Sub() SqlServerStub.Main(args))
            th.IsBackground = True
            th.Start()
            ' Polls up to 100 times, 100 ms apart, until a connection succeeds; if none does
            ' within about 10 seconds the loop ends and the string is returned anyway.
            For iLoop As Integer = 1 To 100
                Try
                    Using client As New TcpClient("127.0.0.1", intPort)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Thread.Sleep(100)
                End Try
            Next
            m_dicServer(stSchema) = "Data Source=127.0.0.1," & intPort & ";User ID=test;Password=test"
        End If
        Return m_dicServer(stSchema)
    End Function

    ' 呼び出し側と同じく ShowDialog で開き、表示されたら操作 act を行います。
    ' 操作の後もダイアログが開いていればテストが閉じます。ダイアログが自分で閉じたときは True を返します。
    ' 操作中の例外は、Mono の例外ダイアログで止まらないように、閉じてから投げ直します。
    Function Open(ByVal dlg As Dia_顧客検索, ByVal act As Action(Of Dia_顧客検索)) As Boolean
        Dim blnClosed As Boolean = False
        Dim exAct As Exception = Nothing
        ' Shown is raised inside ShowDialog; BeginInvoke queues act to run from the dialog's
        ' message loop after Shown has returned, while this method stays blocked in ShowDialog.
        AddHandler dlg.Shown, Sub() dlg.BeginInvoke(New MethodInvoker(
            Sub()
                AddHandler dlg.FormClosing, Sub() blnClosed = True
                Try
                    act(dlg)
                Catch ex As Exception
                    exAct = ex
                End Try
                ' If act left the dialog open, the test closes it and resets the flag its own
                ' Close just set, so the result is True only when the dialog closed itself.
                If Not blnClosed Then
                    dlg.Close()
                    blnClosed = False
                End If
            End Sub))
        dlg.ShowDialog()
        If exAct IsNot Nothing Then Throw New Exception("操作中の例外", exAct)
        Return blnClosed
    End Function

    Function Find(Of T As Control)(ByVal dlg As Form, ByVal stName As String) As T
        ' Searches nested controls too and takes the first match; an unknown name throws
        ' IndexOutOfRangeException and a wrong type an InvalidCastException.
        Return dlg.Controls.Find(stName, True)(0)
    End Function

    ' 一覧の1列を、行の順に "|" でつないで返します。
    Function Column(ByVal dlg As Form, ByVal intCol As Integer) As String
        ' A null cell joins as an empty string, e.g. five rows without a birth date and one with
        ' it give "|||||1980年01月15日".
        Return String.Join("|", Find(Of DataGridView)(dlg, "dgv_一覧").Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(intCol).Value))
    End Function

    ' キーを押したときと同じく、WM_KEYDOWN をメッセージループの順（前処理、ウィンドウ）でコントロールに渡します。
    Sub PressKey(ByVal ctl As Control, ByVal key As Keys)
        Dim msg As Message = Message.Create(ctl.Handle, &H100, New IntPtr(key), IntPtr.Zero)
        ' PreProcessMessage is where dialog and shortcut keys such as F1 or Escape are handled;
        ' the window procedure gets the key only if it was not consumed there.
        If Not ctl.PreProcessMessage(msg) Then ctl.WindowTarget.OnMessage(msg)
    End Sub

    ' 左ボタンのクリック（intClicks = 2 でダブルクリック）を、コントロール上の位置 pt に送ります。
    Sub ClickAt(ByVal ctl As Control, ByVal pt As Drawing.Point, Optional ByVal intClicks As Integer = 1)
        ' Coordinates are packed as in mouse messages, Y in the high word and X in the low: point
        ' (10, 5) gives 0x0005000A.
        Dim lParam As New IntPtr(pt.Y << 16 Or pt.X)
        Cursor.Position = ctl.PointToScreen(pt)
        For iLoop As Integer = 1 To intClicks
            ' 0x201 is the left button going down, 0x203 the double-click down sent in its place
            ' for the second click, and 0x202 the release; wParam 1 marks the left button as held.
            ctl.WindowTarget.OnMessage(Message.Create(ctl.Handle, If(iLoop = 1, &H201, &H203), New IntPtr(1), lParam))
            ctl.WindowTarget.OnMessage(Message.Create(ctl.Handle, &H202, IntPtr.Zero, lParam))
        Next
    End Sub

    ' タブを利用者と同じくクリックします。
    Sub ClickTab(ByVal dlg As Form, ByVal stText As String)
        Dim tab As TabControl = Find(Of TabControl)(dlg, "TabControl1")
        Dim rect As Drawing.Rectangle = tab.GetTabRect(tab.TabPages.Cast(Of TabPage).ToList().FindIndex(Function(tp) tp.Text = stText))
        ClickAt(tab, New Drawing.Point(rect.X + 5, rect.Y + 5))
    End Sub

    ' この後に開くメッセージボックスの本文とタイトルを "本文|タイトル" で lstMessage に加え、閉じます。
    Function CatchMessageBoxes(ByVal lstMessage As List(Of String)) As Windows.Forms.Timer
        ' The timer ticks on the UI thread's message loop, which a modal message box keeps
        ' running, so it fires while PerformClick is still blocked; disposing the timer stops the
        ' polling.
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' Boxes are recognized by the name of Mono's message box form
                                   ' class and its private text field; ToList copies the matches
                                   ' first because Close changes OpenForms.
                                   For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       lstMessage.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box) & "|" & box.Text)
                                       box.Close()
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    ' 使用例のプログラムを呼び出し側として起動し、画面に出たダイアログで利用者と同じくキーを押します（xdotool）。
    ' CRM9210 のスタンドインには環境変数で顧客を渡します。キーの後も開いていれば次のキーを押し、
    ' 押したキーとプログラムが表示した結果を返します。
    Function RunExample(ByVal st顧客CD As String, ByVal st顧客名 As String, ByVal stArgs As String, ByVal ParamArray stKeys() As String) As String
        Dim info As New ProcessStartInfo("mono", "PelnotraDialogExample.exe ""ConnectionString=" & ConnectionString("CRMIA") & """ " & stArgs) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        info.EnvironmentVariables("CRM9210_CD") = st顧客CD
        info.EnvironmentVariables("CRM9210_NAME") = st顧客名
        ' Mono は Load の中で閉じたフォームの窓を画面に残すので、起動前からある窓と見分ける
        Dim stOld() As String = Xdotool("search --onlyvisible --maxdepth 1 --name .")
        Dim stPressed As String = ""
        Using proc As Process = Process.Start(info)
            For Each stKey As String In stKeys
                Dim stNew() As String = {}
                For iLoop As Integer = 1 To 100
                    ' A window counts as new only if it was absent before the start; after 100
                    ' polls 200 ms apart the key is sent with an empty window ID.
                    stNew = Xdotool("search --onlyvisible --maxdepth 1 --name .").Except(stOld).ToArray()
                    If stNew.Length > 0 Then Exit For
                    Thread.Sleep(200)
                Next
                Xdotool("windowfocus " & stNew.FirstOrDefault() & " sleep 0.5 key " & stKey)
                stPressed &= stKey & " "
                ' A process that exits within 3 seconds ends the loop, so the remaining keys are
                ' never pressed: for F2 then Escape, a dialog closed by F2 yields only "F2 "
                ' before the output.
                If proc.WaitForExit(3000) Then Exit For
            Next
            If Not proc.WaitForExit(10000) Then proc.Kill()
            Return stPressed & proc.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    Private Function Xdotool(ByVal stArgs As String) As String()
        Using proc As Process = Process.Start(New ProcessStartInfo("xdotool", stArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return proc.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

End Module
