' Stand-in for SQL Server: one client connection speaking TDS 7.x (PRELOGIN without TLS, LOGIN7,
' SQL batches, RPC sp_executesql, transaction manager requests, attention, pooled-connection reset).
Imports System.Net.Sockets
Imports Mono.Data.Sqlite

Friend Class TdsConnection

    Private Const PacketSqlBatch As Integer = &H1, PacketRpc As Integer = &H3, PacketAttention As Integer = &H6
    Private Const PacketTransaction As Integer = &HE, PacketLogin7 As Integer = &H10, PacketPrelogin As Integer = &H12
    Private Const StatusEndOfMessage As Integer = &H1, StatusResetConnection As Integer = &H8, StatusResetSkipTransaction As Integer = &H10

    Private ReadOnly client As TcpClient
    Private ReadOnly spid As Integer
    Private stream As NetworkStream
    Private packetSize As Integer = 4096
    Private db As SqliteConnection
    Private runner As SqlRunner
    Private transactionName As String = ""
    Private ReadOnly w As New TdsWriter()

    Public Sub New(ByVal client As TcpClient, ByVal spid As Integer)
        Me.client = client
        Me.spid = spid
    End Sub

    ''' <summary>要求を読んでは答える。切断されるか、ログインに失敗したら終わる。</summary>
    Public Sub Run()
        Try
            client.NoDelay = True
            stream = client.GetStream()
            Do
                Dim type As Integer, status As Integer
                Dim payload As Byte() = ReadMessage(type, status)
                If payload Is Nothing Then Exit Do
                If type = PacketPrelogin Then
                    Prelogin()
                ElseIf type = PacketLogin7 Then
                    If Not Login(New TdsReader(payload)) Then Exit Do
                ElseIf runner Is Nothing Then
                    Exit Do                                   ' ログイン前の要求
                ElseIf type = PacketAttention Then
                    w.Done(TdsWriter.DoneToken, TdsWriter.DoneAttention, 0, 0)
                Else
                    Try
                        If (status And (StatusResetConnection Or StatusResetSkipTransaction)) <> 0 Then
                            w.EnvChange(18, New Byte() {}, New Byte() {})
                            ' Only an open transaction is rolled back on reset, whereas SQL
                            ' Server's connection reset also clears session settings, temporary
                            ' tables and the database context.
                            If (status And StatusResetConnection) <> 0 Then runner.Reset(w)
                        End If
                        Select Case type
                            Case PacketSqlBatch : Batch(New TdsReader(payload))
                            Case PacketRpc : Rpc(New TdsReader(payload))
                            Case PacketTransaction : TransactionRequest(New TdsReader(payload))
                            Case Else : Throw New NotSupportedException("packet type 0x" & type.ToString("X2") & " is not supported by the stand-in")
                        End Select
                    Catch ex As Exception When Not TypeOf ex Is IOException
                        ' 応答を作り直し、エラーとして返す
                        w.Clear()
                        Console.WriteLine("request failed: " & ex.ToString())
                        w.Message(True, 50000, 1, 16, SqlRunner.ErrorText(ex))
                        w.Done(TdsWriter.DoneToken, TdsWriter.DoneError, 0, 0)
                    End Try
                End If
                w.Send(stream, packetSize, spid)
            Loop
        Catch ex As IOException
            ' 相手が切断した
        Catch ex As Exception
            Console.WriteLine("connection failed: " & ex.ToString())
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>EOM までのパケットをつなげた本体。切断なら Nothing。type と status は最初のパケットのもの。</summary>
    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim message As New MemoryStream()
        Dim first As Boolean = True
        Do
            Dim header As Byte() = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            If first Then type = header(0) : status = header(1) : first = False
            Dim length As Integer = (CInt(header(2)) << 8) Or header(3)
            Dim body As Byte() = ReadExactly(length - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And StatusEndOfMessage) <> 0 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(data, done, count - done)
            If n <= 0 Then Return Nothing
            done += n
        End While
        Return data
    End Function

    ''' <summary>PRELOGIN の応答：VERSION、ENCRYPTION = ENCRYPT_NOT_SUP（TLS なし）、INSTOPT、THREADID、MARS なし</summary>
    Private Sub Prelogin()
        Dim options As New List(Of KeyValuePair(Of Integer, Byte())) From {
            New KeyValuePair(Of Integer, Byte())(0, New Byte() {15, 0, 7, &HD0, 0, 0}),
            New KeyValuePair(Of Integer, Byte())(1, New Byte() {2}),
            New KeyValuePair(Of Integer, Byte())(2, New Byte() {0}),
            New KeyValuePair(Of Integer, Byte())(3, New Byte() {}),
            New KeyValuePair(Of Integer, Byte())(4, New Byte() {0})}
        Dim offset As Integer = options.Count * 5 + 1
        For Each o As KeyValuePair(Of Integer, Byte()) In options
            w.U8(o.Key) : w.U16BigEndian(offset) : w.U16BigEndian(o.Value.Length)
            offset += o.Value.Length
        Next
        w.U8(&HFF)
        For Each o As KeyValuePair(Of Integer, Byte()) In options
            w.Bytes(o.Value)
        Next
    End Sub

    ''' <summary>
    ''' LOGIN7：ユーザーとパスワード（スクランブル：XOR 0xA5 してから上下4ビット入れ替えで戻す）を確かめ、DBを開く。
    ''' </summary>
    Private Function Login(ByVal p As TdsReader) As Boolean
        p.Pos = 4
        Dim tdsVersion As Byte() = p.Bytes(4).Reverse().ToArray()     ' LOGINACK はビッグエンディアンで返す
        Dim requestedSize As Integer = p.I32()
        Dim user As String = p.LoginField(40)
        Dim raw As Byte() = Encoding.Unicode.GetBytes(p.LoginField(44))
        For i As Integer = 0 To raw.Length - 1
            Dim b As Integer = raw(i) Xor &HA5
            raw(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim database As String = p.LoginField(68)
        ' An empty database name falls back to master, whereas SQL Server uses the login's default
        ' database.
        If database = "" Then database = "master"

        Dim expected As String = Nothing
        If Not Logins.TryGetValue(user, expected) OrElse expected <> Encoding.Unicode.GetString(raw) Then
            Console.WriteLine("login failed: " & user)
            w.Message(True, 18456, 1, 14, "Login failed for user '" & user & "'.")
            w.Done(TdsWriter.DoneToken, TdsWriter.DoneError, 0, 0)
            w.Send(stream, packetSize, spid)
            Return False
        End If
        Try
            db = OpenDatabase(database)
        Catch ex As Exception
            Console.WriteLine("cannot open database " & database & ": " & ex.Message)
            w.Message(True, 4060, 1, 11, "Cannot open database """ & database & """ requested by the login. The login failed. (" & ex.Message & ")")
            w.Message(True, 18456, 1, 14, "Login failed for user '" & user & "'.")
            w.Done(TdsWriter.DoneToken, TdsWriter.DoneError, 0, 0)
            w.Send(stream, packetSize, spid)
            Return False
        End Try
        runner = New SqlRunner(db)

        Dim newSize As Integer = If(requestedSize = 0, 4096, Math.Max(512, Math.Min(32767, requestedSize)))
        w.EnvChange(1, database, "master")
        w.Message(False, 5701, 2, 0, "Changed database context to '" & database & "'.")
        w.EnvChange(7, TdsWriter.Collation, New Byte() {})
        w.EnvChange(2, "us_english", "")
        w.Message(False, 5703, 1, 0, "Changed language setting to us_english.")
        w.LoginAck(tdsVersion)
        w.EnvChange(4, newSize.ToString(), "4096")
        w.Done(TdsWriter.DoneToken, 0, 0, 0)
        w.Send(stream, packetSize, spid)
        packetSize = newSize
        Return True
    End Function

    ''' <summary>SQL バッチ：ALL_HEADERS の後は UCS-2 の SQL 文</summary>
    Private Sub Batch(ByVal p As TdsReader)
        p.SkipAllHeaders()
        runner.Run(p.Chars(p.Remaining \ 2), New List(Of KeyValuePair(Of String, Object)), w, False)
    End Sub

    ''' <summary>RPC：sp_executesql（ProcID 10 または名前）。第1引数が文、第2引数が引数定義、以降が名前付き引数。</summary>
    Private Sub Rpc(ByVal p As TdsReader)
        p.SkipAllHeaders()
        Do While p.Remaining > 0
            Dim nameLength As Integer = p.U16()
            Dim procedure As String = If(nameLength = &HFFFF, If(p.U16() = 10, "sp_executesql", "(procedure id)"), p.Chars(nameLength))
            p.U16()                                             ' OptionFlags
            Dim args As New List(Of KeyValuePair(Of String, Object))
            Do While p.Remaining > 0 AndAlso p.Peek() <> &HFF AndAlso p.Peek() <> &H80 AndAlso p.Peek() <> &HFE
                Dim name As String = p.BVarChar()
                p.U8()                                          ' StatusFlags
                args.Add(New KeyValuePair(Of String, Object)(name, p.ParameterValue()))
            Loop
            If p.Remaining > 0 Then p.U8()                      ' 次の RPC との区切り
            Dim more As Integer = If(p.Remaining > 0, TdsWriter.DoneMore, 0)

            Dim ok As Boolean
            ' Only sp_executesql can be called, and any other procedure gets error 2812, whereas
            ' SQL Server would run any procedure that exists.
            If Not procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) AndAlso
               Not procedure.EndsWith(".sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                w.Message(True, 2812, 62, 16, "Could not find stored procedure '" & procedure & "'.")
                ok = False
            ElseIf args.Count = 0 OrElse TypeOf args(0).Value IsNot String Then
                w.Message(True, 214, 2, 16, "Procedure expects parameter '@statement' of type 'ntext/nchar/nvarchar'.")
                ok = False
            Else
                ok = runner.Run(CStr(args(0).Value), args.Skip(1).Where(Function(a) a.Key <> "").ToList(), w, True)
            End If
            w.ReturnStatus(If(ok, 0, 1))
            w.Done(TdsWriter.DoneProcToken, more Or If(ok, 0, TdsWriter.DoneError), &HE0, 0)
        Loop
    End Sub

    ''' <summary>トランザクションマネージャ要求：5 BEGIN、7 COMMIT、8 ROLLBACK、9 SAVE</summary>
    Private Sub TransactionRequest(ByVal p As TdsReader)
        p.SkipAllHeaders()
        Dim request As Integer = p.U16()
        Try
            Select Case request
                Case 5
                    p.U8()                                      ' 分離レベル（SQLite は常に直列化可能）
                    transactionName = p.NameBytes()
                    runner.BeginTransaction(w)
                Case 7, 8
                    Dim name As String = p.NameBytes()
                    Dim beginNext As Boolean = p.Remaining > 0 AndAlso (p.U8() And 1) <> 0
                    ' 名前が BEGIN の名前ならトランザクション全体、ほかの名前は savepoint まで戻す
                    runner.EndTransaction(request = 7, If(name = transactionName, "", name), w)
                    If beginNext Then
                        p.U8()
                        transactionName = p.NameBytes()
                        runner.BeginTransaction(w)
                    End If
                Case 9
                    runner.SaveTransaction(p.NameBytes())
                Case Else
                    Throw New NotSupportedException("transaction manager request " & request & " is not supported by the stand-in")
            End Select
            w.Done(TdsWriter.DoneToken, 0, 0, 0)
        Catch ex As Exception
            w.Message(True, If(request = 7, 3902, If(request = 8, 3903, 50000)), 1, 16, SqlRunner.ErrorText(ex))
            w.Done(TdsWriter.DoneToken, TdsWriter.DoneError, 0, 0)
        End Try
    End Sub

End Class
