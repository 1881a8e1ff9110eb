Imports System.Reflection

''' <summary>
''' Answers the modal dialogs and message boxes that a path under test opens, so no test waits for a person.
''' </summary>
Public Module Dialogs
    ''' <summary>
    ''' Runs action; each modal form it opens is handed to answer (or closed with OK) and its
    ''' message, or caption for other forms, is returned in order.
    ''' </summary>
    Public Function AnswerDialogs(action As Action, Optional answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each form In Application.OpenForms.Cast(Of Form)().ToList()
                    If Not form.Modal OrElse Not form.Visible OrElse seen.Contains(form) Then Continue For
                    seen.Add(form)
                    Dim textField = form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                    messages.Add(If(textField Is Nothing, form.Text, CStr(textField.GetValue(form))))
                    form.DialogResult = If(answer Is Nothing, DialogResult.OK, answer(form))
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return messages
    End Function
End Module
