' Bundles two mutable points into one argument object; unlike its sibling argument classes, it
' does not inherit EventArgs.
Namespace EventArguments
    Public Class Point2Argument
        Public point1 As Point
        Public point2 As Point

        Public Sub New(ByVal point1 As Point, ByVal point2 As Point)
            Me.point1 = point1
            Me.point2 = point2
        End Sub
    End Class
End Namespace
