' Stand-in for the e-PAP cloud Web API: the four calls CloudUtil makes, answered from the data file (read on every request).
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

''' <summary>
''' Routes (form-encoded POST bodies, UTF-8; answers are XML as XmlSerializer writes the model classes):
'''   GET  /api/maintenance                      -> MaintenanceModel
'''   POST /api/login       userID, passWord     -> LoginModel
'''   POST /api/logingroup  authKey, groupID     -> LoginGroupModel
'''   POST /api/logout      userID[, authKey]    -> LogoutModel (ReturnCode, ReturnMessage)
''' Return codes: 00 ok; 10 unknown user; 11 wrong password; 20 unknown or ended auth key;
''' 21 group not the user's; 22 group not in the data; 90 missing parameter; 99 bad data file.
''' </summary>
Public Class CloudWebApi

    Private Class Session
        Public AuthKey As String
        Public UserID As String
        Public GroupID As String
        Public Created As DateTime
    End Class

    Private ReadOnly dataFile As String
    Private ReadOnly sessions As New Dictionary(Of String, Session)(StringComparer.Ordinal)
    Private ReadOnly sessionLock As New Object()

    Public Sub New(ByVal dataFile As String)
        Me.dataFile = dataFile
    End Sub

    Public Sub Handle(ByVal ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        Dim path As String = req.Url.AbsolutePath.TrimEnd("/"c).ToLowerInvariant()
        Dim status As Integer = 200
        Dim answer As XElement = Nothing
        Try
            Dim form As Dictionary(Of String, String) = ReadForm(req)
            Select Case path
                Case "/api/maintenance"
                    answer = Maintenance()
                Case "/api/login", "/api/logingroup", "/api/logout"
                    If req.HttpMethod <> "POST" Then
                        status = 405
                    ElseIf path = "/api/login" Then
                        answer = Login(Field(form, "userID"), Field(form, "passWord"))
                    ElseIf path = "/api/logingroup" Then
                        answer = LoginGroup(Field(form, "authKey"), Field(form, "groupID"))
                    Else
                        answer = Logout(Field(form, "userID"), Field(form, "authKey"))
                    End If
                Case Else
                    status = 404
            End Select
        Catch ex As Exception
            Console.Error.WriteLine(req.HttpMethod & " " & req.Url.AbsolutePath & ": " & ex.ToString())
            status = 500
            answer = Nothing
        End Try

        Try
            Dim res As HttpListenerResponse = ctx.Response
            res.StatusCode = status
            Dim bytes As Byte()
            If answer IsNot Nothing Then
                res.ContentType = "application/xml; charset=utf-8"
                Dim doc As New XDocument(New XDeclaration("1.0", "utf-8", Nothing), answer)
                bytes = Encoding.UTF8.GetBytes(doc.Declaration.ToString() & vbLf & doc.Root.ToString())
            Else
                res.ContentType = "text/plain; charset=utf-8"
                bytes = Encoding.UTF8.GetBytes(status.ToString() & vbLf)
            End If
            res.ContentLength64 = bytes.Length
            res.OutputStream.Write(bytes, 0, bytes.Length)
            res.OutputStream.Close()
            Dim code As String = If(answer Is Nothing, "", " " & CStr(answer.Element("ReturnCode")))
            Console.WriteLine(req.HttpMethod & " " & req.Url.AbsolutePath & " -> " & status.ToString() & code)
            Console.Out.Flush()
        Catch ex As Exception
            Console.Error.WriteLine("answer failed: " & ex.Message)
        End Try
    End Sub

    ' ---- the calls ----

    Private Function Maintenance() As XElement
        Dim data As XElement = LoadData()
        Dim m As XElement = data.Element("Maintenance")
        Dim st As String = If(m Is Nothing, "None", If(CStr(m.Attribute("Status")), "None"))
        Dim msg As String = If(m Is Nothing, "", m.Value.Trim())
        Select Case st
            Case "None", "Regular", "Ireagular"
                Return Answer("MaintenanceModel", "00", msg, New XElement("Status", st))
            Case Else
                Return Answer("MaintenanceModel", "99", "メンテナンス情報を取得できませんでした。", New XElement("Status", "None"))
        End Select
    End Function

    Private Function Login(ByVal userID As String, ByVal passWord As String) As XElement
        If userID = "" OrElse passWord = "" Then
            Return Answer("LoginModel", "90", "ユーザIDとパスワードを指定してください。")
        End If
        Dim data As XElement = LoadData()
        Dim user As XElement = FindUser(data, userID)
        If user Is Nothing Then
            Return Answer("LoginModel", "10", "ユーザIDまたはパスワードが正しくありません。")
        End If
        If Not String.Equals(CStr(user.Attribute("Password")), passWord, StringComparison.Ordinal) Then
            Return Answer("LoginModel", "11", "ユーザIDまたはパスワードが正しくありません。")
        End If

        Dim s As New Session With {.AuthKey = Guid.NewGuid().ToString("N"), .UserID = CStr(user.Attribute("ID")), .GroupID = "", .Created = DateTime.Now}
        SyncLock sessionLock
            sessions(s.AuthKey) = s
        End SyncLock

        Dim groups As New XElement("Groups")
        For Each ug As XElement In user.Elements("Group")
            Dim g As XElement = FindGroup(data, CStr(ug.Attribute("ID")))
            If g Is Nothing Then Continue For
            groups.Add(New XElement("GroupModel",
                                    New XElement("GroupID", CStr(g.Attribute("ID"))),
                                    New XElement("GroupKbn", If(CStr(g.Attribute("Kbn")), "")),
                                    New XElement("GroupName", If(CStr(g.Attribute("Name")), ""))))
        Next
        Return Answer("LoginModel", "00", "",
                      New XElement("AuthKey", s.AuthKey),
                      New XElement("GroupID", If(CStr(user.Attribute("LastGroup")), "")),
                      groups)
    End Function

    Private Function LoginGroup(ByVal authKey As String, ByVal groupID As String) As XElement
        If authKey = "" OrElse groupID = "" Then
            Return Answer("LoginGroupModel", "90", "認証キーとグループIDを指定してください。")
        End If
        Dim s As Session = Nothing
        SyncLock sessionLock
            sessions.TryGetValue(authKey, s)
        End SyncLock
        If s Is Nothing Then
            Return Answer("LoginGroupModel", "20", "認証キーが無効です。再度ログインしてください。")
        End If

        Dim data As XElement = LoadData()
        Dim user As XElement = FindUser(data, s.UserID)
        If user Is Nothing Then
            Return Answer("LoginGroupModel", "20", "認証キーが無効です。再度ログインしてください。")
        End If
        If Not user.Elements("Group").Any(Function(ug) String.Equals(CStr(ug.Attribute("ID")), groupID, StringComparison.OrdinalIgnoreCase)) Then
            Return Answer("LoginGroupModel", "21", "指定されたグループを利用する権限がありません。")
        End If
        Dim g As XElement = FindGroup(data, groupID)
        If g Is Nothing Then
            Return Answer("LoginGroupModel", "22", "指定されたグループが見つかりません。")
        End If

        SyncLock sessionLock
            s.GroupID = CStr(g.Attribute("ID"))
        End SyncLock
        Return Answer("LoginGroupModel", "00", "",
                      New XElement("DbServer", Text(g, "DbServer")),
                      New XElement("Pap05dbName", Text(g, "Pap05dbName")),
                      New XElement("Pap05logdbName", Text(g, "Pap05logdbName")),
                      New XElement("NMDBName", Text(g, "NMDBName")),
                      New XElement("NMLogDBName", Text(g, "NMLogDBName")),
                      New XElement("ShareDBName", Text(g, "ShareDBName")),
                      New XElement("DbUserID", Text(g, "DbUserID")),
                      New XElement("DbPassword", PasswordCrypt.EncryptString(Text(g, "DbPassword"), PasswordCrypt.DecodeKey)))
    End Function

    Private Function Logout(ByVal userID As String, ByVal authKey As String) As XElement
        If userID = "" Then
            Return Answer("LogoutModel", "90", "ユーザIDを指定してください。")
        End If
        Dim ended As Integer = 0
        SyncLock sessionLock
            Dim keys As New List(Of String)
            For Each s As Session In sessions.Values
                If Not String.Equals(s.UserID, userID, StringComparison.OrdinalIgnoreCase) Then Continue For
                If authKey <> "" AndAlso s.AuthKey <> authKey Then Continue For
                keys.Add(s.AuthKey)
            Next
            For Each k As String In keys
                sessions.Remove(k)
            Next
            ended = keys.Count
        End SyncLock
        Return Answer("LogoutModel", "00", "ログアウトしました。（終了したセッション：" & ended.ToString() & "件）")
    End Function

    ' ---- helpers ----

    Private Function LoadData() As XElement
        Return XDocument.Load(dataFile).Root
    End Function

    Private Shared Function FindUser(ByVal data As XElement, ByVal userID As String) As XElement
        Dim users As XElement = data.Element("Users")
        If users Is Nothing Then Return Nothing
        Return users.Elements("User").FirstOrDefault(Function(u) String.Equals(CStr(u.Attribute("ID")), userID, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function FindGroup(ByVal data As XElement, ByVal groupID As String) As XElement
        Dim groups As XElement = data.Element("Groups")
        If groups Is Nothing Then Return Nothing
        Return groups.Elements("Group").FirstOrDefault(Function(g) String.Equals(CStr(g.Attribute("ID")), groupID, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function Text(ByVal parent As XElement, ByVal name As String) As String
        Dim e As XElement = parent.Element(name)
        Return If(e Is Nothing, "", e.Value.Trim())
    End Function

    ''' <summary>
    ''' Only the elements passed in are written, so error answers lack AuthKey, Groups, Status or
    ''' the DB fields. XmlSerializer would write the model's "" defaults as empty elements. A client
    ''' that deserializes these answers still ends up with the "" defaults.
    ''' </summary>
    Private Shared Function Answer(ByVal rootName As String, ByVal code As String, ByVal message As String, ParamArray content As Object()) As XElement
        Dim root As New XElement(rootName, New XElement("ReturnCode", code), New XElement("ReturnMessage", message))
        root.Add(content)
        Return root
    End Function

    Private Shared Function Field(ByVal form As Dictionary(Of String, String), ByVal name As String) As String
        Dim v As String = Nothing
        If form.TryGetValue(name, v) Then Return v
        Return ""
    End Function

    ''' <summary>Reads a form-encoded body (UTF-8) and the query string; names are case-insensitive.</summary>
    Private Shared Function ReadForm(ByVal req As HttpListenerRequest) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim q As String = req.Url.Query.TrimStart("?"c)
        ParsePairs(q, result)
        If req.HasEntityBody Then
            Using sr As New StreamReader(req.InputStream, Encoding.UTF8)
                ParsePairs(sr.ReadToEnd(), result)
            End Using
        End If
        Return result
    End Function

    Private Shared Sub ParsePairs(ByVal text As String, ByVal into As Dictionary(Of String, String))
        If String.IsNullOrEmpty(text) Then Return
        For Each pair As String In text.Split("&"c)
            If pair = "" Then Continue For
            Dim eq As Integer = pair.IndexOf("="c)
            Dim k As String = If(eq < 0, pair, pair.Substring(0, eq))
            Dim v As String = If(eq < 0, "", pair.Substring(eq + 1))
            into(Uri.UnescapeDataString(k.Replace("+", " "))) = Uri.UnescapeDataString(v.Replace("+", " "))
        Next
    End Sub

End Class
