''' <summary>
''' Answers the modal dialogs that a form opens while a test drives it: a Forms timer, ticking in
''' the dialog's own message loop, notes each message box and closes it with the next answer
''' queued (OK when none is), and hands any other modal form to OnForm.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Public OnForm As Action(Of Form)
    Private ReadOnly Known As New HashSet(Of Form)
    Private WithEvents Ticker As New Timer With {.Interval = 20}

    Public Sub New(ParamArray answers() As DialogResult)
        For Each a In answers
            Me.Answers.Enqueue(a)
        Next
        Ticker.Start()
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible OrElse Not f.Modal OrElse Not Known.Add(f) Then Continue For
            Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If text Is Nothing Then
                If OnForm IsNot Nothing Then OnForm(f)
            Else
                Messages.Add(f.Text & ": " & CStr(text.GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class
