Imports System.Reflection

''' <summary>
''' Answers the modal dialogs (message and input boxes) the program shows while a test runs: each
''' one's text is kept in Shown; an input box gets the next answer typed in and is closed with OK;
''' otherwise the button whose text is the next answer (or the first button) is pressed.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly _answers As Queue(Of String)
    Private ReadOnly _timer As New Timer With {.Interval = 100}

    Public Sub New(ParamArray answers() As String)
        _answers = New Queue(Of String)(answers)
        AddHandler _timer.Tick, AddressOf Answer
        _timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            Dim message As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Shown.Add(If(message IsNot Nothing, CStr(message.GetValue(dialog)), String.Join(" ", dialog.Controls.OfType(Of Label)().Select(Function(l) l.Text))))
            Dim answer As String = If(_answers.Count > 0, _answers.Dequeue(), "")
            Dim input As TextBox = dialog.Controls.OfType(Of TextBox)().FirstOrDefault()
            If input IsNot Nothing Then
                input.Text = answer
                answer = "OK"
            End If
            Dim buttons As List(Of Button) = dialog.Controls.OfType(Of Button)().ToList()
            If buttons.Count = 0 Then
                dialog.Close()
            Else
                Dim button As Button = If(buttons.FirstOrDefault(Function(b) b.Text = answer), buttons(0))
                button.PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub

End Class
