Namespace Enums
    ''' <summary>
    ''' Тип инструмента
    ''' </summary>
    Public Enum ToolType
        ''' <summary>
        ''' Нет инструмента
        ''' </summary>
        none
        ''' <summary>
        ''' Создание линии
        ''' </summary>
        line
        ''' <summary>
        ''' Создание сотоящей из нескольких отрезков
        ''' </summary>
        polyline
        ''' <summary>
        ''' Создание прямоугольника
        ''' </summary>
        rectangle
        ''' <summary>
        ''' Создание полигона
        ''' </summary>
        polygon
        ''' <summary>
        ''' Создание окружности
        ''' </summary>
        circle
        ''' <summary>
        ''' Создание овала
        ''' </summary>
        ellipse
        ''' <summary>
        ''' Создание текста на изображении
        ''' </summary>
        text
    End Enum
End Namespace
