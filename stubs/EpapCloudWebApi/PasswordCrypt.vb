' Stand-in for the e-PAP cloud Web API: DES encryption of a group's DB password, the inverse of ScanSnapDataLogic.DecryptString.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public NotInheritable Class PasswordCrypt

    ''' <summary>The key string, literally.</summary>
    Public Const DecodeKey As String = "<DECODE_KEY>"

    Private Sub New()
    End Sub

    ''' <summary>UTF-8 text, DES-CBC with key = IV = the UTF-8 key folded to 8 bytes, Base64.</summary>
    Public Shared Function EncryptString(ByVal plain As String, ByVal key As String) As String
        If String.IsNullOrEmpty(plain) Then Return ""
        Using des As New DESCryptoServiceProvider()
            Dim keyBytes As Byte() = Encoding.UTF8.GetBytes(key)
            des.Key = ResizeBytesArray(keyBytes, des.Key.Length)
            des.IV = ResizeBytesArray(keyBytes, des.IV.Length)
            Dim data As Byte() = Encoding.UTF8.GetBytes(plain)
            Using ms As New MemoryStream()
                Using cs As New CryptoStream(ms, des.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(data, 0, data.Length)
                    cs.FlushFinalBlock()
                    Return Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Using
    End Function

    ''' <summary>Same folding as ScanSnapDataLogic.ResizeBytesArray: copy when shorter, XOR-fold when longer.</summary>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
        Dim newBytes(newSize - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            newBytes(i Mod newSize) = newBytes(i Mod newSize) Xor bytes(i)
        Next
        Return newBytes
    End Function

End Class
