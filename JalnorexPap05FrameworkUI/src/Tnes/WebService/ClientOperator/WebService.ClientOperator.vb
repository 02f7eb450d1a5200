Namespace Tnes.WebService.ClientOperator
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class setClientCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Raw return values of the web method call; Result reads only element 0, so an empty array
    ''' makes Result throw.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' Friend, so only this assembly builds it; exception and cancelled go to the base class, which
    ''' Result checks first.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As Client
        Get
            ' Throws when the call failed or was cancelled, so a failed call never reaches the
            ' cast.
            Me.RaiseExceptionIfNecessary()
            ' A Nothing element returns Nothing; an element of another type throws
            ' InvalidCastException.
            Return CType(Me.results(0), Client)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class linkageOfficeCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            ' Same pattern as setClientCompletedEventArgs, but element 0 is cast to String.
            Return CType(Me.results(0), String)
        End Get
    End Property
End Class

End Namespace
