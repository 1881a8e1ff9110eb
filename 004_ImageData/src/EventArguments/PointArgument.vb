Namespace EventArguments
    ''' <summary>
    ''' Аргументы для передачи координаты точки
    ''' </summary>
    Public Class PointArgument
        Inherits EventArgs
        ''' <summary>
        ''' Точка
        ''' </summary>
        Public point As Point
        ''' <summary>
        ''' Нициализация экземпляра аргумен(а/т ов) изменени(я/е) точки 
        ''' </summary>
        ''' <param name="point"></param>
        Public Sub New(ByVal point As Point)
            ' Point is a structure, so this stores a copy; later changes to the caller's point are
            ' not seen here.
            Me.point = point
        End Sub
    End Class
End Namespace
