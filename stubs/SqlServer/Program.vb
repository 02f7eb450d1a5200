' Stand-in for SQL Server: a TDS server on 127.0.0.1 that runs the SQL it is sent on SQLite,
' one SQLite file per database name, made from the schema file when it does not exist yet.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

Module Program

    ''' <summary>SQLite ファイルの置き場所</summary>
    Friend DataDir As String
    ''' <summary>新しいDBを作るスキーマ(SQL)</summary>
    Friend SchemaPath As String
    ''' <summary>ログイン名とパスワード</summary>
    Friend ReadOnly Logins As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Private ReadOnly createLock As New Object()
    Private lastSpid As Integer = 50

    ''' <summary>
    ''' 引数：--port ポート、--data SQLiteファイルのフォルダ、--schema スキーマ、--login ユーザー:パスワード（繰り返し可）
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        Dim projectDir As String = FindProjectDir()
        Dim port As Integer = 14330
        DataDir = Path.Combine(projectDir, "bin", "data")
        SchemaPath = Path.Combine(projectDir, "..", "..", "ePAPAIOCRSupportTool", "src", "Schema", "ePAPDB.sql")
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--port" : port = Integer.Parse(args(i + 1))
                Case "--data" : DataDir = args(i + 1)
                Case "--schema" : SchemaPath = args(i + 1)
                Case "--login"
                    Dim colon As Integer = args(i + 1).IndexOf(":"c)
                    Logins(args(i + 1).Substring(0, colon)) = args(i + 1).Substring(colon + 1)
                Case Else
                    Console.Error.WriteLine("usage: SqlServerStandIn.exe [--port N] [--data DIR] [--schema FILE] [--login USER:PASSWORD]...")
                    Return 2
            End Select
        Next
        If Logins.Count = 0 Then
            Logins("epap") = "EpapPass01!"
            Logins("epapcloud") = "CloudPass01!"
        End If
        DataDir = Path.GetFullPath(DataDir)
        SchemaPath = Path.GetFullPath(SchemaPath)
        Directory.CreateDirectory(DataDir)

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsConnection(client, Interlocked.Increment(lastSpid))
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Function

    ''' <summary>
    ''' DB名の SQLite ファイルを開く。ファイルがなければスキーマから作る。
    ''' </summary>
    Friend Function OpenDatabase(ByVal name As String) As SqliteConnection
        ' Only letters, digits, underscore and hyphen are accepted in a database name, whereas SQL
        ' Server also takes other names, such as ones with spaces, when they are delimited.
        If Not Regex.IsMatch(name, "^[A-Za-z0-9_\-]+$") Then Throw New ArgumentException("invalid database name")
        Dim file As String
        SyncLock createLock
            ' DB名は SQL Server と同じく大文字小文字を区別しない
            file = Directory.GetFiles(DataDir, "*.sqlite").FirstOrDefault(
                Function(f) String.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase))
            ' A database that does not exist yet is created here from the schema file, whereas SQL
            ' Server refuses the login with error 4060.
            If file Is Nothing Then
                file = Path.Combine(DataDir, name & ".sqlite")
                CreateDatabase(file)
            End If
        End SyncLock
        Dim con As New SqliteConnection("Data Source=" & file & ";Version=3;Default Timeout=30")
        con.Open()
        Return con
    End Function

    ''' <summary>スキーマを一時ファイルに流し、最後に名前を付け替える</summary>
    Private Sub CreateDatabase(ByVal file As String)
        If Not IO.File.Exists(SchemaPath) Then Throw New FileNotFoundException("schema file not found: " & SchemaPath)
        Dim temp As String = file & ".creating"
        IO.File.Delete(temp)
        Using con As New SqliteConnection("Data Source=" & temp & ";Version=3")
            con.Open()
            Using tran As SqliteTransaction = con.BeginTransaction()
                For Each statement As String In SqlRunner.SplitStatements(IO.File.ReadAllText(SchemaPath), True)
                    Using cmd As SqliteCommand = con.CreateCommand()
                        cmd.Transaction = tran
                        cmd.CommandText = statement
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                tran.Commit()
            End Using
        End Using
        IO.File.Move(temp, file)
        Console.WriteLine("created " & file & " from " & SchemaPath)
    End Sub

    ''' <summary>実行ファイルから上にたどって、このプロジェクトのフォルダを探す</summary>
    Private Function FindProjectDir() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do While dir IsNot Nothing
            If IO.File.Exists(Path.Combine(dir, "SqlServerStandIn.vbproj")) Then Return dir
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Directory.GetCurrentDirectory()
    End Function

End Module
