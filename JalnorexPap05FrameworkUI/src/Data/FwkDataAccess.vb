Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32

Namespace Global.Jalnorex.Pap05.Framework.Data

    ''' <summary>
    ''' フレームワーク自身のDBアクセス。クラウドのサーバ設定が保持されていればそれを、
    ''' なければレジストリのオンプレミス設定（ePap\DataBase\Pap05DB）を使う。
    ''' </summary>
    Friend NotInheritable Class FwkDataAccess

        ''' <summary>パスワードの復号キー</summary>
        Private Const DecodeKey As String = "<DECODE_KEY>"

        ''' <summary>クラウドのサーバ設定（FwkLoginLogic.SetCloudServerConfiguration が設定する）</summary>
        Friend Shared CloudDbServer As String
        ''' <summary>
        ''' CreateConnection is the only reader of these four fields, and it tests CloudDbServer
        ''' alone; the other three are used as they stand.
        ''' </summary>
        Friend Shared CloudPap05DBName As String
        Friend Shared CloudDbUserID As String
        Friend Shared CloudDbPassWord As String

        Private Sub New()
        End Sub

        ''' <summary>
        ''' SQLを実行し、結果の表を返す
        ''' </summary>
        Friend Shared Function SelectTable(ByVal sql As String, ByVal ParamArray params() As SqlParameter) As DataTable
            Using con As SqlConnection = CreateConnection()
                Using cmd As SqlCommand = con.CreateCommand()
                    cmd.CommandText = sql
                    cmd.Parameters.AddRange(params)
                    Dim table As New DataTable
                    Using adapter As New SqlDataAdapter(cmd)
                        ' Fill opens the closed connection and closes it again, and the Using
                        ' blocks dispose it, so no connection outlives a call; the filled
                        ' DataTable stays usable afterwards.
                        adapter.Fill(table)
                    End Using
                    Return table
                End Using
            End Using
        End Function

        ''' <summary>
        ''' 接続の作成
        ''' </summary>
        Private Shared Function CreateConnection() As SqlConnection
            Dim builder As New SqlConnectionStringBuilder
            ' Once CloudDbServer is set, even to an empty string, the cloud settings win;
            ' otherwise the registry key is read again on every call.
            If CloudDbServer IsNot Nothing Then
                builder.DataSource = CloudDbServer
                builder.InitialCatalog = CloudPap05DBName
                builder.UserID = CloudDbUserID
                builder.Password = DecryptCloudPassword(CloudDbPassWord)
            Else
                ' Opened read-only. If the key is absent, OpenSubKey returns Nothing and the next
                ' line throws NullReferenceException.
                Using reg As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\JalnorexSoftware\ePap\DataBase\Pap05DB", False)
                    builder.DataSource = CStr(reg.GetValue("Server"))
                    builder.InitialCatalog = CStr(reg.GetValue("DataBase"))
                    builder.UserID = CStr(reg.GetValue("UserID"))
                    builder.Password = DecodeRegistryPassword(CType(reg.GetValue("Password"), Byte()))
                End Using
            End If
            Return New SqlConnection(builder.ConnectionString)
        End Function

        ''' <summary>
        ''' レジストリのパスワード（AES、UTF-16）の復号
        ''' </summary>
        Private Shared Function DecodeRegistryPassword(ByVal sourceBinary As Byte()) As String
            ' The IV is fixed, so the same key and IV decrypt every stored password.
            Dim iv As Byte() = New Byte(15) {11, 3, 15, 6, 0, 1, 10, 5, 14, 7, 4, 2, 12, 9, 13, 8}
            Using sha256 As New SHA256Managed, rijndael As New RijndaelManaged
                ' SHA-256 of the UTF-16 bytes of DecodeKey gives a 32-byte key, so RijndaelManaged
                ' runs as AES-256 in its default CBC mode with PKCS7 padding.
                Dim key32 As Byte() = sha256.ComputeHash(Encoding.Unicode.GetBytes(DecodeKey))
                Using transform As ICryptoTransform = rijndael.CreateDecryptor(key32, iv)
                    ' TransformFinalBlock strips the padding; a wrong key or damaged data throws
                    ' CryptographicException.
                    Return Encoding.Unicode.GetString(transform.TransformFinalBlock(sourceBinary, 0, sourceBinary.Length))
                End Using
            End Using
        End Function

        ''' <summary>
        ''' クラウド設定のパスワード（DES、Base64、UTF-8）の復号
        ''' </summary>
        Private Shared Function DecryptCloudPassword(ByVal str As String) As String
            ' VB's string = treats Nothing as equal to String.Empty, so Nothing also returns an
            ' empty password without decrypting.
            If str = String.Empty Then
                Return String.Empty
            End If
            Using des As New DESCryptoServiceProvider
                Dim key As Byte() = Encoding.UTF8.GetBytes(DecodeKey)
                Dim key8(des.Key.Length - 1) As Byte
                ' Folds the UTF-8 key bytes into 8 bytes by XOR, with byte i going to position i
                ' Mod 8. With a 10-byte key, bytes 0 and 8 share key8(0), bytes 1 and 9 share
                ' key8(1), and bytes 2 to 7 stand alone.
                For i As Integer = 0 To key.Length - 1
                    key8(i Mod key8.Length) = key8(i Mod key8.Length) Xor key(i)
                Next
                Dim source As Byte() = Convert.FromBase64String(str)
                ' The same 8 bytes serve as both key and IV; text that is not valid Base64 has
                ' already thrown FormatException on the line above.
                Using transform As ICryptoTransform = des.CreateDecryptor(key8, key8)
                    Return Encoding.UTF8.GetString(transform.TransformFinalBlock(source, 0, source.Length))
                End Using
            End Using
        End Function

    End Class

End Namespace
