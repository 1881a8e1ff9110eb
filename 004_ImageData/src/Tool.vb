' Models an image-editing tool built from a ToolsCaption value: its shape kind, style settings,
' collected points and state flags. Style setters raise ToolChange to notify subscribers. AddPoint
' turns two clicked corners into the four vertices of a rectangle. Contains hit-tests those
' vertices with a tolerance margin through Geometry, and OffSet shifts them. Geometry is a
' stateless helper: BufferPolygon pushes a shape's bounding vertices outward, and IsPointInPolygon
' applies the even-odd ray-casting rule. A Tool starts with IsCreate set, and AddPoint clears it
' once the shape is complete.
Imports System.ComponentModel
Imports ImageData.Enums

Public Class Tool
    ''' <summary>
    ''' Событие изменения свойства инструмента
    ''' </summary>
    Public Event ToolChange As EventHandler

    ''' <summary>
    ''' Only crop and rotate are accepted; undo, redo and any other value throw ArgumentException
    ''' after ToolCaption has already been assigned. Crop gets a rectangle shape while rotate gets
    ''' none, so AddPoint throws for a rotate tool.
    ''' </summary>
    Public Sub New(ByVal type As ToolsCaption)
        Me.ToolCaption = type
        Select Case type
            Case ToolsCaption.crop
                _Caption = "Обрезка изображения"
                _ToolType = ToolType.rectangle
            Case ToolsCaption.rotate
                _Caption = "Поворот на 90 градусов"
                _ToolType = ToolType.none
            Case Else
                Throw New ArgumentException("Необработанный тип инструмента")
        End Select
        ' Every successfully constructed tool starts in creation mode; AddPoint clears this flag
        ' once the shape is finished or no more points are taken.
        Me._IsCreate = True
    End Sub


