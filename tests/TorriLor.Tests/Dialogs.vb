Imports System.Reflection

''' <summary>
''' Answers the modal dialogs and message boxes that a path under test opens, so no test waits for a person.
''' </summary>
Public Module Dialogs
    ''' <summary>
    ''' Runs action; each modal form it opens is handed to answer (or closed with OK) and its
    ''' message, or caption for other forms, is returned in order. An answer of None leaves the
    ''' form to the answer's own clicks.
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
                    Dim result = If(answer Is Nothing, DialogResult.OK, answer(form))
                    If result <> DialogResult.None Then form.DialogResult = result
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

    ''' <summary>
    ''' The control of that name anywhere inside root, as the form's designer named it.
    ''' </summary>
    Public Function Find(Of T As Control)(root As Control, name As String) As T
        Return DirectCast(root.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Calls a method that the program reaches but a test cannot name (Protected or Friend).
    ''' </summary>
    Public Function CallHidden(target As Object, name As String, ParamArray args As Object()) As Object
        Dim type = target.GetType()
        Do
            Dim method = type.GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If method IsNot Nothing Then Return method.Invoke(target, args)
            type = type.BaseType
        Loop
    End Function

    ''' <summary>
    ''' Lets the shown windows take and paint what is queued for them.
    ''' </summary>
    Public Sub Pump()
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(30)
        Next
    End Sub

    ''' <summary>
    ''' The colour of one point of the screen, as ARGB.
    ''' </summary>
    Public Function ScreenColour(point As Point) As Integer
        Using shot As New Bitmap(1, 1)
            Using gr = Graphics.FromImage(shot)
                gr.CopyFromScreen(point, Point.Empty, New Size(1, 1))
            End Using
            Return shot.GetPixel(0, 0).ToArgb()
        End Using
    End Function

    ''' <summary>
    ''' The control put on the form, and the form shown.
    ''' </summary>
    Public Function Shown(Of T As Control)(form As Form, control As T) As T
        form.Controls.Add(control)
        form.Show()
        Application.DoEvents()
        Return control
    End Function

    ''' <summary>
    ''' A click on a control as the mouse gives it.
    ''' </summary>
    Public Sub ClickOn(control As Control)
        Dim press As New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)
        CallHidden(control, "OnMouseDown", press)
        CallHidden(control, "OnMouseUp", press)
        CallHidden(control, "OnClick", EventArgs.Empty)
    End Sub
End Module
