' Stand-in for the attestation web service (login/attestation.asmx): SOAP 1.1 getAttestationKey and checkAttestationKey on 127.0.0.1.
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports System.Xml.Linq

''' <summary>
''' 認証 Web サービスの代わり。HttpListener で SOAP 1.1（document/literal wrapped）の POST に答える。
''' 使い方: AttestationStandIn.exe [--port 18081] [--members members.txt]
''' </summary>
Module Program

    Private ReadOnly SoapNs As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly ServiceNs As XNamespace = "http://tempuri.org/login/attestation"
    Private Const ActionPrefix As String = "http://tempuri.org/login/attestation/"

    Private _book As AttestationBook

    Function Main(args As String()) As Integer
        Dim port As Integer = 18081
        Dim membersPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "members.txt")
        Dim i As Integer = 0
        While i < args.Length
            Select Case args(i)
                Case "--port"
                    i += 1
                    If i >= args.Length OrElse Not Integer.TryParse(args(i), port) OrElse port < 1 OrElse port > 65535 Then
                        Console.Error.WriteLine("--port needs a port number")
                        Return 2
                    End If
                Case "--members"
                    i += 1
                    If i >= args.Length Then
                        Console.Error.WriteLine("--members needs a file")
                        Return 2
                    End If
                    membersPath = args(i)
                Case Else
                    Console.Error.WriteLine("usage: AttestationStandIn.exe [--port N] [--members FILE]")
                    Return 2
            End Select
            i += 1
        End While

        Dim prefix As String = "http://127.0.0.1:" & port & "/"
        Dim listener As New HttpListener
        Try
            _book = AttestationBook.Load(membersPath)
            ' The listener prefix is the server root and Dispatch never looks at the URL path, so
            ' a POST to any path is answered. An ASMX service, by contrast, answers only at its
            ' own .asmx URL.
            listener.Prefixes.Add(prefix)
            listener.Start()
        Catch ex As Exception
            Console.Error.WriteLine("cannot start on " & prefix & " with " & membersPath & ": " & ex.Message)
            Return 1
        End Try
        Console.WriteLine("listening on " & prefix)

        Do
            Dim context As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(AddressOf HandleRequest, context)
        Loop
    End Function

    Private Sub HandleRequest(state As Object)
        Dim context As HttpListenerContext = DirectCast(state, HttpListenerContext)
        Try
            If context.Request.HttpMethod <> "POST" Then
                context.Response.AddHeader("Allow", "POST")
                WriteText(context, 405, "text/plain; charset=utf-8", "attestation stand-in: SOAP 1.1 POST only")
                Return
            End If
            Dim response As XElement = Dispatch(context.Request)
            WriteXml(context, 200, Envelope(response))
        Catch ex As SoapClientException
            Console.WriteLine("fault: " & ex.Message)
            WriteXml(context, 500, Envelope(Fault("soap:Client", ex.Message)))
        Catch ex As Exception
            Console.WriteLine("fault: " & ex.ToString())
            Try
                WriteXml(context, 500, Envelope(Fault("soap:Server", ex.Message)))
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' 要求を読み、SOAPAction と Body の要素から操作を決めて答えの要素を返す。
    ''' </summary>
    Private Function Dispatch(request As HttpListenerRequest) As XElement
        Dim doc As XDocument
        Try
            doc = XDocument.Load(request.InputStream)
        Catch ex As XmlException
            Throw New SoapClientException("The request is not well-formed XML: " & ex.Message)
        End Try

        ' Only the SOAP 1.1 envelope namespace is accepted, so a SOAP 1.2 request gets a
        ' soap:Client fault, whereas an ASMX service accepts SOAP 1.2 as well.
        If doc.Root Is Nothing OrElse doc.Root.Name <> SoapNs + "Envelope" Then
            Throw New SoapClientException("The request is not a SOAP 1.1 Envelope.")
        End If
        Dim body As XElement = doc.Root.Element(SoapNs + "Body")
        Dim operation As XElement = If(body Is Nothing, Nothing, body.Elements().FirstOrDefault())
        If operation Is Nothing Then
            Throw New SoapClientException("The SOAP Body holds no operation element.")
        End If

        Dim action As String = If(request.Headers("SOAPAction"), "").Trim().Trim(""""c)
        Dim name As String
        If action.StartsWith(ActionPrefix, StringComparison.Ordinal) Then
            name = action.Substring(ActionPrefix.Length)
        Else
            Throw New SoapClientException("Server did not recognize the value of HTTP Header SOAPAction: " & action & ".")
        End If
        If operation.Name <> ServiceNs + name Then
            Throw New SoapClientException("The Body element " & operation.Name.ToString() & " does not match SOAPAction " & action & ".")
        End If

        Select Case name
            Case "getAttestationKey"
                Dim memberId As String = Child(operation, "memberId")
                Dim errorCode As String = Nothing
                Dim key As String = _book.Issue(memberId, Child(operation, "password"), errorCode)
                Console.WriteLine("getAttestationKey " & memberId & " -> " & If(key IsNot Nothing, "key " & key, "error " & errorCode))
                Dim result As New XElement(ServiceNs + "getAttestationKeyResult")
                If key IsNot Nothing Then
                    result.Add(New XElement(ServiceNs + "AttestationKey", key))
                Else
                    result.Add(New XElement(ServiceNs + "ErrorCode", errorCode))
                End If
                Return New XElement(ServiceNs + "getAttestationKeyResponse", result)
            Case "checkAttestationKey"
                Dim key As String = Child(operation, "attestationKey")
                Dim answer As String = _book.Check(key)
                Console.WriteLine("checkAttestationKey " & key & " -> " & answer)
                Return New XElement(ServiceNs + "checkAttestationKeyResponse",
                                    New XElement(ServiceNs + "checkAttestationKeyResult", answer))
            Case Else
                Throw New SoapClientException("Server did not recognize the value of HTTP Header SOAPAction: " & action & ".")
        End Select
    End Function

    ''' <summary>
    ''' 引数の要素の値。要素がない（クライアントが Nothing を送った）ときは Nothing。
    ''' </summary>
    Private Function Child(operation As XElement, name As String) As String
        Dim element As XElement = operation.Element(ServiceNs + name)
        Return If(element Is Nothing, Nothing, element.Value)
    End Function

    Private Function Envelope(content As XElement) As XDocument
        Return New XDocument(
            New XElement(SoapNs + "Envelope",
                New XAttribute(XNamespace.Xmlns + "soap", SoapNs.NamespaceName),
                New XElement(SoapNs + "Body", content)))
    End Function

    Private Function Fault(code As String, message As String) As XElement
        Return New XElement(SoapNs + "Fault",
            New XElement("faultcode", code),
            New XElement("faultstring", message),
            New XElement("detail"))
    End Function

    Private Sub WriteXml(context As HttpListenerContext, status As Integer, doc As XDocument)
        Dim settings As New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)}
        Using buffer As New MemoryStream
            Using writer As XmlWriter = XmlWriter.Create(buffer, settings)
                doc.Save(writer)
            End Using
            WriteBytes(context, status, "text/xml; charset=utf-8", buffer.ToArray())
        End Using
    End Sub

    Private Sub WriteText(context As HttpListenerContext, status As Integer, contentType As String, text As String)
        WriteBytes(context, status, contentType, New UTF8Encoding(False).GetBytes(text))
    End Sub

    Private Sub WriteBytes(context As HttpListenerContext, status As Integer, contentType As String, bytes As Byte())
        Dim response As HttpListenerResponse = context.Response
        response.StatusCode = status
        response.ContentType = contentType
        response.ContentLength64 = bytes.Length
        response.OutputStream.Write(bytes, 0, bytes.Length)
        response.OutputStream.Close()
    End Sub

    ''' <summary>要求側の誤り（soap:Client の Fault で答える）。</summary>
    Private Class SoapClientException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Module
