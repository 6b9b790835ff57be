Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the modal dialogs that a form's own code opens while a test drives it, and keeps the text of each message
''' box (Mono keeps it in the message box form's msgbox_text field).
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Private WithEvents timer As New Timer With {.Interval = 50}
    Private ReadOnly answer As DialogResult
    Public ReadOnly Messages As New List(Of String)

    Public Sub New(ByVal answer As DialogResult)
        Me.answer = answer
        timer.Start()
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Messages.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
            f.DialogResult = answer
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
