' Event data carrying one string, fixed when the object is built.
Namespace Events
Public Class String_Argument
    Inherits EventArgs

    Public ReadOnly value As String

    Sub New(value As String)
        Me.value = value
    End Sub

End Class
End Namespace