#Region "Properties"

    Private _Caption As String
    <Description("Наименование инструмента")>
    Public ReadOnly Property Caption As String
        Get
            Return Me._Caption
        End Get
    End Property

    Private _ToolType As ToolType
    <Description("Тип инструмента")>
    Public ReadOnly Property ToolType As ToolType
        Get
            Return Me._ToolType
        End Get
    End Property

    ''' <summary>
    ''' The getter hands out the list object itself, so callers, AddPoint and OffSet all read and
    ''' change the same vertices.
    ''' </summary>
    Private _Points As New List(Of Point)
    <Browsable(False)>
    Public ReadOnly Property Points As List(Of Point)
        Get
            Return Me._Points
        End Get
    End Property

    Private _HistoryImage As Bitmap
    <Browsable(False)>
    Public Property HistoryImage As Bitmap
        Get
            Return Me._HistoryImage
        End Get
        Set(ByVal value As Bitmap)
            Me._HistoryImage = value
        End Set
    End Property

    Private _BorderWidth As Integer = 1
    ''' <summary>
    ''' Ширина границы
    ''' </summary>
    ''' <returns></returns>
    <Description("Ширина границы элемента")>
    Public Property BorderWidth As Integer
        Get
            Return Me._BorderWidth
        End Get
        Set(ByVal value As Integer)
            ' Values are clamped to the range 0..10, so setting 15 stores 10 and -3 stores 0.
            ' ToolChange fires on every set, even when the stored value does not change.
            If value < 0 Then
                value = 0
            ElseIf value > 10 Then
                value = 10
            End If
            Me._BorderWidth = value
            RaiseEvent ToolChange(Me, New EventArgs)
        End Set
    End Property

    Private _BorderColor As Color = Color.FromArgb(237, 85, 100)
    ''' <summary>
    ''' Цвет границы
    ''' </summary>
    ''' <returns></returns>
    <Description("Цвет границы элемента")>
    Public Property BorderColor As Color
        Get
            Return Me._BorderColor
        End Get
        Set(ByVal value As Color)
            Me._BorderColor = value
            RaiseEvent ToolChange(Me, New EventArgs)
        End Set
    End Property

    Private _Transparent As Byte = 180
    <Description("Прозрачность фона")>
    Public Property Transparent As Byte
        Get
            Return Me._Transparent
        End Get
        Set(ByVal value As Byte)
            Me._Transparent = value
            ' Re-assigning BackColor to itself reapplies the new alpha to the current RGB and
            ' raises ToolChange, which this setter does not raise on its own. Example: Transparent
            ' 100 turns ARGB (180,237,85,100) into (100,237,85,100).
            Me.BackColor = Me.BackColor
        End Set
    End Property

    ''' <summary>
    ''' Field initializers run in declaration order, so this one depends on _Transparent and
    ''' _BorderColor being declared above it. With the defaults it yields ARGB (180,237,85,100).
    ''' </summary>
    Private _BackColor As Color = Color.FromArgb(Me.Transparent, Me.BorderColor)
    ''' <summary>
    ''' Цвет заднего фона
    ''' </summary>
    ''' <returns></returns>
    <Description("Цвет фона инструмента")>
    Public Property BackColor As Color
        Get
            Return Me._BackColor
        End Get
        Set(ByVal value As Color)
            ' Any alpha in the incoming color is discarded and replaced by Transparent, so the
            ' stored background always carries that transparency.
            Me._BackColor = Color.FromArgb(Me.Transparent, value)
            RaiseEvent ToolChange(Me, New EventArgs)
        End Set
    End Property

    Private _FontColor As Color = Color.Black
    <Description("Цвет текста")>
    Public Property FontColor As Color
        Get
            Return Me._FontColor
        End Get
        Set(ByVal value As Color)
            Me._FontColor = value
            RaiseEvent ToolChange(Me, New EventArgs)
        End Set
    End Property

    Private _FontSize As Single
    <Description("Размер текста")>
    Public Property FontSize As Single
        Get
            Return Me._FontSize
        End Get
        Set(ByVal value As Single)
            Me._FontSize = value
            RaiseEvent ToolChange(Me, New EventArgs)
        End Set
    End Property

    Private _IsRedraw As Boolean
    <Browsable(False)>
    Public Property IsRedraw As Boolean
        Get
            Return Me._IsRedraw
        End Get
        Set(ByVal value As Boolean)
            Me._IsRedraw = value
        End Set
    End Property

    Private _IsCreate As Boolean
    <Browsable(False)>
    Public Property IsCreate As Boolean
        Get
            Return Me._IsCreate
        End Get
        Set(ByVal value As Boolean)
            Me._IsCreate = value
        End Set
    End Property

    Private _IsEdit As Boolean
    <Browsable(False)>
    Public Property IsEdit As Boolean
        Get
            Return Me._IsEdit
        End Get
        Set(ByVal value As Boolean)
            Me._IsEdit = value
        End Set
    End Property

    Private _ToolCaption As ToolsCaption
    Public Property ToolCaption As ToolsCaption
        Get
            Return Me._ToolCaption
        End Get
        Set(ByVal value As ToolsCaption)
            Me._ToolCaption = value
        End Set
    End Property

    Private _SelectedPoint As Object = Nothing
    <Browsable(False)>
    Public Property SelectedPoint As Object
        Get
            Return Me._SelectedPoint
        End Get
        Set(ByVal value As Object)
            Me._SelectedPoint = value
            ' IsEdit follows the selection: any non-null object turns edit mode on, and Nothing
            ' turns it off.
            Me.IsEdit = Not value Is Nothing
        End Set
    End Property


#End Region

