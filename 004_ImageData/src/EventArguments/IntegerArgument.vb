' Event data that carries a single read-only Integer value, fixed at construction.
Namespace EventArguments
    Public Class IntegerArgument
        Inherits EventArgs
        Public ReadOnly value As Integer
        Public Sub New(ByVal value As Integer)
            Me.value = value
        End Sub
    End Class
End Namespace
