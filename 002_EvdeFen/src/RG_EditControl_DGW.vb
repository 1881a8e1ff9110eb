Imports System.Windows.Forms

'стандартное перемещение курсора в гриде не работает,
'поэтому пришлось переопределить метод

Public Class RG_EditControl_DGW
    Inherits DataGridViewTextBoxEditingControl
    'стандартное перемещение курсора в гриде не работает,
    'поэтому пришлось переопределить метод

    Public Overrides Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean
        ' True keeps the key inside the textbox. Keys that fall through get the grid's wish
        ' inverted.
        Select Case keyData And Keys.KeyCode
            Case Keys.Right
                ' Right is kept even at the end of the text, so it never moves to the next cell.
                Return True
            ' Left leaves the cell only with no selection and the caret at the start (left to
            ' right) or at the end (right to left).
            Case Keys.Left
                'If the cursor is at the left edge of the textbox, 
                'stay inside the textbox if he presses back left
                If Me.RightToLeft = RightToLeft.No AndAlso (Me.SelectionLength <> 0 OrElse Me.SelectionStart <> 0) OrElse
                   Me.RightToLeft = RightToLeft.Yes AndAlso (Me.SelectionLength <> 0 OrElse Me.SelectionStart <> Me.Text.Length) Then
                    Return True
                End If
            Case Keys.Down
                'If the cursor is not in the last line, stay inside the textbox.
                Dim selectionEnd As Integer = Me.SelectionStart + Me.SelectionLength
                ' vbNewLine is CR+LF. Down stays inside only if a line break follows the selection
                ' end.
                If Me.Text.IndexOf(Constants.vbNewLine, selectionEnd) <> -1 Then Return True
            ' Up stays inside whenever the selection end is past the first line break. For
            ' example, in "ab", CR, LF, "cd" the caret at 3 is past 2, so the key is kept.
            Case Keys.Up
                'If the cursor is not in the first line, stay inside the textbox.
                If Me.Text.IndexOf(Constants.vbNewLine) >= 0 AndAlso
                    Me.SelectionStart + Me.SelectionLength > Me.Text.IndexOf(Constants.vbNewLine) Then
                    Return True
                End If
            ' Home and End are kept unless the whole text is selected.
            Case Keys.Home, Keys.End
                'If the cursor is not at the start, press Home selects to the beginning of the current line
                'If the cursor is not at the end, press End selects to the end of the current line
                If Me.SelectionLength <> Me.Text.Length Then
                    Return True
                End If
            Case Keys.Prior, Keys.Next
                'If the value in the cell has been changed but not commited then
                'allow Page Up / Page Down events to be handled inside the editing control
                If _EditingControlValueChanged Then
                    Return True
                End If
            Case Keys.Delete
                'If the cursor is not at the end of the text or something is selected, delete a character from the text
                If Me.SelectionLength > 0 OrElse Me.SelectionStart < Me.Text.Length Then
                    Return True
                End If
            Case Keys.Enter
                ' Only Shift+Enter, with no Ctrl or Alt, in a multiline box that accepts Return
                ' stays in the box.
                If (keyData And (Keys.Shift Or Keys.Control Or Keys.Alt)) = Keys.Shift AndAlso Me.Multiline AndAlso Me.AcceptsReturn Then
                    Return True
                End If
        End Select
        ' For keys not handled above, the control keeps a key only when the grid does not want it.
        Return Not dataGridViewWantsInputKey
    End Function

    Public Overrides Property EditingControlValueChanged() As Boolean

        Get
            Return _EditingControlValueChanged
        End Get

        Set(ByVal value As Boolean)
            ' Mirrors the base flag so the Page Up and Page Down check reads the same value set
            ' through this property.
            _EditingControlValueChanged = value
            MyBase.EditingControlValueChanged = value
        End Set
    End Property
    Private _EditingControlValueChanged As Boolean
End Class
