' Provides the shared drawing helpers for the toolkit's controls: outline paths, a gradient blend,
' text fitting and measuring, and a greyed image copy. Each path function returns a new
' GraphicsPath, and GetDisabledImage a new Bitmap, which the caller then owns and disposes.
' GetTrianglePath draws both sharp and rounded triangles, using MoveTowards to place the rounded
' corners, and RoundedTriadge only forwards to it. The text helpers measure with the caller's
' Graphics, so their results follow its settings.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Toolkit
''' <summary>
''' Общие функции рисования элементов набора
''' </summary>
Public Module Functions

    ''' <summary>
    ''' Контур прямоугольника со скруглёнными углами радиуса radius
    ''' </summary>
    Public Function DrawRoundRect(ByVal r As RectangleF, ByVal radius As Single) As GraphicsPath
        ' AddArc takes the size of the whole ellipse's bounding box, so the box must be twice the
        ' corner radius: radius 5 on a 100-wide rect puts the right arcs at x = 90.
        radius *= 2

        Dim gPath As New GraphicsPath()

        gPath.StartFigure()
        ' A zero or negative radius gives a plain rectangle.
        If radius <= 0 Then
            gPath.AddRectangle(r)
        Else
            ' The arcs run clockwise from the top-right corner. AddArc joins each arc to the one
            ' before it with a straight line, which draws three of the edges, and CloseFigure adds
            ' the last one.
            gPath.AddArc(r.X + r.Width - radius, r.Y, radius, radius, 270, 90)
            gPath.AddArc(r.X + r.Width - radius, r.Y + r.Height - radius, radius, radius, 0, 90)
            gPath.AddArc(r.X, r.Y + r.Height - radius, radius, radius, 90, 90)
            gPath.AddArc(r.X, r.Y, radius, radius, 180, 90)
        End If
        gPath.CloseFigure()

        Return gPath
    End Function

    ''' <summary>
    ''' With these factors, a LinearGradientBrush rises evenly to half of the end colour at the
    ''' middle, then jumps to the full end colour by 0.51. This gives a sharp two-tone split.
    ''' </summary>
    Public Function GetGradientBlend() As Blend
        Dim relativeIntensities As Single() = New Single() {0.0!, 0.5!, 1.0!, 1.0!}
        Dim relativePositions As Single() = New Single() {0.0!, 0.5!, 0.51!, 1.0!}

        Return New Blend() With {
            .Factors = relativeIntensities,
            .Positions = relativePositions
        }
    End Function

    ''' <summary>
    ''' Текст, урезанный до ширины прямоугольника; урезанный текст заканчивается многоточием
    ''' </summary>
    Public Function GetSrtingFromRect(ByVal gr As Graphics, ByVal text As String, ByVal rect As RectangleF, ByVal font As Font) As String
        ' Null, empty or already-fitting text is returned unchanged.
        If String.IsNullOrEmpty(text) OrElse gr.MeasureString(text, font).Width <= rect.Width Then Return text
        ' Drops one character at a time from the end and measures each candidate with its
        ' ellipsis. TrimEnd keeps a space out of the spot before "...". If not even one character
        ' fits, the result is an empty string.
        For length = text.Length - 1 To 1 Step -1
            Dim cut = text.Substring(0, length).TrimEnd() & "..."
            If gr.MeasureString(cut, font).Width <= rect.Width Then Return cut
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Треугольник в прямоугольнике, вершиной в сторону direction (Down то же, что Bottom);
    ''' при radius больше 0 углы скругляются
    ''' </summary>
    Public Function GetTrianglePath(ByVal rect As Rectangle, ByVal direction As Position, Optional ByVal radius As Integer = 0) As GraphicsPath
        ' Case Else serves Bottom, Down and None, so each of them points down.
        Dim midX As Single = rect.X + rect.Width / 2.0F
        Dim midY As Single = rect.Y + rect.Height / 2.0F
        Dim pts As PointF()
        Select Case direction
            Case Position.Left
                pts = {New PointF(rect.Right, rect.Y), New PointF(rect.X, midY), New PointF(rect.Right, rect.Bottom)}
            Case Position.Right
                pts = {New PointF(rect.X, rect.Y), New PointF(rect.Right, midY), New PointF(rect.X, rect.Bottom)}
            Case Position.Top
                pts = {New PointF(rect.X, rect.Bottom), New PointF(midX, rect.Y), New PointF(rect.Right, rect.Bottom)}
            Case Else
                pts = {New PointF(rect.X, rect.Y), New PointF(rect.Right, rect.Y), New PointF(midX, rect.Bottom)}
        End Select

        Dim path As New GraphicsPath()
        If radius <= 0 Then
            path.AddPolygon(pts)
            Return path
        End If
        ' Each corner is cut radius pixels back along both its sides and bent through the corner.
        For i = 0 To 2
            Dim corner = pts(i)
            ' Index (i + 2) Mod 3 is the previous vertex and (i + 1) Mod 3 the next one. A Bezier
            ' with both control points on the corner bends towards it without reaching it. The
            ' path joins each curve to the next with a straight line.
            Dim fromPoint = MoveTowards(corner, pts((i + 2) Mod 3), radius)
            Dim toPoint = MoveTowards(corner, pts((i + 1) Mod 3), radius)
            path.AddBezier(fromPoint, corner, corner, toPoint)
        Next
        path.CloseFigure()
        Return path
    End Function

    Private Function MoveTowards(ByVal source As PointF, ByVal target As PointF, ByVal distance As Single) As PointF
        Dim length = CSng(Math.Sqrt((target.X - source.X) ^ 2 + (target.Y - source.Y) ^ 2))
        If length = 0 Then Return source
        ' Capping the move at half the side keeps the cuts from the two ends of one side from
        ' crossing. For example, a side of 10 with a radius of 8 moves only 5. A zero-length side
        ' returns the source point, which avoids dividing by zero.
        Dim k = Math.Min(distance, length / 2) / length
        Return New PointF(source.X + (target.X - source.X) * k, source.Y + (target.Y - source.Y) * k)
    End Function

    ''' <summary>
    ''' Треугольник со скруглёнными углами
    ''' </summary>
    Public Function RoundedTriadge(ByVal rect As Rectangle, ByVal radius As Integer, ByVal direction As Position) As GraphicsPath
        Return GetTrianglePath(rect, direction, radius)
    End Function

    ''' <summary>
    ''' Серая копия изображения для недоступного элемента
    ''' </summary>
    Public Function GetDisabledImage(ByVal image As Image) As Bitmap
        Dim result As New Bitmap(image.Width, image.Height)
        ' Each row adds red, green or blue to all three outputs with the same weight, so every
        ' pixel turns grey. Alpha is scaled by 0.6, which fades the image.
        Dim matrix As New ColorMatrix(New Single()() {
            New Single() {0.3!, 0.3!, 0.3!, 0, 0},
            New Single() {0.59!, 0.59!, 0.59!, 0, 0},
            New Single() {0.11!, 0.11!, 0.11!, 0, 0},
            New Single() {0, 0, 0, 0.6!, 0},
            New Single() {0, 0, 0, 0, 1}})
        Using gr = Graphics.FromImage(result)
            Using attributes As New ImageAttributes()
                attributes.SetColorMatrix(matrix)
                gr.DrawImage(image, New Rectangle(0, 0, image.Width, image.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes)
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Ширина строки без полей, которые добавляет MeasureString
    ''' </summary>
    Public Function MeasureDisplayStringWidth(ByVal gr As Graphics, ByVal text As String, ByVal font As Font) As Integer
        If String.IsNullOrEmpty(text) Then Return 0
        ' GenericTypographic leaves out the padding that MeasureString adds, and
        ' MeasureTrailingSpaces counts trailing spaces. Only text narrower than the 10000 layout
        ' width stays on one line. Ceiling rounds a fractional right edge up.
        Using format As New StringFormat(StringFormat.GenericTypographic)
            format.FormatFlags = format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            format.SetMeasurableCharacterRanges({New CharacterRange(0, text.Length)})
            Dim regions = gr.MeasureCharacterRanges(text, font, New RectangleF(0, 0, 10000, 1000), format)
            Return CInt(Math.Ceiling(regions(0).GetBounds(gr).Right))
        End Using
    End Function

