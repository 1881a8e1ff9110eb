' Event data pairing a caption with a percent; Dialog's StatusChange event carries it, and neither
' value is checked.
Namespace Events
Public Class Status_Argument
    Inherits EventArgs

    Public ReadOnly caption As String
    Public ReadOnly percent As Integer

    Sub New(caption As String, percent As Integer)
        Me.caption = caption
        Me.percent = percent
    End Sub
End Class
End Namespace
