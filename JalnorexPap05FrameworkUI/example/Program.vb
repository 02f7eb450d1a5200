Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Xml.Serialization
Imports Jalnorex.Pap05.Framework.UI
Imports Jalnorex.Pap05.Framework.UI.Tnes.WebService.Attestation

''' <summary>
''' フレームワークの使用例：認証 Web サービス（3 つの呼び出し方）と HirobaWebService の型の XML 化。
''' 使い方: FrameworkExample.exe [認証サービスの URL]
''' </summary>
Module Program

    ''' <summary>
    ''' Runs its checks in a fixed order on one attestation client, then an XML round-trip. The
    ''' first failed check or any exception returns through Failed with exit code 1, so 0 is
    ''' returned only after every step has passed.
    ''' </summary>
    Function Main(args As String()) As Integer
        ' With no argument the local default address is used; only the first argument is read.
        Dim url As String = If(args.Length > 0, args(0), "http://127.0.0.1:18081/attestation.asmx")
        Try
            ' サーバー証明書を無条件に受け入れる
#Disable Warning BC40000 ' CertificatePolicy is obsolete
            ' ServicePointManager settings are process-wide, so this is set before the first
            ' request and applies to every later HTTPS request of the process.
            ServicePointManager.CertificatePolicy = New YurikagoPolicy()
#Enable Warning BC40000

            Dim service As New attestation()
            service.Url = url

            ' 1. 同期呼び出しでキーを取得
            Dim account As Account = service.getAttestationKey("member01", "Pass01")
            ' An empty or missing key is treated as a refused login, and the service's ErrorCode
            ' goes into the failure text.
            If String.IsNullOrEmpty(account.AttestationKey) Then Return Failed("getAttestationKey gave no key (ErrorCode " & account.ErrorCode & ")")
            Console.WriteLine("key:        " & account.AttestationKey)

            ' 2. Begin/End でキーを確認
            Dim asyncResult As IAsyncResult = service.BegincheckAttestationKey(account.AttestationKey, Nothing, Nothing)
            ' EndcheckAttestationKey blocks until the call begun above finishes, so with no
            ' callback and no state this step behaves like a synchronous call.
            Dim answer As String = service.EndcheckAttestationKey(asyncResult)
            Console.WriteLine("check:      " & answer)
            If answer <> "OK" Then Return Failed("checkAttestationKey did not accept the issued key")

            ' 3. …Async と …Completed イベントでキーを取得
            '    SynchronizationContext のないコンソールではイベントはスレッドプールで発生するので、待ち合わせる
            Dim done As New ManualResetEvent(False)
            ' The handler fills this on a pool thread, and it is read only after WaitOne returns,
            ' so done.Set must stay after the assignment.
            Dim completed As getAttestationKeyCompletedEventArgs = Nothing
            AddHandler service.getAttestationKeyCompleted,
                Sub(sender As Object, e As getAttestationKeyCompletedEventArgs)
                    completed = e
                    done.Set()
                End Sub
            service.getAttestationKeyAsync("member01", "Pass01")
            ' Waits at most 30 seconds; a timeout is reported as a failure instead of hanging the
            ' program.
            If Not done.WaitOne(TimeSpan.FromSeconds(30)) Then Return Failed("getAttestationKeyCompleted was not raised")
            ' Error is checked before Result is read, so a failed asynchronous call is reported
            ' with its own message.
            If completed.Error IsNot Nothing Then Return Failed("getAttestationKeyAsync: " & completed.Error.Message)
            If String.IsNullOrEmpty(completed.Result.AttestationKey) Then Return Failed("getAttestationKeyAsync gave no key")
            Console.WriteLine("event key:  " & completed.Result.AttestationKey)

            ' 4. パスワード誤りのエラーコード
            Dim refused As Account = service.getAttestationKey("member01", "WrongPass")
            If String.IsNullOrEmpty(refused.ErrorCode) Then Return Failed("a wrong password gave no ErrorCode")
            Console.WriteLine("error code: " & refused.ErrorCode)

            ' 5. ResponseBase 型の値として Capacity を XML に書いて読み戻す
            Dim written As HirobaWebService.ResponseBase = New HirobaWebService.Capacity With {
                .Method = "GetCapacity", .Max_Size = 10000000, .Used_Size = 7500000}
            ' The serializer is built for the base type, so reading back a Capacity shows whether
            ' the derived type survives the trip through ResponseBase.
            Dim serializer As New XmlSerializer(GetType(HirobaWebService.ResponseBase))
            Dim xml As New StringWriter()
            serializer.Serialize(xml, written)
            Dim readBack As HirobaWebService.ResponseBase = CType(serializer.Deserialize(New StringReader(xml.ToString())), HirobaWebService.ResponseBase)
            ' TryCast gives Nothing when the XML came back as another ResponseBase type, and that
            ' type's name is then reported.
            Dim capacity As HirobaWebService.Capacity = TryCast(readBack, HirobaWebService.Capacity)
            If capacity Is Nothing Then Return Failed("read back as " & readBack.GetType().FullName)
            Console.WriteLine("capacity:   " & readBack.GetType().FullName & " Method=" & capacity.Method &
                              " Max_Size=" & capacity.Max_Size & " Used_Size=" & capacity.Used_Size)
            If capacity.Method <> "GetCapacity" OrElse capacity.Max_Size <> 10000000 OrElse capacity.Used_Size <> 7500000 Then
                Return Failed("Capacity values changed on the way")
            End If
            Return 0
        Catch ex As Exception
            Return Failed(ex.GetType().Name & ": " & ex.Message)
        End Try
    End Function

    Private Function Failed(message As String) As Integer
        Console.Error.WriteLine("failed: " & message)
        Return 1
    End Function

End Module