End Module

Public Module DrawingFunction

    ''' <summary>
    ''' Прямоугольник, уменьшенный на поля padding
    ''' </summary>
    Public Function DeflateRect(ByVal rect As Rectangle, ByVal padding As Padding) As Rectangle
        ' A 100x50 rect with Padding(5) becomes (X+5, Y+5, 90, 40). Padding larger than the rect
        ' gives a negative size.
        Return New Rectangle(rect.X + padding.Left, rect.Y + padding.Top,
                             rect.Width - padding.Horizontal, rect.Height - padding.Vertical)
    End Function

    ''' <summary>
    ''' The tick runs from left-middle to bottom-center to top-right.
    ''' </summary>
    Public Function GetCheckPath(ByVal rect As Rectangle) As GraphicsPath
        Dim path As New GraphicsPath()
        ' CInt rounds halves to even: a height of 5 at Y 0 gives a left point at Y 2. The path is
        ' left open, so it is drawn as a stroke.
        path.AddLines(New Point() {New Point(rect.X, CInt(rect.Y + CDbl(rect.Height) / 2)), New Point(CInt(CDbl(rect.X) + CDbl(rect.Width) / 2), rect.Bottom), New Point(rect.Right, rect.Y)})
        Return path
    End Function

End Module
End Namespace
