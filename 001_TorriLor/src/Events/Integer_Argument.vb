' Event data carrying one integer, fixed when the object is built.
Namespace Events
Public Class Integer_Argument
    Inherits EventArgs

    Public ReadOnly value As Integer

    Sub New(value As Integer)
        Me.value = value
    End Sub

End Class
End Namespace
