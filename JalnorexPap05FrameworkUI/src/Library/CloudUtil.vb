Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Jalnorex.EpapCloud.EpapWebapi.Model

Namespace Global.Jalnorex.Pap05.Framework.Library

    ''' <summary>
    ''' e-PAPクラウド Web API の呼出し。
    ''' 基底アドレスは HKLM …\ePAPCloud\SystemInfo の WebApiUrl（RegUtil で読む）。
    ''' 要求はフォーム形式の POST（メンテナンス情報のみ GET）、応答は XmlSerializer 形式の XML。
    ''' 接続できない・HTTP エラー・応答が読めない場合は例外を投げる（呼出元で捕捉する）。
    ''' </summary>
    Public Class CloudUtil

        ''' <summary>レジストリのサブキー</summary>
        Private Const REG_SUBKEY As String = "\SystemInfo"
        ''' <summary>レジストリの値名</summary>
        Private Const REG_WEBAPIURL As String = "WebApiUrl"
        ''' <summary>タイムアウト（ミリ秒）</summary>
        Private Const TIMEOUT_MS As Integer = 30000

        ''' <summary>
        ''' True の間、RegUtil.ForceCloud に関わらず ePAPCloud キーから基底アドレスを読む。
        ''' （False のときは RegUtil.ForceCloud に従う）
        ''' </summary>
        Public Shared Property ForceCloud As Boolean = False

        ''' <summary>このインスタンスで最後に Login して得た認証キー（Logout で終了させる）</summary>
        Private lastAuthKey As String = ""

        ''' <summary>
        ''' ログインする。
        ''' </summary>
        ''' <param name="userID">ユーザID</param>
        ''' <param name="passWord">パスワード</param>
        ''' <returns>ReturnCode "00" で AuthKey・最終ログイングループID・グループ一覧、それ以外はサーバのメッセージ</returns>
        Public Function Login(ByVal userID As String, ByVal passWord As String) As LoginModel
            ' Posted as the form userID=...&passWord=... to api/login under the registry base
            ' address.
            Dim result As LoginModel = Send(Of LoginModel)("api/login", New String(,) {{"userID", userID}, {"passWord", passWord}})
            ' "00".Equals tolerates a Nothing ReturnCode. Only a successful login replaces
            ' lastAuthKey, so a failed attempt keeps the key of an earlier one.
            If "00".Equals(result.ReturnCode) Then
                lastAuthKey = result.AuthKey
            End If
            Return result
        End Function

        ''' <summary>
        ''' グループにログインし、グループのDBサーバ設定を取得する。
        ''' </summary>
        ''' <param name="authKey">認証キー</param>
        ''' <param name="groupID">グループID</param>
        ''' <returns>ReturnCode "00" でDB設定（DbPassword は暗号化されたまま）、それ以外はサーバのメッセージ</returns>
        Public Function LoginGroup(ByVal authKey As String, ByVal groupID As String) As LoginGroupModel
            ' Leaves lastAuthKey untouched, so Logout still sends the key from the last successful
            ' Login.
            Return Send(Of LoginGroupModel)("api/logingroup", New String(,) {{"authKey", authKey}, {"groupID", groupID}})
        End Function

        ''' <summary>
        ''' ログアウトする（サーバのセッションを終了する）。
        ''' このインスタンスで Login していればその認証キーを、していなければユーザのすべてのセッションを終了する。
        ''' </summary>
        ''' <param name="userID">ユーザID</param>
        Public Sub Logout(ByVal userID As String)
            ' lastAuthKey is "" when this instance has no successful Login or has already logged
            ' out, and it is then posted as an empty field.
            Dim body As String = Request("api/logout", New String(,) {{"userID", userID}, {"authKey", lastAuthKey}})
            Dim doc As New XmlDocument
            doc.LoadXml(body)
            ' The reply is read as plain XML rather than through a model; a missing ReturnCode
            ' element counts as a failure.
            Dim codeNode As XmlNode = doc.DocumentElement.SelectSingleNode("ReturnCode")
            Dim code As String = If(codeNode Is Nothing, "", codeNode.InnerText)
            If Not "00".Equals(code) Then
                Dim msgNode As XmlNode = doc.DocumentElement.SelectSingleNode("ReturnMessage")
                Throw New InvalidOperationException(If(msgNode Is Nothing, "ログアウトに失敗しました。", msgNode.InnerText))
            End If
            ' Cleared only after a "00" reply, so after a failed Logout the key is still there for
            ' a retry.
            lastAuthKey = ""
        End Sub

        ''' <summary>
        ''' 現在のメンテナンス情報を取得する。
        ''' </summary>
        ''' <returns>メンテナンス情報</returns>
        Public Function GetMaintenanceInfo() As MaintenanceModel
            ' Passing Nothing for the fields makes Request send a GET.
            Return Send(Of MaintenanceModel)("api/maintenance", Nothing)
        End Function

        ''' <summary>
        ''' 要求を送り、応答の XML をモデルに変換する。
        ''' </summary>
        Private Function Send(Of T)(ByVal path As String, ByVal fields As String(,)) As T
            Dim body As String = Request(path, fields)
            ' The reply's root element must match the XML root of T (the class name unless
            ' attributes say otherwise), or Deserialize throws InvalidOperationException.
            Dim serializer As New XmlSerializer(GetType(T))
            Using reader As New StringReader(body)
                Return CType(serializer.Deserialize(reader), T)
            End Using
        End Function

        ''' <summary>
        ''' HTTP 要求を送り、応答本文を返す。fields が Nothing なら GET、それ以外はフォーム形式の POST。
        ''' </summary>
        Private Function Request(ByVal path As String, ByVal fields As String(,)) As String
            ' Because the base always ends in "/", the relative path is appended: a base ending in
            ' .../app/ plus api/login gives .../app/api/login. Without the slash, the app segment
            ' would be replaced.
            Dim uri As New Uri(GetBaseUri(), path)
            Dim req As HttpWebRequest = CType(WebRequest.Create(uri), HttpWebRequest)
            ' Allows 30 seconds for getting the request stream and the response, and separately 30
            ' seconds for each read or write on those streams.
            req.Timeout = TIMEOUT_MS
            req.ReadWriteTimeout = TIMEOUT_MS
            req.Accept = "application/xml"
            ' Loopback addresses bypass any configured proxy.
            If uri.IsLoopback Then
                req.Proxy = Nothing
            End If

            If fields Is Nothing Then
                req.Method = "GET"
            Else
                Dim form As New StringBuilder
                ' Each row of fields is one name/value pair, joined with & in order: {{"userID","a
                ' b"}} becomes userID=a%20b.
                For i As Integer = 0 To fields.GetLength(0) - 1
                    If form.Length > 0 Then form.Append("&"c)
                    form.Append(Uri.EscapeDataString(fields(i, 0)))
                    form.Append("="c)
                    ' A Nothing value is sent as an empty value.
                    form.Append(Uri.EscapeDataString(If(fields(i, 1), "")))
                Next
                Dim data As Byte() = Encoding.UTF8.GetBytes(form.ToString())
                req.Method = "POST"
                req.ContentType = "application/x-www-form-urlencoded; charset=utf-8"
                ' ContentLength is the UTF-8 byte count, which exceeds the character count for
                ' Japanese text, and it must be set before GetRequestStream.
                req.ContentLength = data.Length
                Using reqStream As Stream = req.GetRequestStream()
                    reqStream.Write(data, 0, data.Length)
                End Using
            End If

            ' GetResponse throws WebException for error status codes, so HTTP errors reach the
            ' caller as exceptions. The body is always decoded as UTF-8, whatever the response
            ' header says.
            Using res As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
                Using sr As New StreamReader(res.GetResponseStream(), Encoding.UTF8)
                    Return sr.ReadToEnd()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Web API の基底アドレスをレジストリから取得する。
        ''' </summary>
        Private Shared Function GetBaseUri() As Uri
            ' Either flag selects the ePAPCloud key; when both are False the ePAP key is read.
            Dim cloud As Boolean = ForceCloud OrElse RegUtil.ForceCloud
            Dim url As String = RegUtil.GetValue(REG_SUBKEY, REG_WEBAPIURL, cloud)
            ' A missing or empty value stops every call with a message that names
            ' SystemInfo\WebApiUrl.
            If String.IsNullOrEmpty(url) Then
                Throw New InvalidOperationException("e-PAPクラウドのWeb APIのアドレス（" & REG_SUBKEY.TrimStart("\"c) & "\" & REG_WEBAPIURL & "）がレジストリに設定されていません。")
            End If
            If Not url.EndsWith("/") Then
                url &= "/"
            End If
            Return New Uri(url)
        End Function

    End Class

End Namespace
