''' <summary>
''' Base form whose OK and Cancel buttons close it only when a check passes. Each click calls the
''' overridable Run_Ok or Run_Cancel, and on True it sets the matching DialogResult and closes. Both
''' checks return True by default, and an override that returns False keeps the form open.
''' </summary>
Public Class Dialog
    Public Event StatusChange As EventHandler(Of Events.Status_Argument)

    Protected Sub OnStatusChange(e As Events.Status_Argument)
        RaiseEvent StatusChange(Me, e)
    End Sub


    Private Sub btn_cancel_Click(sender As Object, e As EventArgs) Handles btn_cancel.Click
        If Run_Cancel() Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        If Run_Ok() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Protected Overridable Function Run_Ok() As Boolean
        Return True
    End Function

    Protected Overridable Function Run_Cancel() As Boolean
        Return True
    End Function


End Class
