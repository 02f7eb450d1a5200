' Stand-in for SQL Server: reads a TDS request (LOGIN7 fields, ALL_HEADERS, RPC parameters with their TYPE_INFO).
Imports System.Globalization

''' <summary>
''' Each class's overview would go on the file's first line of code, which has no number, so none is
''' written.
''' </summary>
Friend Class TdsReader

    Private ReadOnly data As Byte()
    Public Pos As Integer

    Public Sub New(ByVal data As Byte())
        Me.data = data
    End Sub

    Public ReadOnly Property Remaining As Integer
        Get
            Return data.Length - Pos
        End Get
    End Property

    Public Function Peek() As Integer
        Return data(Pos)
    End Function

    Public Function U8() As Integer
        Pos += 1
        Return data(Pos - 1)
    End Function

    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(data, Pos - 2)
    End Function

    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(data, Pos - 4)
    End Function

    Public Function I64() As Long
        Pos += 8
        Return BitConverter.ToInt64(data, Pos - 8)
    End Function

    Public Function Bytes(ByVal count As Integer) As Byte()
        Dim result(count - 1) As Byte
        Buffer.BlockCopy(data, Pos, result, 0, count)
        Pos += count
        Return result
    End Function

    ''' <summary>UCS-2 の文字列（文字数指定）</summary>
    Public Function Chars(ByVal count As Integer) As String
        Pos += count * 2
        Return Encoding.Unicode.GetString(data, Pos - count * 2, count * 2)
    End Function

    ''' <summary>B_VARCHAR：1バイトの文字数＋文字列</summary>
    Public Function BVarChar() As String
        Return Chars(U8())
    End Function

    ''' <summary>トランザクションマネージャ要求の名前：SqlClient は長さをバイト数で書く</summary>
    Public Function NameBytes() As String
        If Remaining = 0 Then Return ""
        Return Encoding.Unicode.GetString(Bytes(U8()))
    End Function

    ''' <summary>LOGIN7 の可変部：offset と文字数の組が指す文字列</summary>
    Public Function LoginField(ByVal at As Integer) As String
        Dim offset As Integer = BitConverter.ToUInt16(data, at)
        Dim count As Integer = BitConverter.ToUInt16(data, at + 2)
        Return Encoding.Unicode.GetString(data, offset, count * 2)
    End Function

    ''' <summary>ALL_HEADERS（TotalLength がそれ自身を含む）を読み飛ばす</summary>
    Public Sub SkipAllHeaders()
        If Remaining >= 4 Then
            Dim total As Integer = BitConverter.ToInt32(data, Pos)
            ' Only the length is checked and the headers are skipped unread, so a transaction
            ' descriptor sent in them has no effect on this request, whereas SQL Server applies
            ' it.
            If total >= 4 AndAlso total <= Remaining Then Pos += total
        End If
    End Sub

    ''' <summary>
    ''' RPC パラメータの TYPE_INFO と値を読み、SQLite に渡す値（NULL は DBNull）を返す。
    ''' bit は SQLite 側のデータに合わせて 'True'/'False'、日時は 'yyyy-MM-dd HH:mm:ss' の文字列にする。
    ''' </summary>
    Public Function ParameterValue() As Object
        Dim type As Integer = U8()
        Select Case type
            Case &H1F : Return DBNull.Value                                  ' NULLTYPE
            Case &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3A, &H3D, &H7A, &H3C
                Return Fixed(type, FixedLength(type))                        ' INT1 BIT INT2 INT4 INT8 FLT4 FLT8 DATETIM4 DATETIME MONEY4 MONEY
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F                          ' GUID INTN BITN FLTN MONEYN DATETIMN
                U8()
                Dim length As Integer = U8()
                Return If(length = 0, DBNull.Value, Fixed(type, length))
            Case &H6A, &H6C                                                  ' DECIMALN NUMERICN
                U8() : U8()
                Dim scale As Integer = U8()
                Dim length As Integer = U8()
                If length = 0 Then Return DBNull.Value
                Dim positive As Boolean = U8() = 1
                Dim magnitude As Byte() = Bytes(length - 1)
                Array.Resize(magnitude, 16)
                Dim value As New Decimal(BitConverter.ToInt32(magnitude, 0), BitConverter.ToInt32(magnitude, 4),
                                         BitConverter.ToInt32(magnitude, 8), Not positive, CByte(scale))
                ' The decimal is passed on as a Double, so a value with more significant digits
                ' than a Double holds comes out rounded, whereas SQL Server keeps decimal and
                ' numeric parameters exact.
                Return CDbl(value)
            Case &H28                                                        ' DATEN
                Dim length As Integer = U8()
                Return If(length = 0, DBNull.Value, DbDate(ReadDate()))
            Case &H29, &H2A, &H2B                                            ' TIMEN DATETIME2N DATETIMEOFFSETN
                Dim scale As Integer = U8()
                Dim length As Integer = U8()
                If length = 0 Then Return DBNull.Value
                Dim timeLength As Integer = If(type = &H29, length, length - 3 - If(type = &H2B, 2, 0))
                Dim units As Byte() = Bytes(timeLength)
                Array.Resize(units, 8)
                Dim time As New TimeSpan(BitConverter.ToInt64(units, 0) * CLng(10 ^ (7 - scale)))
                If type = &H29 Then Return time.ToString("hh\:mm\:ss\.FFFFFFF").TrimEnd("."c)
                Dim value As DateTime = ReadDate().Add(time)
                ' The offset is added to the UTC time and then dropped, so the returned string
                ' carries no zone, unlike a SQL Server datetimeoffset, which keeps the offset with
                ' the value.
                If type = &H2B Then value = value.AddMinutes(BitConverter.ToInt16(Bytes(2), 0))  ' UTC と時差 → 現地時刻
                Return DbDate(value)
            Case &HA5, &HAD                                                  ' BIGVARBINARY BIGBINARY
                Return VarBytes(U16())
            Case &HA7, &HAF, &HE7, &HEF                                      ' BIGVARCHAR BIGCHAR NVARCHAR NCHAR
                Dim maxLength As Integer = U16()
                Dim collation As Byte() = Bytes(5)
                Dim raw As Object = VarBytes(maxLength)
                If raw Is DBNull.Value Then Return raw
                Return If(type >= &HE7, Encoding.Unicode, CollationEncoding(collation)).GetString(DirectCast(raw, Byte()))
            Case &H22, &H23, &H63                                            ' IMAGE TEXT NTEXT
                I32()
                Dim collation As Byte() = If(type = &H22, Nothing, Bytes(5))
                Dim length As Integer = I32()
                If length = -1 Then Return DBNull.Value
                Dim raw As Byte() = Bytes(length)
                If type = &H22 Then Return raw
                Return If(type = &H63, Encoding.Unicode, CollationEncoding(collation)).GetString(raw)
            Case Else
                ' Any TYPE_INFO not listed above, such as xml, sql_variant or a table-valued
                ' parameter, throws here, while SQL Server accepts those parameter types.
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2") & " is not supported by the stand-in")
        End Select
    End Function

    Private Shared Function FixedLength(ByVal type As Integer) As Integer
        Select Case type
            Case &H30, &H32 : Return 1
            Case &H34 : Return 2
            Case &H38, &H3B, &H3A, &H7A : Return 4
            Case Else : Return 8
        End Select
    End Function

    ''' <summary>固定長の値（長さは型と length から決まる）</summary>
    Private Function Fixed(ByVal type As Integer, ByVal length As Integer) As Object
        Select Case type
            Case &H32, &H68 : Return If(U8() <> 0, "True", "False")
            Case &H3B, &H3E, &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(Bytes(4), 0)), BitConverter.ToDouble(Bytes(8), 0))
            Case &H3A, &H3D, &H6F
                If length = 4 Then
                    Dim days As Integer = U16()
                    Return DbDate(New DateTime(1900, 1, 1).AddDays(days).AddMinutes(U16()))
                End If
                Dim day As Integer = I32()
                Return DbDate(New DateTime(1900, 1, 1).AddDays(day).AddMilliseconds(Math.Round(I32() * 10 / 3.0)))
            Case &H7A, &H3C, &H6E
                If length = 4 Then Return I32() / 10000.0
                Dim high As Long = I32()
                Dim low As Long = I32() And &HFFFFFFFFL
                Return ((high << 32) Or low) / 10000.0
            Case &H24 : Return New Guid(Bytes(16)).ToString().ToUpperInvariant()
            Case Else ' 整数
                Select Case length
                    Case 1 : Return CLng(U8())
                    Case 2 : Return CLng(BitConverter.ToInt16(Bytes(2), 0))
                    Case 4 : Return CLng(I32())
                    Case Else : Return I64()
                End Select
        End Select
    End Function

    ''' <summary>USHORT 長の値、最大長 0xFFFF なら PLP（8バイトの全長＋チャンク列＋0）</summary>
    Private Function VarBytes(ByVal maxLength As Integer) As Object
        If maxLength <> &HFFFF Then
            Dim length As Integer = U16()
            Return If(length = &HFFFF, DBNull.Value, Bytes(length))
        End If
        If I64() = -1 Then Return DBNull.Value
        Dim all As New MemoryStream()
        Do
            Dim chunk As Integer = I32()
            If chunk = 0 Then Exit Do
            all.Write(data, Pos, chunk)
            Pos += chunk
        Loop
        Return all.ToArray()
    End Function

    ''' <summary>3バイトの 0001-01-01 からの日数</summary>
    Private Function ReadDate() As DateTime
        Dim b As Byte() = Bytes(3)
        Return DateTime.MinValue.AddDays(b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
    End Function

    Private Shared Function DbDate(ByVal value As DateTime) As String
        Return value.ToString(If(value.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>照合順序（LCID とフラグ、ソートID）から varchar のコードページを決める</summary>
    Private Shared Function CollationEncoding(ByVal collation As Byte()) As Encoding
        If (collation(3) And &H4) <> 0 Then Return Encoding.UTF8
        ' Every nonzero sort ID gives code page 1252 here, whereas SQL Server uses the code page
        ' of that SQL collation, which for some sort IDs is a different one.
        If collation(4) <> 0 Then Return Encoding.GetEncoding(1252)
        Try
            Dim lcid As Integer = collation(0) Or (CInt(collation(1)) << 8) Or ((CInt(collation(2)) And &HF) << 16)
            Return Encoding.GetEncoding(New CultureInfo(lcid).TextInfo.ANSICodePage)
        Catch ex As Exception
            Return Encoding.GetEncoding(1252)
        End Try
    End Function

End Class
