' Stand-in for SQL Server: runs the T-SQL it is sent on the database's SQLite connection and
' gives the results SQL Server's column types (int, bigint, bit, datetime, float, nvarchar, varbinary).
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>列種別（整数はバイト数を値に持つ）</summary>
Friend Enum ColumnKind
    Int1 = 1
    Int2 = 2
    Int4 = 4
    Int8 = 8
    Bit = 20
    DateTime
    Float
    Text
    Binary
End Enum

Friend Class ResultColumn
    Public Name As String
    Public Kind As ColumnKind
    ''' <summary>nvarchar(max) / varbinary(max)（PLP で送る）</summary>
    Public IsMax As Boolean
End Class

Friend Class ResultSet
    Public ReadOnly Columns As New List(Of ResultColumn)
    Public ReadOnly Rows As New List(Of Object())
End Class

Friend Class SqlRunner

    Private Shared ReadOnly DateFormats As String() = {"yyyy-MM-dd", "yyyy-MM-dd HH:mm", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF",
        "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "yyyyMMdd"}
    Private Shared ReadOnly FirstWordPattern As New Regex("^(?:\s+|--[^\n]*|/\*[\s\S]*?\*/)*([A-Za-z]+)")
    ''' <summary>SqlClient が SchemaOnly / KeyInfo のコマンド文の直後に（';' なしで）付ける設定の戻し</summary>
    Private Shared ReadOnly ResetOptionsPattern As New Regex("(?:\s+SET\s+(?:FMTONLY|NO_BROWSETABLE)\s+OFF\s*;)+\s*$", RegexOptions.IgnoreCase)

    Private ReadOnly db As SqliteConnection
    Private transactionId As Long
    ''' <summary>開いているトランザクションの記述子（なければ Nothing）</summary>
    Public Transaction As Byte()

    Public Sub New(ByVal db As SqliteConnection)
        Me.db = db
    End Sub

    ''' <summary>
    ''' SQL の各文を順に実行し、結果セットと DONE（inProc なら DONEINPROC）を書く。エラーなら ERROR を書いて False。
    ''' </summary>
    Public Function Run(ByVal sql As String, ByVal parameters As IList(Of KeyValuePair(Of String, Object)), ByVal w As TdsWriter, ByVal inProc As Boolean) As Boolean
        Dim statements As List(Of String) = SplitStatements(ResetOptionsPattern.Replace(sql, ";"), False)
        Dim formatOnly As Boolean = False
        Dim token As Integer = If(inProc, TdsWriter.DoneInProcToken, TdsWriter.DoneToken)
        If statements.Count = 0 AndAlso Not inProc Then w.Done(token, 0, 0, 0)
        For i As Integer = 0 To statements.Count - 1
            Dim more As Integer = If(inProc OrElse i < statements.Count - 1, TdsWriter.DoneMore, 0)
            Dim verb As String = FirstWordPattern.Match(statements(i)).Groups(1).Value.ToUpperInvariant()
            Try
                ' SET options other than FMTONLY have no effect here, so unlike SQL Server, SET
                ' NOCOUNT ON does not stop row counts from being sent in DONE tokens.
                If verb = "SET" Then
                    ' T-SQL のセッション設定（SET NOCOUNT など）は SQLite にないので何もしない。FMTONLY ON の間は列情報だけ返す。
                    Dim setting As Match = Regex.Match(statements(i), "FMTONLY\s+(ON|OFF)", RegexOptions.IgnoreCase)
                    If setting.Success Then formatOnly = setting.Groups(1).Value.ToUpperInvariant() = "ON"
                    w.Done(token, more, 0, 0)
                    Continue For
                End If
                Using cmd As SqliteCommand = db.CreateCommand()
                    cmd.CommandText = statements(i)
                    For Each p As KeyValuePair(Of String, Object) In parameters
                        cmd.Parameters.AddWithValue(p.Key, p.Value)
                    Next
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        If reader.FieldCount > 0 Then
                            Dim result As ResultSet = ReadResult(reader)
                            ' Under FMTONLY ON the statement is still run on SQLite, changes
                            ' included, and only its rows are dropped, whereas SQL Server returns
                            ' the metadata without executing the statement.
                            If formatOnly Then result.Rows.Clear()
                            w.ResultSet(result)
                            w.Done(token, more Or TdsWriter.DoneCount, &HC1, result.Rows.Count)
                        ElseIf verb = "INSERT" OrElse verb = "REPLACE" OrElse verb = "UPDATE" OrElse verb = "DELETE" Then
                            w.Done(token, more Or TdsWriter.DoneCount, If(verb = "UPDATE", &HC5, If(verb = "DELETE", &HC4, &HC3)), reader.RecordsAffected)
                        Else
                            TrackTransaction(verb, statements(i), w)
                            w.Done(token, more, 0, 0)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Dim text As String = statements(i).Trim()
                Console.WriteLine("SQL error: " & ErrorText(ex) & " <- " & If(text.Length > 300, text.Substring(0, 300) & "…", text))
                ' Every error goes out as number 50000, state 1, class 16 with SQLite's message,
                ' rather than with the specific number and severity SQL Server would give.
                w.Message(True, 50000, 1, 16, ErrorText(ex))
                w.Done(token, TdsWriter.DoneError Or If(inProc, TdsWriter.DoneMore, 0), 0, 0)
                ' The batch stops at the first failing statement, whereas SQL Server goes on with
                ' the following statements after many statement-level errors.
                Return False
            End Try
        Next
        Return True
    End Function

    ''' <summary>SQL の BEGIN / COMMIT / ROLLBACK も、トランザクションマネージャ要求と同じく ENVCHANGE で知らせる</summary>
    Private Sub TrackTransaction(ByVal verb As String, ByVal statement As String, ByVal w As TdsWriter)
        If verb = "BEGIN" AndAlso Transaction Is Nothing Then
            NewTransaction(w)
        ElseIf (verb = "COMMIT" OrElse verb = "END" OrElse (verb = "ROLLBACK" AndAlso Not Regex.IsMatch(statement, "\bTO\b", RegexOptions.IgnoreCase))) AndAlso Transaction IsNot Nothing Then
            w.EnvChange(If(verb = "ROLLBACK", 10, 9), New Byte() {}, Transaction)
            Transaction = Nothing
        End If
    End Sub

    Private Sub NewTransaction(ByVal w As TdsWriter)
        transactionId += 1
        Transaction = BitConverter.GetBytes(transactionId)
        w.EnvChange(8, Transaction, New Byte() {})
    End Sub

    ''' <summary>トランザクションマネージャ要求の BEGIN：SQLite で BEGIN し、ENVCHANGE 8 で記述子を返す</summary>
    Public Sub BeginTransaction(ByVal w As TdsWriter)
        If Transaction IsNot Nothing Then Throw New InvalidOperationException("a transaction is already open on this connection")
        Execute("BEGIN")
        NewTransaction(w)
    End Sub

    ''' <summary>トランザクションマネージャ要求の COMMIT / ROLLBACK（ENVCHANGE 9 / 10）。savepoint 名付きの ROLLBACK はそこまで戻す。</summary>
    Public Sub EndTransaction(ByVal commit As Boolean, ByVal savepoint As String, ByVal w As TdsWriter)
        If Transaction Is Nothing Then
            Throw New InvalidOperationException(If(commit, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.",
                                                       "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION."))
        End If
        If Not commit AndAlso savepoint <> "" Then
            Execute("ROLLBACK TO """ & savepoint.Replace("""", """""") & """")
            Return
        End If
        Try
            Execute(If(commit, "COMMIT", "ROLLBACK"))
        Catch ex As SqliteException When Not commit
            ' SQLite がすでに戻していた（エラーによる自動ロールバック）
        End Try
        w.EnvChange(If(commit, 9, 10), New Byte() {}, Transaction)
        Transaction = Nothing
    End Sub

    Public Sub SaveTransaction(ByVal savepoint As String)
        Execute("SAVEPOINT """ & savepoint.Replace("""", """""") & """")
    End Sub

    ''' <summary>プールされた接続のリセット：開いているトランザクションを戻す</summary>
    Public Sub Reset(ByVal w As TdsWriter)
        If Transaction IsNot Nothing Then EndTransaction(False, "", w)
    End Sub

    Private Sub Execute(ByVal sql As String)
        Using cmd As SqliteCommand = db.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function ErrorText(ByVal ex As Exception) As String
        ' Mono.Data.Sqlite の文言は「種別」改行「詳細」
        Return String.Join(": ", ex.Message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    ''' <summary>
    ''' 結果をすべて読み、列ごとに SQL Server の型を決める。宣言型（SQLite の列の型名）があればそれから、
    ''' なければ（式）値から決め、値が合わない列は nvarchar にする。
    ''' </summary>
    Private Function ReadResult(ByVal reader As SqliteDataReader) As ResultSet
        Dim count As Integer = reader.FieldCount
        Dim declared(count - 1) As ColumnKind?
        Dim storage(count - 1) As Integer
        For i As Integer = 0 To count - 1
            declared(i) = KindOfDeclaredType(reader.GetDataTypeName(i))
            Select Case declared(i).GetValueOrDefault()
                Case ColumnKind.Float : storage(i) = 1
                Case ColumnKind.Binary : storage(i) = 2
                Case ColumnKind.Text, ColumnKind.DateTime : storage(i) = 3
            End Select
        Next
        Dim raw As New List(Of Object())
        While reader.Read()
            Dim row(count - 1) As Object
            For i As Integer = 0 To count - 1
                row(i) = RawValue(reader, i, storage(i))
            Next
            raw.Add(row)
        End While

        Dim result As New ResultSet()
        For i As Integer = 0 To count - 1
            Dim index As Integer = i
            Dim column As New ResultColumn With {.Name = reader.GetName(i)}
            Dim values As List(Of Object) = raw.Select(Function(r) r(index)).Where(Function(v) v IsNot Nothing).ToList()
            Dim kind As ColumnKind
            If declared(i).HasValue Then
                kind = declared(i).Value
            ElseIf Not values.Any() Then
                kind = ColumnKind.Int4
            ElseIf values.All(Function(v) TypeOf v Is Long) Then
                kind = ColumnKind.Int8
            ElseIf values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then
                kind = ColumnKind.Float
            ElseIf values.All(Function(v) TypeOf v Is Byte()) Then
                kind = ColumnKind.Binary
            Else
                kind = ColumnKind.Text
            End If
            ' 変換できない値があれば、整数は bigint、それ以外は nvarchar に落とす
            Dim converted As Object() = Nothing
            For Each candidate As ColumnKind In {kind, ColumnKind.Int8, ColumnKind.Text}
                If candidate = ColumnKind.Int8 AndAlso kind > ColumnKind.Int8 Then Continue For
                converted = ConvertAll(raw, i, candidate)
                If converted IsNot Nothing Then kind = candidate : Exit For
            Next
            column.Kind = kind
            ' A column is marked max only when one of the values read is longer than 4000
            ' characters or 8000 bytes, not by its declared type, so a declared nvarchar(max)
            ' column holding short values is not marked max, unlike in SQL Server.
            column.IsMax = converted.Any(Function(v) (TypeOf v Is String AndAlso CStr(v).Length > 4000) OrElse (TypeOf v Is Byte() AndAlso DirectCast(v, Byte()).Length > 8000))
            For r As Integer = 0 To raw.Count - 1
                raw(r)(i) = converted(r)
            Next
            result.Columns.Add(column)
        Next
        result.Rows.AddRange(raw)
        Return result
    End Function

    Private Shared Function KindOfDeclaredType(ByVal typeName As String) As ColumnKind?
        Dim t As String = If(typeName, "").Trim().ToLowerInvariant()
        If t = "" Then Return Nothing
        ' uniqueidentifier columns come back as text, unlike SQL Server, which sends them as its
        ' uniqueidentifier type.
        If t.Contains("char") OrElse t.Contains("text") OrElse t.Contains("clob") OrElse t.Contains("uniqueidentifier") Then Return ColumnKind.Text
        If t.StartsWith("bit") OrElse t.StartsWith("bool") Then Return ColumnKind.Bit
        ' date, time, datetime2 and datetimeoffset columns all come back as datetime, where SQL
        ' Server keeps each of these types.
        If t.Contains("date") OrElse t.Contains("time") Then Return ColumnKind.DateTime
        If t.StartsWith("tinyint") Then Return ColumnKind.Int1
        If t.StartsWith("smallint") Then Return ColumnKind.Int2
        If t.StartsWith("bigint") OrElse t.StartsWith("integer") Then Return ColumnKind.Int8
        If t.Contains("int") Then Return ColumnKind.Int4
        ' decimal, numeric, money and smallmoney values come back as float, so they lose the exact
        ' precision and scale SQL Server would keep.
        If {"real", "float", "double", "decimal", "numeric", "money", "smallmoney"}.Any(Function(n) t.StartsWith(n)) Then Return ColumnKind.Float
        If t.Contains("blob") OrElse t.Contains("binary") OrElse t.Contains("image") Then Return ColumnKind.Binary
        Return ColumnKind.Text
    End Function

    ''' <summary>
    ''' SQLite に入っているままの値（Long / Double / Byte() / String、NULL は Nothing）。
    ''' Mono.Data.Sqlite の GetValue は宣言型で変換してしまう（bit 列の 'True' が False になる）ため、
    ''' 格納クラスに合う Get を順に試す。storage は前の行で合った格納クラス（0 整数 1 実数 2 BLOB 3 文字列）。
    ''' </summary>
    Private Shared Function RawValue(ByVal reader As SqliteDataReader, ByVal i As Integer, ByRef storage As Integer) As Object
        If reader.IsDBNull(i) Then Return Nothing
        For k As Integer = 0 To 3
            Dim kind As Integer = (storage + k) Mod 4
            Try
                Dim value As Object
                Select Case kind
                    Case 0 : value = reader.GetInt64(i)
                    Case 1 : value = reader.GetDouble(i)
                    Case 2
                        Dim data(CInt(reader.GetBytes(i, 0, Nothing, 0, 0)) - 1) As Byte
                        reader.GetBytes(i, 0, data, 0, data.Length)
                        value = data
                    Case Else : value = reader.GetString(i)
                End Select
                storage = kind
                Return value
            Catch ex As InvalidCastException
            End Try
        Next
        Return reader.GetValue(i)
    End Function

    ''' <summary>列 i の値を kind に変換する。変換できない値があれば Nothing。</summary>
    Private Shared Function ConvertAll(ByVal rows As List(Of Object()), ByVal i As Integer, ByVal kind As ColumnKind) As Object()
        Dim result(rows.Count - 1) As Object
        For r As Integer = 0 To rows.Count - 1
            Dim v As Object = rows(r)(i)
            If v Is Nothing Then Continue For
            Dim s As String = TryCast(v, String)
            Select Case kind
                Case ColumnKind.Int1, ColumnKind.Int2, ColumnKind.Int4, ColumnKind.Int8
                    Dim n As Long
                    If TypeOf v Is Long Then
                        n = CLng(v)
                    ElseIf TypeOf v Is Double AndAlso Math.Floor(CDbl(v)) = CDbl(v) AndAlso Math.Abs(CDbl(v)) < 9.2E+18 Then
                        n = CLng(v)
                    ElseIf s Is Nothing OrElse Not Long.TryParse(s.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then
                        Return Nothing
                    End If
                    Dim bits As Integer = CInt(kind) * 8 - 1
                    If kind = ColumnKind.Int1 AndAlso (n < 0 OrElse n > 255) Then Return Nothing
                    If kind <> ColumnKind.Int1 AndAlso kind <> ColumnKind.Int8 AndAlso (n < -(1L << bits) OrElse n >= (1L << bits)) Then Return Nothing
                    result(r) = n
                Case ColumnKind.Bit
                    If TypeOf v Is Long OrElse TypeOf v Is Double Then
                        result(r) = CDbl(v) <> 0
                    ElseIf s IsNot Nothing AndAlso {"true", "1"}.Contains(s.Trim().ToLowerInvariant()) Then
                        result(r) = True
                    ElseIf s IsNot Nothing AndAlso {"false", "0"}.Contains(s.Trim().ToLowerInvariant()) Then
                        result(r) = False
                    Else
                        Return Nothing
                    End If
                Case ColumnKind.DateTime
                    Dim d As DateTime
                    If s Is Nothing OrElse Not DateTime.TryParseExact(s.Trim(), DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse d.Year < 1753 Then Return Nothing
                    result(r) = d
                Case ColumnKind.Float
                    Dim f As Double
                    If TypeOf v Is Long OrElse TypeOf v Is Double Then
                        f = CDbl(v)
                    ElseIf s Is Nothing OrElse Not Double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, f) Then
                        Return Nothing
                    End If
                    result(r) = f
                Case ColumnKind.Binary
                    result(r) = If(TryCast(v, Byte()), Encoding.UTF8.GetBytes(CStr(v)))
                Case Else
                    If TypeOf v Is Byte() Then
                        result(r) = Encoding.UTF8.GetString(DirectCast(v, Byte()))
                    ElseIf TypeOf v Is Double Then
                        result(r) = CDbl(v).ToString("R", CultureInfo.InvariantCulture)
                    Else
                        result(r) = Convert.ToString(v, CultureInfo.InvariantCulture)
                    End If
            End Select
        Next
        Return result
    End Function

    ''' <summary>
    ''' SQL を文に分ける（';' で。文字列・引用識別子・コメントの中は除く）。allowGo ならスキーマファイルの GO 行も区切り。
    ''' </summary>
    Public Shared Function SplitStatements(ByVal sql As String, ByVal allowGo As Boolean) As List(Of String)
        Dim list As New List(Of String)
        Dim start As Integer = 0, i As Integer = 0
        Dim hasCode As Boolean = False
        While i < sql.Length
            Dim c As Char = sql(i)
            If allowGo AndAlso (i = 0 OrElse sql(i - 1) = vbLf) Then
                Dim lineEnd As Integer = sql.IndexOf(vbLf, i)
                If lineEnd < 0 Then lineEnd = sql.Length
                If sql.Substring(i, lineEnd - i).Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                    If hasCode Then list.Add(sql.Substring(start, i - start))
                    i = lineEnd : start = i : hasCode = False
                    Continue While
                End If
            End If
            If c = "'"c OrElse c = """"c OrElse c = "["c OrElse c = "`"c Then
                Dim close As Char = If(c = "["c, "]"c, c)
                i += 1
                While i < sql.Length
                    If sql(i) = close Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = close Then i += 1 Else Exit While
                    End If
                    i += 1
                End While
                i += 1 : hasCode = True
            ElseIf c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                i = sql.IndexOf(vbLf, i)
                If i < 0 Then i = sql.Length
            ElseIf c = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                i = sql.IndexOf("*/", i + 2)
                i = If(i < 0, sql.Length, i + 2)
            ElseIf c = ";"c Then
                If hasCode Then list.Add(sql.Substring(start, i - start))
                i += 1 : start = i : hasCode = False
            Else
                If Not Char.IsWhiteSpace(c) Then hasCode = True
                i += 1
            End If
        End While
        If hasCode Then list.Add(sql.Substring(start))
        Return list
    End Function

End Class
