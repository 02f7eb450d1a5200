' Stand-in for SQL Server: builds TDS response tokens and sends them in packets of the negotiated size.
Imports System.Net.Sockets

Friend Class TdsWriter

    Public Const DoneToken As Integer = &HFD, DoneProcToken As Integer = &HFE, DoneInProcToken As Integer = &HFF
    Public Const DoneMore As Integer = &H1, DoneError As Integer = &H2, DoneCount As Integer = &H10, DoneAttention As Integer = &H20
    ''' <summary>照合順序 Japanese_CI_AS（LCID 0x0411、大文字小文字・かな・全半角を区別しない）</summary>
    Public Shared ReadOnly Collation As Byte() = {&H11, &H4, &HD0, 0, 0}
    Public Const ServerName As String = "SqlServerStandIn"

    Private buffer As New MemoryStream()

    Public Sub U8(ByVal value As Integer)
        buffer.WriteByte(CByte(value And &HFF))
    End Sub

    Public Sub U16(ByVal value As Integer)
        U8(value) : U8(value >> 8)
    End Sub

    Public Sub U16BigEndian(ByVal value As Integer)
        U8(value >> 8) : U8(value)
    End Sub

    Public Sub I32(ByVal value As Integer)
        Bytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub I64(ByVal value As Long)
        Bytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub Bytes(ByVal value As Byte())
        buffer.Write(value, 0, value.Length)
    End Sub

    Public Sub BVarChar(ByVal value As String)
        U8(value.Length) : Bytes(Encoding.Unicode.GetBytes(value))
    End Sub

    Public Sub Clear()
        buffer = New MemoryStream()
    End Sub

    Public Function ToArray() As Byte()
        Return buffer.ToArray()
    End Function

    ''' <summary>トークン種別＋USHORT 長＋本体</summary>
    Private Sub WithLength(ByVal token As Integer, ByVal body As TdsWriter)
        U8(token) : U16(CInt(body.buffer.Length)) : Bytes(body.ToArray())
    End Sub

    ''' <summary>ERROR（0xAA）または INFO（0xAB）</summary>
    Public Sub Message(ByVal isError As Boolean, ByVal number As Integer, ByVal state As Integer, ByVal severity As Integer, ByVal text As String)
        Dim body As New TdsWriter()
        body.I32(number) : body.U8(state) : body.U8(severity)
        body.U16(text.Length) : body.Bytes(Encoding.Unicode.GetBytes(text))
        body.BVarChar(ServerName) : body.BVarChar("") : body.I32(1)
        WithLength(If(isError, &HAA, &HAB), body)
    End Sub

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        Dim body As New TdsWriter()
        body.U8(type) : body.BVarChar(newValue) : body.BVarChar(oldValue)
        WithLength(&HE3, body)
    End Sub

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As Byte(), ByVal oldValue As Byte())
        Dim body As New TdsWriter()
        body.U8(type)
        body.U8(newValue.Length) : body.Bytes(newValue)
        body.U8(oldValue.Length) : body.Bytes(oldValue)
        WithLength(&HE3, body)
    End Sub

    ''' <summary>LOGINACK：T-SQL インタフェース、TDS バージョン（ビッグエンディアン）、製品名とバージョン</summary>
    Public Sub LoginAck(ByVal tdsVersion As Byte())
        Dim body As New TdsWriter()
        body.U8(1) : body.Bytes(tdsVersion)
        ' The product name and version bytes are fixed, whereas SQL Server reports its own version
        ' here.
        body.BVarChar("Microsoft SQL Server") : body.Bytes({15, 0, 7, &HD0})
        WithLength(&HAD, body)
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        U8(token) : U16(status) : U16(command) : I64(count)
    End Sub

    Public Sub ReturnStatus(ByVal value As Integer)
        U8(&H79) : I32(value)
    End Sub

    ''' <summary>COLMETADATA と ROW の列</summary>
    Public Sub ResultSet(ByVal result As ResultSet)
        U8(&H81) : U16(result.Columns.Count)
        For Each column As ResultColumn In result.Columns
            ' Each column is described with user type 0 and as nullable, whatever the query's
            ' source column allows, while SQL Server sends each column's real user type and
            ' nullability.
            I32(0) : U16(1)   ' UserType、Flags（NULL 可）
            Select Case column.Kind
                Case ColumnKind.Int1 : U8(&H26) : U8(1)
                Case ColumnKind.Int2 : U8(&H26) : U8(2)
                Case ColumnKind.Int4 : U8(&H26) : U8(4)
                Case ColumnKind.Int8 : U8(&H26) : U8(8)
                Case ColumnKind.Bit : U8(&H68) : U8(1)
                Case ColumnKind.DateTime : U8(&H6F) : U8(8)
                Case ColumnKind.Float : U8(&H6D) : U8(8)
                ' Non-max text and binary columns always declare 8000 bytes, and text always uses
                ' the Japanese_CI_AS collation, while SQL Server declares each column's own length
                ' and collation.
                Case ColumnKind.Text : U8(&HE7) : U16(If(column.IsMax, &HFFFF, 8000)) : Bytes(Collation)
                Case ColumnKind.Binary : U8(&HA5) : U16(If(column.IsMax, &HFFFF, 8000))
            End Select
            BVarChar(If(column.Name.Length > 128, column.Name.Substring(0, 128), column.Name))
        Next
        For Each row As Object() In result.Rows
            U8(&HD1)
            For i As Integer = 0 To row.Length - 1
                Value(result.Columns(i), row(i))
            Next
        Next
    End Sub

    Private Sub Value(ByVal column As ResultColumn, ByVal v As Object)
        Select Case column.Kind
            Case ColumnKind.Text, ColumnKind.Binary
                Dim data As Byte() = Nothing
                If v IsNot Nothing Then data = If(column.Kind = ColumnKind.Text, Encoding.Unicode.GetBytes(CStr(v)), DirectCast(v, Byte()))
                If Not column.IsMax Then
                    If data Is Nothing Then U16(&HFFFF) Else U16(data.Length) : Bytes(data)
                ElseIf data Is Nothing Then
                    I64(-1)                                    ' PLP の NULL
                Else
                    I64(data.Length)
                    If data.Length > 0 Then I32(data.Length) : Bytes(data)
                    I32(0)                                     ' 終端チャンク
                End If
            Case Else
                If v Is Nothing Then U8(0) : Return
                Select Case column.Kind
                    Case ColumnKind.Bit : U8(1) : U8(If(CBool(v), 1, 0))
                    Case ColumnKind.Float : U8(8) : Bytes(BitConverter.GetBytes(CDbl(v)))
                    Case ColumnKind.DateTime
                        ' 1900-01-01 からの日数と、1/300 秒単位の時刻
                        Dim d As DateTime = CDate(v)
                        Dim days As Integer = (d.Date - New DateTime(1900, 1, 1)).Days
                        Dim ticks As Long = CLng(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                        If ticks >= 300L * 86400 Then days += 1 : ticks = 0
                        U8(8) : I32(days) : I32(CInt(ticks))
                    Case Else
                        Dim size As Integer = column.Kind   ' 整数の列種別の値はバイト数
                        U8(size) : buffer.Write(BitConverter.GetBytes(CLng(v)), 0, size)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' たまった応答を種別 0x04 のパケットに分けて送る（最後のパケットだけ EOM）。
    ''' </summary>
    Public Sub Send(ByVal stream As NetworkStream, ByVal packetSize As Integer, ByVal spid As Integer)
        Dim payload As Byte() = buffer.ToArray()
        If payload.Length = 0 Then Return                    ' 応答済み
        Dim chunk As Integer = packetSize - 8
        Dim offset As Integer = 0
        Dim packetId As Integer = 1
        Dim packet As New MemoryStream()
        Do
            Dim length As Integer = Math.Min(chunk, payload.Length - offset)
            Dim last As Boolean = offset + length >= payload.Length
            Dim header As Byte() = {&H4, CByte(If(last, 1, 0)), CByte((length + 8) >> 8), CByte((length + 8) And &HFF),
                                    CByte((spid >> 8) And &HFF), CByte(spid And &HFF), CByte(packetId And &HFF), 0}
            packet.Write(header, 0, 8)
            packet.Write(payload, offset, length)
            offset += length
            packetId += 1
            If last Then Exit Do
        Loop
        stream.Write(packet.GetBuffer(), 0, CInt(packet.Length))
        buffer = New MemoryStream()
    End Sub

End Class
