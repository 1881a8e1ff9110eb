Imports System.Drawing.Drawing2D

Namespace DrawFunctions
    Public Module RoundedRectangleHelper
        ''' <summary>
        ''' Контур прямоугольника со скруглёнными углами
        ''' </summary>
        Public Function CreateRoundedRectanglePath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
            ' DrawRoundRect takes a RectangleF and a Single, so rect and radius widen implicitly.
            ' A radius of 0 or less gives square corners.
            Return EvdeFen.Toolkit.Functions.DrawRoundRect(rect, radius)
        End Function
    End Module
End Namespace
