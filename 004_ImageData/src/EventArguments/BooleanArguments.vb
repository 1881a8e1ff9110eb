' Event data that carries a single read-only Boolean value, fixed at construction.
Namespace EventArguments
    Public Class BooleanArguments
        Inherits EventArgs
        Public ReadOnly value As Boolean
        Public Sub New(ByVal value As Boolean)
            Me.value = value
        End Sub
    End Class
End Namespace
