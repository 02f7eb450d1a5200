' Stand-in for the attestation web service: its members, the keys it has issued, and its answers.
Imports System.IO

''' <summary>
''' 会員とパスワードを照合して認証キーを発行し、発行済みのキーを覚えておく。
''' </summary>
Public Class AttestationBook

    ''' <summary>パスワード誤り</summary>
    Public Const ErrorWrongPassword As String = "E001"
    ''' <summary>会員なし（空の会員IDを含む）</summary>
    Public Const ErrorUnknownMember As String = "E002"
    ''' <summary>checkAttestationKey: 発行済みのキー</summary>
    Public Const CheckOk As String = "OK"
    ''' <summary>checkAttestationKey: それ以外</summary>
    Public Const CheckNg As String = "NG"

    Private ReadOnly _passwords As New Dictionary(Of String, String)(StringComparer.Ordinal)
    Private ReadOnly _issued As New Dictionary(Of String, String)(StringComparer.Ordinal)
    Private ReadOnly _lock As New Object

    ''' <summary>
    ''' "memberId,password" の行を読む。空行と # で始まる行は読み飛ばす。
    ''' </summary>
    Public Shared Function Load(path As String) As AttestationBook
        Dim book As New AttestationBook
        For Each line As String In File.ReadAllLines(path)
            Dim text As String = line.Trim()
            If text.Length = 0 OrElse text.StartsWith("#") Then Continue For
            Dim comma As Integer = text.IndexOf(","c)
            If comma <= 0 Then Throw New InvalidDataException("bad member line: " & text)
            book._passwords(text.Substring(0, comma).Trim()) = text.Substring(comma + 1).Trim()
        Next
        Return book
    End Function

    ''' <summary>
    ''' 会員IDとパスワードが合えば新しいキーを発行して覚え、キーを返す。合わなければエラーコードを返す。
    ''' </summary>
    Public Function Issue(memberId As String, password As String, ByRef errorCode As String) As String
        Dim expected As String = Nothing
        If String.IsNullOrEmpty(memberId) OrElse Not _passwords.TryGetValue(memberId, expected) Then
            errorCode = ErrorUnknownMember
            Return Nothing
        End If
        If Not String.Equals(expected, password, StringComparison.Ordinal) Then
            errorCode = ErrorWrongPassword
            Return Nothing
        End If
        Dim key As String = Guid.NewGuid().ToString("D")
        SyncLock _lock
            _issued(key) = memberId
        End SyncLock
        errorCode = Nothing
        Return key
    End Function

    ''' <summary>
    ''' 発行済みのキーなら "OK"、それ以外（空を含む）は "NG"。
    ''' </summary>
    Public Function Check(key As String) As String
        If String.IsNullOrEmpty(key) Then Return CheckNg
        SyncLock _lock
            Return If(_issued.ContainsKey(key), CheckOk, CheckNg)
        End SyncLock
    End Function

End Class
