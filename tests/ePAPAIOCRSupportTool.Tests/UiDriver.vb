Imports System.Reflection

' The tests share the registry, the stand-ins and the tool's Shared state, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives modal forms as a user does: while ShowDialog runs, a UI-thread timer hands each newly shown
''' form (a dialog or a message box) to the next step of the script, posted through the form's queue so
''' that a step which opens another modal form does not block the timer.
''' </summary>
Friend Class UiDriver

    Private ReadOnly steps As New Queue(Of Action(Of Form))
    Private ReadOnly seen As New List(Of Form)

    ''' <summary>Texts of the message boxes the script answered, in order.</summary>
    Public ReadOnly Property Messages As New List(Of String)

    ''' <summary>Adds a step for the next form shown.</summary>
    Public Function Act(ByVal stepAction As Action(Of Form)) As UiDriver
        steps.Enqueue(stepAction)
        Return Me
    End Function

    ''' <summary>Adds a step that records the next message box's text and answers it with its first button.</summary>
    Public Function AnswerMessage() As UiDriver
        Return Act(Sub(box)
                       Messages.Add(MessageText(box))
                       box.Controls.OfType(Of Button)().First().PerformClick()
                   End Sub)
    End Function

    ''' <summary>Runs show (a ShowDialog call) with the script going and returns its result.</summary>
    Public Function Run(Of T)(ByVal show As Func(Of T)) As T
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub() Tick()
            timer.Start()
            Try
                Return show()
            Finally
                ' Disposed here, owned forms first: Mono's finalizer of an undisposed owned form crashes the process.
                For i As Integer = seen.Count - 1 To 0 Step -1
                    seen(i).Dispose()
                Next
            End Try
        End Using
    End Function

    Private Sub Tick()
        If steps.Count = 0 Then Return
        Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.IsHandleCreated)
        If top Is Nothing OrElse seen.Contains(top) Then Return
        seen.Add(top)
        top.BeginInvoke(steps.Dequeue(), top)
    End Sub

    ''' <summary>The text of a message box (Mono draws it from a private field) or of any other form.</summary>
    Public Shared Function MessageText(ByVal box As Form) As String
        Dim field As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(field IsNot Nothing, CStr(field.GetValue(box)), box.Text)
    End Function

    ''' <summary>A control of the form by name (the designer's fields are Friend to the tool).</summary>
    Public Shared Function Find(Of TControl As Control)(ByVal form As Form, ByVal name As String) As TControl
        Return CType(form.Controls.Find(name, True).First(), TControl)
    End Function

End Class
