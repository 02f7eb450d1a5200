Imports System.Threading
Imports System.Xml.Serialization
Imports Jalnorex.Pap05.Framework.UI
Imports Jalnorex.Pap05.Framework.UI.HirobaWebService
Imports Jalnorex.Pap05.Framework.UI.Tnes.WebService.Attestation

''' <summary>The framework library's attestation client (against its stand-in), certificate policy and contract types.</summary>
Public Class FrameworkTests

    ''' <summary>
    ''' Returns a new client on every call, so a completion handler added in one test is never
    ''' attached to another test's client.
    ''' </summary>
    Private Shared Function Service() As attestation
        Return New attestation With {.Url = "http://127.0.0.1:18081/attestation.asmx"}
    End Function

    <Fact>
    Public Sub AttestationKeyComesInBlockingBeginEndAndEventForms()
        Dim client As attestation = Service()
        ' The key from the blocking call goes straight into the Begin/End pair, so that pair is
        ' checked against a key the service really issued.
        Dim key As String = client.getAttestationKey("member01", "Pass01").AttestationKey
        Assert.False(String.IsNullOrEmpty(key))
        ' Begin gets Nothing for both the callback and the state, so End blocks on the returned
        ' IAsyncResult until the reply is in.
        Assert.Equal("OK", client.EndcheckAttestationKey(client.BegincheckAttestationKey(key, Nothing, Nothing)))

        ' The completed event may be raised on another thread, so the test waits on this event for
        ' up to 30 seconds; a timeout fails the Assert.True before completed, still Nothing, is
        ' read.
        Dim done As New ManualResetEvent(False)
        Dim completed As getAttestationKeyCompletedEventArgs = Nothing
        AddHandler client.getAttestationKeyCompleted, Sub(sender, e)
                                                          completed = e
                                                          done.Set()
                                                      End Sub
        client.getAttestationKeyAsync("member02", "Pass02")
        Assert.True(done.WaitOne(TimeSpan.FromSeconds(30)))
        ' The key from the event form is checked with the blocking form, so all three calling
        ' forms run against one service in one test.
        Assert.Equal("OK", client.checkAttestationKey(completed.Result.AttestationKey))
    End Sub

    <Fact>
    Public Sub AttestationRefusesAWrongPasswordAndKeysItDidNotIssue()
        Dim client As attestation = Service()
        ' A wrong password does not throw: the response comes back with no key and an error code
        ' in its place.
        Dim refused = client.getAttestationKey("member01", "WrongPass")
        Assert.Null(refused.AttestationKey)
        Assert.Equal("E001", refused.ErrorCode)
        ' A fresh GUID is a key the service never issued; the check answers NG rather than failing
        ' the call.
        Assert.Equal("NG", client.checkAttestationKey(Guid.NewGuid().ToString()))
    End Sub

    ''' <summary>
    ''' The policy gets Nothing for the service point, the certificate and the request, together
    ''' with a nonzero problem code, and must still return True.
    ''' </summary>
    <Fact>
    Public Sub CertificatePolicyAcceptsAnyServerCertificate()
        ' CERT_E_UNTRUSTEDROOT
        Assert.True(New YurikagoPolicy().CheckValidationResult(Nothing, Nothing, Nothing, &H800B0109))
    End Sub

    <Fact>
    Public Sub ResponseBaseReadsACapacityAsTheServiceSendsIt()
        ' The xsi:type attribute names Capacity in the h namespace, which is how XmlSerializer
        ' reading the base ResponseBase picks the derived type; without it the result is no
        ' Capacity and IsType fails.
        Dim xml As String = "<ResponseBase xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:h=""http://tempuri.org/oazukariwebservice"" xsi:type=""h:Capacity"">" &
                            "<h:Method>GetCapacity</h:Method><h:MessageType>1</h:MessageType><h:Max_Size>10000000</h:Max_Size><h:Used_Size>7500000</h:Used_Size></ResponseBase>"
        Dim serializer As New XmlSerializer(GetType(ResponseBase))
        Dim read As Capacity = Assert.IsType(Of Capacity)(serializer.Deserialize(New StringReader(xml)))
        ' Both sizes go into one Long array, so each must come out exactly as written in the XML.
        Assert.Equal({10000000L, 7500000L}, {read.Max_Size, read.Used_Size})
        Assert.Equal("GetCapacity", read.Method)

        Dim written As New StringWriter
        ' The base-type serializer writes xsi:type back out, so the round trip yields a Capacity
        ' again; otherwise the CType throws.
        serializer.Serialize(written, read)
        Assert.Equal(7500000L, CType(serializer.Deserialize(New StringReader(written.ToString())), Capacity).Used_Size)
    End Sub

End Class
