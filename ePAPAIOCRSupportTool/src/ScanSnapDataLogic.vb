' Reads client, staff, office and user master data from SQL Server and returns each result as a
' DataSet whose first table is renamed. Every query method builds its SQL text and passes it to
' SelectDS. SelectDS either opens its own connection and transaction through CreateSqlCon or runs
' on a connection and transaction the caller supplies. CreateSqlCon builds the connection string
' from registry values or from module-level cloud settings, and decrypts the password with
' DecodeString/StringEncoder (Rijndael) or DecryptString (DES). ResizeBytesArray fits the DES key
' text to the required key and IV lengths.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports ScanSnapCommonUtil.strcCloudInfo
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' Instances hold no fields, so one object can serve any number of calls; each call without a
''' caller connection opens and disposes its own.
''' </summary>
Public Class ScanSnapDataLogic

    ''' <summary>
    ''' 決裁情報テーブル(決裁年度)より年度決裁データ一覧の取得
    ''' </summary>
    ''' <param name="cloudInfo">クラウド情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectKomonsakiNen(cloudInfo As ScanSnapCommonUtil.strcCloudInfo) As DataSet

        ' The derived table MaxKmnInf picks the largest FromJigyoNendo for each KomonsakiID, so
        ' the first join keeps only each client's latest period row. The second join keeps rows
        ' whose 'Nen' subsystem is flagged in use and whose DataVersion is at least '2024'.
        Dim sql As String = "SELECT KmnInf.NaibuID, KmnInf.KomonsakiID, KmnInf.KomonsakiName, KmnInf.FromJigyoNendo," &
                            " KmnInf.ToJigyoNendo, KmnShori.FromJigyoNendo as FromJigyoNendoNen, KmnShori.ToJigyoNendo as ToJigyoNendoNen," &
                            " KmnShori.DataVersion as DataVersionNen FROM M_CmmKomonsakiInfo as KmnInf" &
                            " INNER JOIN (SELECT KomonsakiID AS MaxKomonsakiID, MAX(FromJigyoNendo) AS MaxFromJigyoNendo" &
                            " FROM M_CmmKomonsakiInfo GROUP BY KomonsakiID) AS MaxKmnInf ON" &
                            " KmnInf.KomonsakiID = MaxKmnInf.MaxKomonsakiID AND KmnInf.FromJigyoNendo = MaxKmnInf.MaxFromJigyoNendo" &
                            " INNER JOIN M_CmmKomonsakiShoriKbn AS KmnShori ON" &
                            " KmnInf.JimushoID = KmnShori.JimushoID AND KmnInf.NaibuID = KmnShori.NaibuID" &
                            " WHERE KmnShori.SubSystemID = 'Nen' AND KmnShori.SubSystemUseFlg = 'True'" &
                            " AND KmnShori.DataVersion >= '2024'" &
                            "ORDER BY KomonsakiID"

        ' The SQL contains only literals, so no parameter list is passed, and the rows come back
        ' in a table named KomonsakiList.
        Return SelectDS(cloudInfo, "KomonsakiList", sql, Nothing)

    End Function

    ''' <summary>
    ''' 決裁情報テーブル(決裁加工等)より決裁加工等データ一覧の取得
    ''' </summary>
    ''' <param name="cloudInfo">クラウド情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectKomonsakiKkt(cloudInfo As ScanSnapCommonUtil.strcCloudInfo) As DataSet

        ' Same query as SelectKomonsakiNen except that the subsystem filter is 'Kkt'. The output
        ' keeps the Nen-suffixed aliases, so callers read both results with the same column names
        ' and table name.
        Dim sql As String = "SELECT KmnInf.NaibuID, KmnInf.KomonsakiID, KmnInf.KomonsakiName, KmnInf.FromJigyoNendo," &
                            " KmnInf.ToJigyoNendo, KmnShori.FromJigyoNendo as FromJigyoNendoNen, KmnShori.ToJigyoNendo as ToJigyoNendoNen," &
                            " KmnShori.DataVersion as DataVersionNen FROM M_CmmKomonsakiInfo as KmnInf" &
                            " INNER JOIN (SELECT KomonsakiID AS MaxKomonsakiID, MAX(FromJigyoNendo) AS MaxFromJigyoNendo" &
                            " FROM M_CmmKomonsakiInfo GROUP BY KomonsakiID) AS MaxKmnInf ON" &
                            " KmnInf.KomonsakiID = MaxKmnInf.MaxKomonsakiID AND KmnInf.FromJigyoNendo = MaxKmnInf.MaxFromJigyoNendo" &
                            " INNER JOIN M_CmmKomonsakiShoriKbn AS KmnShori ON" &
                            " KmnInf.JimushoID = KmnShori.JimushoID AND KmnInf.NaibuID = KmnShori.NaibuID" &
                            " WHERE KmnShori.SubSystemID = 'Kkt' AND KmnShori.SubSystemUseFlg = 'True'" &
                            " AND KmnShori.DataVersion >= '2024'" &
                            "ORDER BY KomonsakiID"

        Return SelectDS(cloudInfo, "KomonsakiList", sql, Nothing)

    End Function

    ''' <summary>
    ''' 年度職員マスタより職員情報の取得
    ''' </summary>
    ''' <param name="cloudInfo">クラウド情報</param>
    ''' <param name="dvNen">データバージョン(年度処理)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectNenShainInfo(cloudInfo As ScanSnapCommonUtil.strcCloudInfo, ByVal dvNen As String) As DataSet

        ' dvNen is joined into the table name rather than passed as a parameter, so only letters,
        ' digits and underscores are accepted. An empty string passes and reads M_NenShainInfo
        ' itself, while "2024" reads M_NenShainInfo2024.
        If dvNen IsNot Nothing AndAlso Not Regex.IsMatch(dvNen, "^[0-9A-Za-z_]*$") Then
            Throw New ArgumentException("dvNen")
        End If

        ' Rows are limited to the fixed office ID and to TeiseiTaihiKbn '0'.
        Dim sql As String = "SELECT NaibuID, KanriID, ShainCode, ShainName FROM M_NenShainInfo" & dvNen &
                            " WHERE JimushoID = 'Jalnorex00' AND TeiseiTaihiKbn = '0'"
        ' The result table is named after dvNen, so each year's staff list arrives under its own
        ' table name.
        Return SelectDS(cloudInfo, dvNen.ToString(), sql, Nothing)

    End Function

    ''' <summary>
    ''' 自治体情報の取得
    ''' </summary>
    ''' <param name="cloudInfo">クラウド情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectJimushoInfo(cloudInfo As ScanSnapCommonUtil.strcCloudInfo) As DataSet

        ' Returns every column for the single fixed office ID.
        Dim sql As String = "SELECT * FROM M_CmmJimushoInfo WHERE JimushoID = 'Jalnorex00'"

        Return SelectDS(cloudInfo, "JimushoInfo", sql, Nothing)

    End Function

    ''' <summary>
    ''' ユーザー情報を取得する
    ''' </summary>
    ''' <param name="jimushoID">自治体ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectUserInfo(cloudInfo As ScanSnapCommonUtil.strcCloudInfo, ByVal jimushoID As String) As DataSet

        ' jimushoID is sent as a parameter, unlike the other queries, which use literals.
        Dim sql As String = "SELECT * FROM M_FwkUser WHERE JimushoID = @JimushoID"
        Dim paramList As New List(Of SqlParameter)
        ' A Nothing argument becomes an empty string, so the parameter always carries a value and
        ' matches rows with an empty JimushoID.
        paramList.Add(New SqlParameter("@JimushoID", If(jimushoID, String.Empty)))

        Return SelectDS(cloudInfo, "UserInfoList", sql, paramList)

    End Function

    ''' <summary>
    ''' 検索処理(台帳テーブル)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectDS(cloudInfo As ScanSnapCommonUtil.strcCloudInfo, ByVal tableName As String, ByVal sql As String,
                             ByVal paramList As List(Of SqlParameter),
                             Optional ByVal con As SqlConnection = Nothing,
                             Optional ByVal trans As SqlTransaction = Nothing) As DataSet

        Dim sqlDataAdapter As New SqlDataAdapter
        Dim ds As New DataSet
        Dim pCon As SqlConnection
        Dim pTrans As SqlTransaction

        ' Without a caller connection, SelectDS owns both the connection and the transaction: it
        ' opens them here and disposes them in Finally.
        If con Is Nothing Then
            pCon = CreateSqlCon(cloudInfo)
            pCon.Open()
            pTrans = pCon.BeginTransaction
        Else
            ' With a caller connection, trans must belong to it, because the command is created
            ' from pTrans.Connection. The caller keeps ownership, and nothing is closed here on
            ' either path.
            pCon = con
            pTrans = trans
        End If

        Dim sqlCommand As SqlCommand

        Try
            sqlCommand = pTrans.Connection.CreateCommand()
            sqlCommand.Transaction = pTrans
            sqlCommand.CommandType = CommandType.Text
            ' A CommandTimeout of 0 removes the time limit, so long queries run until the server
            ' finishes.
            sqlCommand.CommandTimeout = 0
            sqlCommand.CommandText = sql

            ' Parameters are added only for a non-empty list, and the same SqlParameter objects
            ' become part of this command's collection.
            If paramList IsNot Nothing AndAlso paramList.Count > 0 Then
                ''添付されているパラメータを追加する
                sqlCommand.Parameters.AddRange(paramList.ToArray)

            End If

            sqlDataAdapter.SelectCommand = sqlCommand
            ' Fill adds one table per result set, but only the first is renamed. A single SELECT
            ' therefore returns its rows under tableName, for example "KomonsakiList".
            sqlDataAdapter.Fill(ds)
            ds.Tables(0).TableName = tableName

            Return ds

        Catch ex As Exception
            ' On failure an owned transaction is rolled back and its connection closed before the
            ' rethrow. A caller's transaction is left for the caller to handle.
            If con Is Nothing Then
                'ロールバック
                pTrans.Rollback()
                pCon.Close()
            End If
            Throw ex

        Finally
            ' Finally runs after both Return and Throw, so an owned transaction and connection are
            ' disposed on every path.
            If con Is Nothing Then
                If pTrans IsNot Nothing Then
                    pTrans.Dispose()
                End If
                If pCon IsNot Nothing Then
                    pCon.Dispose()
                End If
            End If
        End Try

    End Function

    ''' <summary>
    ''' SQL接続処理
    ''' </summary>
    Private Function CreateSqlCon(cloudInfo As ScanSnapCommonUtil.strcCloudInfo, Optional ByVal dataBase As String = "Pap05DB") As SqlConnection

        ' The key is opened read-only in the 32-bit registry view. Its values are read only in the
        ' non-cloud branch, but the key is closed after either branch.
        Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\JalnorexSoftware\ePap\DataBase\Pap05DB", False)

        Dim conStr As New System.Text.StringBuilder()

        ' In the non-cloud branch, server, database and user ID come from registry strings, and
        ' the password comes from a binary value decrypted by DecodeString.
        If Not isCloud Then
            conStr.Append("Server=")
            conStr.Append(DirectCast(reg.GetValue("Server"), String))
            conStr.Append(";Database=")
            conStr.Append(DirectCast(reg.GetValue("DataBase"), String))
            conStr.Append(";password=")
            conStr.Append(DecodeString(CType(reg.GetValue("Password"), Byte()), "<DECODE_KEY>"))
            conStr.Append(";user id=")
            conStr.Append(DirectCast(reg.GetValue("UserID"), String))
        Else
            ' In the cloud branch, all four values come from module-level settings, and the stored
            ' password text is decrypted by DecryptString.
            conStr.Append("Server=")
            conStr.Append(dbServer)
            conStr.Append(";Database=")
            conStr.Append(pap05DBName)
            conStr.Append(";password=")
            conStr.Append(DecryptString(dbPassWord, "<DECODE_KEY>"))
            conStr.Append(";user id=")
            conStr.Append(dbUserID)
        End If
        If reg IsNot Nothing Then reg.Close()

        ' The connection is returned unopened; SelectDS opens it.
        Return New SqlConnection(conStr.ToString())

    End Function

    ''' <summary>
    ''' 復号化
    ''' </summary>
    Private Function DecodeString(ByVal sourceBinary As Byte(), ByVal key As String) As String

        ' The decrypted bytes are read as UTF-16 text, so the stored password must have been
        ' encrypted from UTF-16 bytes.
        Dim unicode As New UnicodeEncoding

        Return unicode.GetString(StringEncoder(sourceBinary, key, False))

    End Function

    ''' <summary>
    ''' 暗号化・復号化と汎用文字列化処理
    ''' </summary>
    Protected Function StringEncoder(ByVal sourceData As Byte(), ByVal key As String, ByVal isEncode As Boolean) As Byte()

        ' 初期化ベクトル
        Dim iv As Byte() = New Byte(15) {11, 3, 15, 6, 0, 1, 10, 5, 14, 7, 4, 2, 12, 9, 13, 8}
        'Rijndaelマネージクラスのインスタンスを作成
        Dim rijndael As New RijndaelManaged
        Dim unicode As New UnicodeEncoding
        Dim rtnBuff As Byte()
        Dim output As MemoryStream = Nothing
        Dim encStream As CryptoStream = Nothing

        ' The key is the SHA-256 hash of the UTF-16 key text, which gives 32 bytes, that is a
        ' 256-bit key. The IV is the fixed 16-byte array, so the same input and key always produce
        ' the same output under RijndaelManaged's default CBC mode and PKCS7 padding.
        Dim sha256 As New System.Security.Cryptography.SHA256Managed
        Try
            '共有鍵を作成
            Dim key32 As Byte() = sha256.ComputeHash(unicode.GetBytes(key))

            '対称鍵暗号オブジェクトの作成
            Dim transform As ICryptoTransform
            ' Both directions use the same key and IV, so output encrypted here can be passed back
            ' with isEncode False to recover the input.
            If isEncode Then
                'Rijndael暗号化オブジェクトの作成
                transform = rijndael.CreateEncryptor(key32, iv)
            Else
                'Rijndael復号化オブジェクトの作成
                transform = rijndael.CreateDecryptor(key32, iv)
            End If
            'メモリストリームの作成
            output = New System.IO.MemoryStream
            'CryptoStream作成
            encStream = New CryptoStream(output, transform, System.Security.Cryptography.CryptoStreamMode.Write)

            '書き込み
            encStream.Write(sourceData, 0, sourceData.Length)
            ' FlushFinalBlock pads and writes the last block when encrypting, or removes the
            ' padding when decrypting. Without it, the final bytes would be missing from
            ' output.ToArray.
            encStream.FlushFinalBlock()

            rtnBuff = output.ToArray

            Return rtnBuff

        Catch ex As Exception
            Throw ex
        Finally
            'クローズ
            If encStream IsNot Nothing Then
                ' The streams are closed even when the transform throws. Closing the CryptoStream
                ' also closes output, and the second Close has no further effect.
                encStream.Close()
            End If
            If output IsNot Nothing Then
                output.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' 暗号文字列をデコードする
    ''' </summary>
    ''' <param name="str">暗号文字列</param>
    ''' <returns>デコード後文字列</returns>
    ''' <remarks></remarks>
    Public Function DecryptString(ByVal str As String, ByVal key As String) As String
        ' In Visual Basic, a Nothing string also equals String.Empty, so both empty and Nothing
        ' input return an empty string without decrypting.
        If str = String.Empty Then
            Return String.Empty
        End If

        'DESCryptoServiceProviderオブジェクトを作成
        Dim des As New DESCryptoServiceProvider

        '共有鍵を作成
        Dim key32 As Byte() = System.Text.Encoding.UTF8.GetBytes(key)

        'キーと初期化ベクタのサイズを調整する
        des.Key = ResizeBytesArray(key32, des.Key.Length)
        ' The same UTF-8 key bytes fill both Key and IV, each 8 bytes for DES. A shorter key is
        ' zero-padded and a longer one is folded with XOR by ResizeBytesArray.
        des.IV = ResizeBytesArray(key32, des.IV.Length)

        '文字列をバイト型配列にする
        Dim byteDec As Byte() = Convert.FromBase64String(str)

        'メモリストリームの作成
        Dim encryptedStream As New System.IO.MemoryStream(byteDec)

        '復号化するためのオブジェクトを作成
        Dim decryptor As ICryptoTransform = des.CreateDecryptor

        '復号化ストリームの作成
        Dim encryptStream As New CryptoStream(encryptedStream, decryptor, CryptoStreamMode.Read)

        '復号化されたデータをすべて読み取る
        Dim strDec As String
        ' Reading through a CryptoStream in Read mode decrypts as the reader pulls data, and the
        ' plaintext is decoded as UTF-8.
        Dim sr As New StreamReader(encryptStream, System.Text.Encoding.UTF8)
        strDec = sr.ReadToEnd()
        sr.Close()

        '閉じる
        encryptStream.Close()
        encryptedStream.Close()

        Return strDec
    End Function

    'バイト型配列のサイズを変更
    Private Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
        'Byteから成る配列を定義する
        Dim newBytes(newSize - 1) As Byte
        '新しい配列に値をコピーする
        If bytes.Length <= newSize Then
            ' When the source fits, it is copied to the front and the rest stays zero. For
            ' example, a 5-byte key resized to 8 gives those 5 bytes followed by three zero bytes.
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            ' A longer source is folded: byte i is XORed into position i mod newSize. For example,
            ' 10 bytes into 8 gives positions 0 and 1 the values bytes(0) Xor bytes(8) and
            ' bytes(1) Xor bytes(9), while positions 2 to 7 keep bytes 2 to 7.
            Dim o As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                newBytes(o) = newBytes(o) Xor bytes(i)
                o += 1
                If o >= newBytes.Length Then
                    o = 0
                End If
            Next
        End If
        Return newBytes
    End Function
End Class
