' Client proxy for a remote SOAP attestation service with two operations: one exchanges a member
' id and password for an Account holding a key, and one checks a key and returns a string. Each
' operation can be called three ways. A blocking call goes through Invoke, a Begin/End pair wraps
' BeginInvoke/EndInvoke, and an Async overload reports back through a cached SendOrPostCallback
' that raises a typed completed event. Every path reads the return value from element 0 of the
' result array. The Url and UseDefaultCredentials overrides share one flag, so credentials
' switched on automatically for a localhost endpoint are switched off again when the URL moves
' elsewhere, unless the caller chose them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Tnes.WebService.Attestation
    
    ''' <summary>
    ''' SoapHttpClientProtocol does the XML serialization and HTTP transport, and the binding
    ''' attribute gives the binding name and namespace that the method attributes below rely on.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="attestationSoap", [Namespace]:="http://tempuri.org/login/attestation")>  _
    Public Class attestation
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first getAttestationKeyAsync call and reused by later calls, so each
        ''' async call posts back to OngetAttestationKeyOperationCompleted.
        ''' </summary>
        Private getAttestationKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private checkAttestationKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor enabled default credentials itself for a local URL. Any
        ''' caller assignment, or a non-local starting URL, makes it true.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' This host is not localhost, so IsLocalFileSystemWebService returns false and the
            ' Else branch marks credentials as explicitly decided.
            Me.Url = "http://service-host.example/webservice/login/attestation.asmx"
            ' A localhost endpoint on port 1024 or higher gets default credentials, and the flag
            ' stays false so the Url setter can undo this later.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Overloads Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' MyBase.Url is tested before it is overwritten. For example, starting on a
                ' localhost URL at port 8080 and then assigning a remote host makes all three
                ' tests true, so default credentials are dropped before the new URL is stored.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays false.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Overloads Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From here on the Url setter leaves the caller's credential choice untouched.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only from the completion callbacks below, and only when a handler is attached.
        ''' </summary>
        Public Event getAttestationKeyCompleted As getAttestationKeyCompletedEventHandler
        
        Public Event checkAttestationKeyCompleted As checkAttestationKeyCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/login/attestation/getAttestationKey", RequestNamespace:="http://tempuri.org/login/attestation", ResponseNamespace:="http://tempuri.org/login/attestation", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getAttestationKey(ByVal memberId As String, ByVal password As String) As Account
            ' The base class finds the SOAP settings through the method name passed to Invoke, so
            ' that name must match this method, and the argument array must follow the parameter
            ' order.
            Dim results() As Object = Me.Invoke("getAttestationKey", New Object() {memberId, password})
            ' Element 0 is the deserialized response, which can hold an AttestationKey and an
            ' ErrorCode.
            Return CType(results(0),Account)
        End Function
        
        Public Function BegingetAttestationKey(ByVal memberId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getAttestationKey", New Object() {memberId, password}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass the IAsyncResult from BegingetAttestationKey; a failed call surfaces as an
        ''' exception here.
        ''' </summary>
        Public Function EndgetAttestationKey(ByVal asyncResult As System.IAsyncResult) As Account
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Account)
        End Function
        
        Public Overloads Sub getAttestationKeyAsync(ByVal memberId As String, ByVal password As String)
            Me.getAttestationKeyAsync(memberId, password, Nothing)
        End Sub
        
        Public Overloads Sub getAttestationKeyAsync(ByVal memberId As String, ByVal password As String, ByVal userState As Object)
            If (Me.getAttestationKeyOperationCompleted Is Nothing) Then
                Me.getAttestationKeyOperationCompleted = AddressOf Me.OngetAttestationKeyOperationCompleted
            End If
            ' InvokeAsync posts completion through the synchronization context captured at this
            ' call. userState is what CancelAsync later uses to identify the call.
            Me.InvokeAsync("getAttestationKey", New Object() {memberId, password}, Me.getAttestationKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OngetAttestationKeyOperationCompleted(ByVal arg As Object)
            ' Tests the hidden backing field VB creates for the event. With no handler attached,
            ' the result is dropped.
            If (Not (Me.getAttestationKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args keep the raw result array, so an error or cancellation only
                ' surfaces when the handler reads Result.
                RaiseEvent getAttestationKeyCompleted(Me, New getAttestationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/login/attestation/checkAttestationKey", RequestNamespace:="http://tempuri.org/login/attestation", ResponseNamespace:="http://tempuri.org/login/attestation", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkAttestationKey(ByVal attestationKey As String) As String
            ' Same pattern as getAttestationKey: the name and argument order must match, and the
            ' response comes back as a plain string.
            Dim results() As Object = Me.Invoke("checkAttestationKey", New Object() {attestationKey})
            Return CType(results(0),String)
        End Function
        
        Public Function BegincheckAttestationKey(ByVal attestationKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("checkAttestationKey", New Object() {attestationKey}, callback, asyncState)
        End Function
        
        Public Function EndcheckAttestationKey(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub checkAttestationKeyAsync(ByVal attestationKey As String)
            Me.checkAttestationKeyAsync(attestationKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Mirrors getAttestationKeyAsync, using its own cached delegate and event.
        ''' </summary>
        Public Overloads Sub checkAttestationKeyAsync(ByVal attestationKey As String, ByVal userState As Object)
            If (Me.checkAttestationKeyOperationCompleted Is Nothing) Then
                Me.checkAttestationKeyOperationCompleted = AddressOf Me.OncheckAttestationKeyOperationCompleted
            End If
            Me.InvokeAsync("checkAttestationKey", New Object() {attestationKey}, Me.checkAttestationKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OncheckAttestationKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.checkAttestationKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent checkAttestationKeyCompleted(Me, New checkAttestationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending async call started with the same userState, and its completed event
        ''' then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns true only for a host named localhost, in any letter case, on port 1024 or
        ''' higher. A localhost URL on port 80 gives false, and Nothing or an empty string also
        ''' gives false. A string that is not an absolute URI makes the Uri constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18060"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/login/attestation")>  _
    Public Class Account
        
        Private attestationKeyField As String
        
        Private errorCodeField As String
        
        Public Property AttestationKey() As String
            Get
                Return Me.attestationKeyField
            End Get
            Set
                Me.attestationKeyField = value
            End Set
        End Property
        
        Public Property ErrorCode() As String
            Get
                Return Me.errorCodeField
            End Get
            Set
                Me.errorCodeField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getAttestationKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response values from the completed call, with the return value at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Account
            Get
                ' Throws if the call failed or was cancelled, which keeps results(0) from being
                ' read when no response arrived.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Account)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class checkAttestationKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Same guard as getAttestationKeyCompletedEventArgs.Result, but returns the string that
        ''' checkAttestationKey sent back.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
