''' <summary>
''' Asks the user to retype a confirmation code given to the constructor. OK is enabled only for
''' non-blank input, and the dialog accepts only an exact match.
''' </summary>
Public Class CodeAccept_Dlg
    Private ReadOnly code As String

    Sub New(code As String)
        Me.code = code

        InitializeComponent()

        btn_ok.Enabled = False
    End Sub

    Private Sub txt_code_TextChanged(sender As Object, e As EventArgs) Handles txt_code.TextChanged
        btn_ok.Enabled = txt_code.Text.Trim().Length > 0
    End Sub

    Protected Overrides Function Run_Ok() As Boolean
        ' Only the typed text is trimmed, so a stored code with surrounding spaces never matches.
        If Me.code <> txt_code.Text.Trim() Then
            MsgBox("Введенный код не соответствует коду подтверждения", MsgBoxStyle.Exclamation)
            Return False
        Else
            Return True
        End If
    End Function
End Class
