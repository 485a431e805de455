''' <summary>
''' Runs the program's forms on one thread with a message loop, as the program itself does, and
''' answers the modal dialogs (message boxes, InputBox) that a test reaches, noting their texts.
''' </summary>
Friend Class Ui

    Private Shared Host As Form
    ''' <summary>
    ''' "title: text" of each dialog shown during the last Run.
    ''' </summary>
    Public Shared ReadOnly Shown As New List(Of String)
    Public Shared StartDialogs As List(Of String)
    Private Shared ReadOnly Replies As New Queue(Of Object)

    ' Not a Shared Sub New: the UI thread reads these fields, which would wait for the type
    ' initializer that waits for it.
    Private Shared Sub StartThread()
        Dim Ready As New Threading.ManualResetEvent(False)
        Dim UiThread As New Threading.Thread(
            Sub()
                Host = New Form
                Dim Handle As IntPtr = Host.Handle
                Dim Tick As New Timer With {.Interval = 50}
                AddHandler Tick.Tick, AddressOf AnswerDialogs
                Tick.Start()
                Ready.Set()
                Application.Run()
            End Sub)
        UiThread.SetApartmentState(Threading.ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        Ready.WaitOne()
    End Sub

    ''' <summary>
    ''' Runs Action on the UI thread. Each dialog it shows takes the next reply: a DialogResult is
    ''' the button pressed, a String is typed into an InputBox before OK; with none left, OK.
    ''' </summary>
    Public Shared Sub Run(ByVal Action As Action, ByVal ParamArray Answers() As Object)
        If Host Is Nothing Then StartThread()
        Shown.Clear()
        Replies.Clear()
        For Each Answer As Object In Answers
            Replies.Enqueue(Answer)
        Next
        Dim Failure As Exception = Nothing
        Host.Invoke(New MethodInvoker(
            Sub()
                Try
                    Action()
                Catch ex As Exception
                    Failure = ex
                End Try
            End Sub))
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    Private Shared Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Dialog.Modal Then Continue For
            Dim Field = Dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim Text As String = If(Field IsNot Nothing, Field.GetValue(Dialog), String.Join(" ", Dialog.Controls.OfType(Of Label).Select(Function(L) L.Text)))
            Shown.Add(Dialog.Text & ": " & Text)
            Dim Reply As Object = If(Replies.Count > 0, Replies.Dequeue(), DialogResult.OK)
            If TypeOf Reply Is String Then
                Dialog.Controls.OfType(Of TextBox).First().Text = Reply
                Reply = DialogResult.OK
            End If
            Dialog.DialogResult = Reply
        Next
    End Sub

    ''' <summary>
    ''' The program's main form, started once as the program starts it, behind the trial notice.
    ''' </summary>
    Public Shared Function Main() As Form_main
        ' Default instances are kept per thread: this is the one that the program's modules reach.
        Dim Form As Form_main = Nothing
        If StartDialogs Is Nothing Then
            Run(Sub()
                    Form = Extract_3.My.MyProject.Forms.Form_main
                    Form.Show()
                End Sub)
            StartDialogs = Shown.ToList()
        Else
            Run(Sub() Form = Extract_3.My.MyProject.Forms.Form_main)
        End If
        Return Form
    End Function

End Class