#Region "Other methods"
    ''' <summary>
    ''' Collects the two opposite corners of a rectangle and returns True when a point was accepted.
    ''' The first point is stored as is. The second triggers normalization, so the corner order no
    ''' longer depends on the drag direction. Once the list holds the finished shape, further calls
    ''' only clear IsCreate and return False.
    ''' </summary>
    Friend Function AddPoint(ByVal point As Point) As Boolean
        Select Case Me.ToolType
            Case ToolType.rectangle
                If Me.Points.Count < 2 Then
                    Me.Points.Add(point)
                    If Me.Points.Count = 2 Then
                        ' Example: clicks at (50,40) and then (10,10) give X 10, Y 10, width 40
                        ' and height 30.
                        Dim rect = New Rectangle(Math.Min(Me.Points(0).X, Me.Points(1).X), Math.Min(Me.Points(0).Y, Me.Points(1).Y), Math.Abs(Me.Points(0).X - Me.Points(1).X), Math.Abs(Me.Points(0).Y - Me.Points(1).Y))
                        Me.Points.Clear()
                        ' The two corners are replaced by four vertices in the order top-left,
                        ' top-right, bottom-right, bottom-left, for example (10,10), (50,10),
                        ' (50,40), (10,40). Contains then treats these vertices as a polygon.
                        Me.Points.Add(rect.Location)
                        Me.Points.Add(New Point(rect.Right, rect.Top))
                        Me.Points.Add(New Point(rect.Right, rect.Bottom))
                        Me.Points.Add(New Point(rect.X, rect.Bottom))
                        Me.IsCreate = False
                    End If
                    Return True
                Else
                    Me.IsCreate = False
                End If
            Case Else
                ' Every shape kind other than rectangle, including none for a rotate tool, is
                ' rejected.
                Throw New ArgumentException("не обработанный тип инструмента")
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Hit-tests only polygon and rectangle shapes with at least three vertices. A rectangle still
    ''' holding only its first corner never matches, and all other kinds return False.
    ''' </summary>
    Friend Function Contains(ByVal point As Point) As Boolean
        Select Case Me.ToolType
            Case ToolType.polygon, ToolType.rectangle
                If Me.Points.Count >= 3 Then
                    ' The margin is the border width but never less than 8 pixels. With corners
                    ' (10,10)-(50,40) and width 1, the buffered rectangle is (2,2)-(58,48), so a
                    ' click at (55,45) just outside the outline still counts as inside.
                    Dim newVertices = Geometry.BufferPolygon(Me.Points.ToArray, Math.Max(8, Me.BorderWidth))
                    Return Geometry.IsPointInPolygon(newVertices, point)
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Moves every stored vertex in place by the negated vector, for example offset (5,3) turns
    ''' (10,10) into (5,7). Each result is written back through the list indexer because Point is a
    ''' value type.
    ''' </summary>
    Friend Sub OffSet(ByVal point As Point)
        For index = 0 To Me.Points.Count - 1
            Me.Points(index) -= point
        Next
    End Sub



#End Region


End Class

''' <summary>
''' Stateless helpers for integer polygons; each method builds a new array or returns a Boolean and
''' leaves its input array unchanged.
''' </summary>
Public Class Geometry
    ''' <summary>
    ''' Scales each vertex about the average of all vertices. Null or empty input yields a
    ''' zero-length array, since an upper bound of -1 means no elements. Example: square
    ''' (0,0),(10,0),(10,10),(0,10) has center (5,5), and factor 2 gives
    ''' (-5,-5),(15,-5),(15,15),(-5,15).
    ''' </summary>
    Public Shared Function ScalePolygon(ByVal points As Point(), ByVal scaleFactor As Double) As Point()
        If points Is Nothing OrElse points.Length = 0 Then
            Return New Point(-1) {}
        End If

        ' Находим центр многоугольника (среднее по X и Y)
        Dim centerX As Double = 0
        Dim centerY As Double = 0

        For Each pt As Point In points
            centerX += pt.X
            centerY += pt.Y
        Next

        centerX /= points.Length
        centerY /= points.Length

        Dim result(points.Length - 1) As Point

        For i As Integer = 0 To points.Length - 1
            Dim pt As Point = points(i)

            ' Вычисляем вектор от центра до точки
            Dim dx As Double = pt.X - centerX
            Dim dy As Double = pt.Y - centerY

            ' Масштабируем вектор и прибавляем обратно к центру
            Dim newX As Integer = CInt(centerX + dx * scaleFactor)
            Dim newY As Integer = CInt(centerY + dy * scaleFactor)

            result(i) = New Point(newX, newY)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Pushes only vertices that lie on the bounding box outward by bufferSize, along each axis
    ''' they touch. Vertices strictly inside the box stay where they are, so for concave shapes the
    ''' result is not a uniform offset. Null or empty input yields an empty array.
    ''' </summary>
    Public Shared Function BufferPolygon(ByVal points As Point(), ByVal bufferSize As Integer) As Point()
        If points Is Nothing OrElse points.Length = 0 Then
            Return New Point(-1) {}
        End If

        ' Находим границы многоугольника
        Dim minX As Integer = points(0).X
        Dim minY As Integer = points(0).Y
        Dim maxX As Integer = points(0).X
        Dim maxY As Integer = points(0).Y

        For i As Integer = 1 To points.Length - 1
            minX = Math.Min(minX, points(i).X)
            minY = Math.Min(minY, points(i).Y)
            maxX = Math.Max(maxX, points(i).X)
            maxY = Math.Max(maxY, points(i).Y)
        Next

        ' Смещаем точки, которые лежат на границах, на величину буфера
        Dim result(points.Length - 1) As Point

        For i As Integer = 0 To points.Length - 1
            Dim pt As Point = points(i)
            Dim offsetX As Integer = 0
            Dim offsetY As Integer = 0

            ' Проверяем, лежит ли точка на границе
            If pt.X = minX Then
                ' Точка на левой границе, смещаем влево
                offsetX = -bufferSize
            ElseIf pt.X = maxX Then
                ' Точка на правой границе, смещаем вправо
                offsetX = bufferSize
            End If

            ' Because ElseIf takes the first match, a zero-height shape moves only up, just as a
            ' zero-width shape moves only left.
            If pt.Y = minY Then
                ' Точка на верхней границе, смещаем вверх
                offsetY = -bufferSize
            ElseIf pt.Y = maxY Then
                ' Точка на нижней границе, смещаем вниз
                offsetY = bufferSize
            End If

            ' Создаем новую точку со смещением
            result(i) = New Point(pt.X + offsetX, pt.Y + offsetY)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Applies the even-odd rule by counting edges crossed by a rightward ray from point. Fewer
    ''' than three vertices cannot enclose an area, so that case returns False.
    ''' </summary>
    Public Shared Function IsPointInPolygon(ByVal points As Point(), ByVal point As Point) As Boolean
        If points Is Nothing OrElse points.Length < 3 Then
            Return False
        End If

        Dim crossingCount As Integer = 0

        ' Перебираем все ребра многоугольника
        For i As Integer = 0 To points.Length - 1
            Dim p1 As Point = points(i)
            ' Mod wraps the last vertex back to the first, which closes the polygon.
            Dim p2 As Point = points((i + 1) Mod points.Length)

            ' Проверяем пересечение ребра с горизонтальным лучом
            If RayIntersectsSegment(point, p1, p2) Then
                crossingCount += 1
            End If
        Next

        ' Если количество пересечений нечетное - точка внутри
        Return crossingCount Mod 2 = 1
    End Function


    ''' <summary>
    ''' Reports whether the rightward ray from point crosses segment a-b. The half-open Y test
    ''' guarantees p2.Y &gt; p1.Y before the intersection is computed, so the floating-point
    ''' division never divides by zero. Example: point (5,5) and edge (10,0)-(10,10) give
    ''' intersection X 10, which is at least 5, so the edge counts.
    ''' </summary>
    Private Shared Function RayIntersectsSegment(ByVal point As Point, ByVal a As Point, ByVal b As Point) As Boolean
        ' Упорядочиваем точки сегмента по Y (у p1 наименьшая Y)
        Dim p1 As Point = If(a.Y <= b.Y, a, b)
        Dim p2 As Point = If(a.Y <= b.Y, b, a)

        ' Точка выше или ниже сегмента по Y; конец с большей Y относится к соседнему ребру, так что
        ' вершина считается один раз, а горизонтальное ребро не пересекается
        If point.Y < p1.Y OrElse point.Y >= p2.Y Then
            Return False
        End If

        ' Если сегмент горизонтальный
        If p1.Y = p2.Y Then
            Return point.Y = p1.Y AndAlso
           point.X >= Math.Min(p1.X, p2.X) AndAlso
           point.X <= Math.Max(p1.X, p2.X)
        End If

        ' Находим X-координату пересечения луча с прямой, содержащей сегмент
        Dim intersectX As Double = p1.X + (point.Y - p1.Y) * (p2.X - p1.X) / (p2.Y - p1.Y)

        ' Возвращаем true, если пересечение справа от точки
        Return intersectX >= point.X
    End Function

End Class
