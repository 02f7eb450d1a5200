' Stand-in for the e-PAP cloud Web API: entry point (HttpListener on 127.0.0.1; args --port N, --data FILE).
Imports System.IO
Imports System.Net
Imports System.Threading

Module Program

    Public Function Main(ByVal args As String()) As Integer
        Dim port As Integer = 18080
        Dim dataFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CloudData.xml")

        Dim i As Integer = 0
        While i < args.Length
            Dim name As String = args(i)
            Dim value As String = Nothing
            Dim eq As Integer = name.IndexOf("="c)
            If name.StartsWith("--") AndAlso eq > 0 Then
                value = name.Substring(eq + 1)
                name = name.Substring(0, eq)
            ElseIf i + 1 < args.Length Then
                value = args(i + 1)
                i += 1
            End If
            Select Case name
                Case "--port"
                    If value Is Nothing OrElse Not Integer.TryParse(value, port) OrElse port <= 0 OrElse port > 65535 Then
                        Console.Error.WriteLine("bad --port: " & value)
                        Return 2
                    End If
                Case "--data"
                    If String.IsNullOrEmpty(value) Then
                        Console.Error.WriteLine("--data needs a file")
                        Return 2
                    End If
                    dataFile = Path.GetFullPath(value)
                Case Else
                    Console.Error.WriteLine("usage: EpapCloudWebApiStandIn.exe [--port N] [--data FILE]")
                    Return 2
            End Select
            i += 1
        End While

        If Not File.Exists(dataFile) Then
            Console.Error.WriteLine("data file not found: " & dataFile)
            Return 2
        End If

        Dim api As New CloudWebApi(dataFile)
        Dim prefix As String = "http://127.0.0.1:" & port.ToString() & "/"
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("data file " & dataFile)
        Console.WriteLine("listening on " & prefix)
        Console.Out.Flush()

        While True
            Dim ctx As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub(state) api.Handle(CType(state, HttpListenerContext)), ctx)
        End While
        Return 0
    End Function

End Module
