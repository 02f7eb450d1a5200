Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SmartUpdate

    ''' <summary>
    ''' Session context returned by Login: the outcome in ResultData, the member's identifiers, and
    ''' the local, web and FTP settings. XmlSerializer maps each public property to an element of
    ''' the same name in this type's namespace, so renaming a property or changing the namespace
    ''' stops responses from being read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class ContextData

        ''' <summary>
        ''' Nothing when the response leaves the element out, so check it before reading IsSuccess.
        ''' </summary>
        Public Property ResultData() As ResultData
            Get
                ' The getter returns the stored reference as is and creates nothing lazily. A
                ' ContextData built in code has no ResultData until one is assigned.
                Return Me.resultDataField
            End Get
            Set(value As ResultData)
                ' When reading a response, XmlSerializer calls this setter only if the ResultData
                ' element is present. Otherwise the field keeps its default of Nothing.
                Me.resultDataField = value
            End Set
        End Property

        ''' <summary>
        ''' A missing element leaves this as Nothing, while an empty element yields an empty string.
        ''' A caller testing whether a value is present has to handle both cases.
        ''' </summary>
        Public Property LoginID() As String
            Get
                Return Me.loginIDField
            End Get
            Set(value As String)
                Me.loginIDField = value
            End Set
        End Property

        ''' <summary>
        ''' The text is kept exactly as received, with no trimming or validation here, so any
        ''' surrounding whitespace from the response stays in the value.
        ''' </summary>
        Public Property OfficeName() As String
            Get
                Return Me.officeNameField
            End Get
            Set(value As String)
                Me.officeNameField = value
            End Set
        End Property

        ''' <summary>
        ''' The value is held as a plain String in memory. It is written back out as ordinary
        ''' element text if this object is ever serialized again.
        ''' </summary>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set(value As String)
                Me.passwordField = value
            End Set
        End Property

        ''' <summary>
        ''' Each nested settings object stays Nothing when its element is absent from the response.
        ''' </summary>
        Public Property Local() As LocalData
            Get
                Return Me.localField
            End Get
            Set(value As LocalData)
                ' Assigning replaces the whole settings object. Nothing merges the old and new
                ' values, so fields not set on the new object are lost.
                Me.localField = value
            End Set
        End Property

        ''' <summary>
        ''' Code reading Web.HTMLPath or Web.AuthTicket must check Web itself first, because the
        ''' nested object can be Nothing while the outer ContextData is present.
        ''' </summary>
        Public Property Web() As WebData
            Get
                Return Me.webField
            End Get
            Set(value As WebData)
                Me.webField = value
            End Set
        End Property

        ''' <summary>
        ''' Only the public property name decides the XML element name. The private field beside it
        ''' can be renamed without changing the wire format, but this property cannot.
        ''' </summary>
        Public Property FTP() As FTPData
            Get
                Return Me.fTPField
            End Get
            Set(value As FTPData)
                Me.fTPField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer works from the public properties and ignores these private fields.
        ''' SerializableAttribute, however, makes runtime binary serialization store the fields by
        ''' name, so renaming them affects that format.
        ''' </summary>
        Private resultDataField As ResultData

        Private loginIDField As String

        Private officeNameField As String

        Private passwordField As String

        Private localField As LocalData

        Private webField As WebData

        Private fTPField As FTPData
    End Class

    ''' <summary>
    ''' Outcome record shared by most operations. A missing IsSuccess element reads as False, so an
    ''' empty result counts as a failure. ErrCode and ErrMessage are then Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class ResultData

        ''' <summary>
        ''' The element text is parsed by XML boolean rules: true, false, 1 and 0 are accepted. Any
        ''' other text makes deserialization of the whole response fail.
        ''' </summary>
        Public Property IsSuccess() As Boolean
            Get
                Return Me.isSuccessField
            End Get
            Set(value As Boolean)
                Me.isSuccessField = value
            End Set
        End Property

        ''' <summary>
        ''' ErrCode is text rather than a number, so compare it as a string. Leading zeros or case
        ''' differences are not normalized here.
        ''' </summary>
        Public Property ErrCode() As String
            Get
                Return Me.errCodeField
            End Get
            Set(value As String)
                Me.errCodeField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing in this class ties ErrMessage to IsSuccess. A message can be present alongside
        ''' True, and a False result can arrive with no message.
        ''' </summary>
        Public Property ErrMessage() As String
            Get
                Return Me.errMessageField
            End Get
            Set(value As String)
                Me.errMessageField = value
            End Set
        End Property

        ''' <summary>
        ''' As a value-type field it starts as False, which explains why a missing element counts as
        ''' failure.
        ''' </summary>
        Private isSuccessField As Boolean

        Private errCodeField As String

        Private errMessageField As String
    End Class

    ''' <summary>
    ''' Same as ResultDataSet plus HTMLPath. Among the completion arguments in this file, only
    ''' GetNewsInfoCloud returns this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class ResultDataSetCloud

        ''' <summary>
        ''' This is independent of Ds. A Nothing ResultData says nothing about whether Ds is
        ''' present, and the reverse also holds.
        ''' </summary>
        Public Property ResultData() As ResultData
            Get
                Return Me.resultDataField
            End Get
            Set(value As ResultData)
                Me.resultDataField = value
            End Set
        End Property

        ''' <summary>
        ''' DataSet is serialized through its own schema-and-data XML. Its tables and columns are
        ''' whatever the service sends, so readers must check for them before use.
        ''' </summary>
        Public Property Ds() As System.Data.DataSet
            Get
                Return Me.dsField
            End Get
            Set(value As System.Data.DataSet)
                Me.dsField = value
            End Set
        End Property

        ''' <summary>
        ''' This HTMLPath is separate from WebData.HTMLPath, and no code in this file links the two
        ''' values.
        ''' </summary>
        Public Property HTMLPath() As String
            Get
                Return Me.hTMLPathField
            End Get
            Set(value As String)
                Me.hTMLPathField = value
            End Set
        End Property

        Private resultDataField As ResultData

        Private dsField As System.Data.DataSet

        Private hTMLPathField As String
    End Class

    ''' <summary>
    ''' Outcome plus tabular payload. This is the result type for the window-context, update, news
    ''' and download-info calls.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class ResultDataSet

        ''' <summary>
        ''' Check IsSuccess before trusting Ds, because the two are filled independently and a
        ''' failed call may still carry a DataSet.
        ''' </summary>
        Public Property ResultData() As ResultData
            Get
                Return Me.resultDataField
            End Get
            Set(value As ResultData)
                Me.resultDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Each get returns the same DataSet reference, so changes made through one holder of it
        ''' are visible to every other holder.
        ''' </summary>
        Public Property Ds() As System.Data.DataSet
            Get
                Return Me.dsField
            End Get
            Set(value As System.Data.DataSet)
                Me.dsField = value
            End Set
        End Property

        Private resultDataField As ResultData

        Private dsField As System.Data.DataSet
    End Class

    ''' <summary>
    ''' Download settings. The integer members read as 0 when the service omits them, and no error
    ''' is raised in that case.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class FTPData

        ''' <summary>
        ''' The path is stored as received. No joining, slash handling or validation happens in this
        ''' type.
        ''' </summary>
        Public Property FTPPath() As String
            Get
                Return Me.fTPPathField
            End Get
            Set(value As String)
                Me.fTPPathField = value
            End Set
        End Property

        ''' <summary>
        ''' As with the other strings, UserID is Nothing when its element is absent and an empty
        ''' string when the element is empty.
        ''' </summary>
        Public Property UserID() As String
            Get
                Return Me.userIDField
            End Get
            Set(value As String)
                Me.userIDField = value
            End Set
        End Property

        ''' <summary>
        ''' This is a separate value from ContextData.Password. The two are not linked, and either
        ''' can be set without the other.
        ''' </summary>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set(value As String)
                Me.passwordField = value
            End Set
        End Property

        ''' <summary>
        ''' The lowercase name is also the XML element name. Changing its case changes which element
        ''' gets read.
        ''' </summary>
        Public Property buffer() As Integer
            Get
                ' The element text must fit an Int32. A larger number or non-numeric text makes
                ' deserialization of the whole response fail, not just this property.
                Return Me.bufferField
            End Get
            Set(value As Integer)
                Me.bufferField = value
            End Set
        End Property

        ''' <summary>
        ''' An explicit 0 cannot be told apart from an omitted element, since both leave the
        ''' default. Code using this as a wait therefore sees no delay in either case.
        ''' </summary>
        Public Property AutoDownloadSleepTime() As Integer
            Get
                Return Me.autoDownloadSleepTimeField
            End Get
            Set(value As Integer)
                Me.autoDownloadSleepTimeField = value
            End Set
        End Property

        Private fTPPathField As String

        Private userIDField As String

        Private passwordField As String

        Private bufferField As Integer

        Private autoDownloadSleepTimeField As Integer
    End Class

    ''' <summary>
    ''' Holds the web path and ticket text exactly as received, and both members are Nothing when
    ''' their elements are absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class WebData

        Public Property HTMLPath() As String
            Get
                Return Me.hTMLPathField
            End Get
            Set(value As String)
                Me.hTMLPathField = value
            End Set
        End Property

        ''' <summary>
        ''' The ticket is kept as an opaque string. Nothing in this type parses, checks or expires
        ''' it.
        ''' </summary>
        Public Property AuthTicket() As String
            Get
                Return Me.authTicketField
            End Get
            Set(value As String)
                Me.authTicketField = value
            End Set
        End Property

        Private hTMLPathField As String

        Private authTicketField As String
    End Class

    ''' <summary>
    ''' TestMode is False unless the response explicitly sets it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class LocalData

        Public Property TestMode() As Boolean
            Get
                Return Me.testModeField
            End Get
            Set(value As Boolean)
                Me.testModeField = value
            End Set
        End Property

        ''' <summary>
        ''' As a value-type field it starts as False, which is the source of the default described
        ''' above.
        ''' </summary>
        Private testModeField As Boolean
    End Class

    ''' <summary>
    ''' Completion arguments for the IsConnect call. Every completion-arguments class in this file
    ''' follows this same shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class IsConnectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the deserialized return values in order. Index 0 is the operation's return value.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly builds these arguments. The
        ''' base constructor stores exception, cancelled and userState, which callers read back as
        ''' Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' This stores the array reference itself, not a copy, so a later change to that array
            ' would show through Result.
            Me.results = results
        End Sub

        ''' <summary>
        ''' Before results is touched, this throws TargetInvocationException wrapping Error if the
        ''' call failed, or InvalidOperationException if it was cancelled. Check Error and Cancelled
        ''' first to avoid the exception.
        ''' </summary>
        Public ReadOnly Property Result() As ResultData
            Get
                Me.RaiseExceptionIfNecessary()
                ' Only the first element is read. The cast must match the return type the service
                ' declares for this call.
                Return CType(Me.results(0), ResultData)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Result is the full ContextData rather than a bare ResultData.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class LoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Same layout as the IsConnect arguments. Here results(0) holds the ContextData built from
        ''' the Login response.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' If the response carried no return element, results(0) is Nothing and this returns
        ''' Nothing without raising. Null-check it before reading its ResultData.
        ''' </summary>
        Public ReadOnly Property Result() As ContextData
            Get
                Me.RaiseExceptionIfNecessary()
                ' A cast to a class type passes Nothing through unchanged, but throws
                ' InvalidCastException if index 0 holds an object of an unrelated type.
                Return CType(Me.results(0), ContextData)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Logout reports only an outcome record, so Result is a plain ResultData with no session or
    ''' table data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class LogoutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultData
            Get
                Me.RaiseExceptionIfNecessary()
                ' If the results array is Nothing or empty, reading index 0 throws
                ' NullReferenceException or IndexOutOfRangeException, because the preceding check
                ' only looks at Error and Cancelled.
                Return CType(Me.results(0), ResultData)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Failure reaches the handler by two paths. An exception passed in as Error makes Result
    ''' throw, while a returned ResultData with IsSuccess False is handed back normally.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ChangePasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultData
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ResultData)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This class carries only what its constructor received. UserState is what lets a handler tell
    ''' overlapping calls of the same operation apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class SuccessDownloadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultData
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ResultData)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A handler should read in this order: Cancelled, then Error, then Result, and finally
    ''' Result.IsSuccess. Reading Result first raises on cancelled or failed calls.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class SetDownloadLogCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultData
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ResultData)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Result is a ResultDataSet. Even on success, its Ds can be Nothing or lack expected tables,
    ''' so check both before use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetWindowContextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultDataSet
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ResultDataSet)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Result is ResultDataSet here, the same as the non-cloud call. By contrast, GetNewsInfoCloud
    ''' uses ResultDataSetCloud.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetWindowContextCloudCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Same array layout as the other classes. Only the element at index 0 is ever read.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultDataSet
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ResultDataSet)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Result here is a ResultDataSet, not a Boolean. Whether an update exists has to be decided
    ''' from its IsSuccess and table contents.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class HasUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultDataSet
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ResultDataSet)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This differs from the cloud variant only in its Result type. Code switching a handler
    ''' between the two must also change how it reads Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetNewsInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultDataSet
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ResultDataSet)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetNewsInfoCloudCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' As in the other argument classes, this array is set once by the constructor and never
        ''' written again.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultDataSetCloud
            Get
                Me.RaiseExceptionIfNecessary()
                ' ResultDataSet and ResultDataSetCloud are unrelated classes, and neither inherits
                ' the other. If index 0 held a ResultDataSet, this cast would throw
                ' InvalidCastException.
                Return CType(Me.results(0), ResultDataSetCloud)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Every read of Result repeats the error check and the cast. Storing it in a local avoids
    ''' repeating that work when it is read several times.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetDownloadInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ResultDataSet
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ResultDataSet)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike every other argument class here, Result is a value type. The lowercase class name is
    ''' kept as given.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class getMaxByteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' With this CType, a boxed number of another numeric type, such as an Integer, is
        ''' converted to Long by the Visual Basic runtime rather than causing a cast failure.
        ''' </summary>
        Public ReadOnly Property Result() As Long
            Get
                Me.RaiseExceptionIfNecessary()
                ' Long is a value type, so CType(Nothing, Long) yields 0. An empty result
                ' therefore reads as 0 instead of raising.
                Return CType(Me.results(0), Long)
            End Get
        End Property
    End Class

End Namespace
