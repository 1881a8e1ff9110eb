' Draws a line chart of a series of numbers on the child panel pn_box, with optional Y value
' labels, axes and a least-squares trend line. SetData copies the values into ValuesList and
' records their minimum and maximum in shared fields, and the pn_box Paint handler reads those
' fields and the appearance settings on every repaint. Painting lays out a square plot area, draws
' value labels in a column to its left, and maps each value to a point before drawing the series.
' It then fits the trend line to those screen points and labels it with its angle, draws the axes
' and finally resizes pn_box to the layout. Property setters store a changed value and invalidate
' the control, some only when the related feature is shown.
Imports System.ComponentModel

Namespace Diagram
<ToolboxBitmap(GetType(Lines_Graphis), "EvdeFen.Lines_Graphis.bmp")> _
Partial Public Class Lines_Graphis

#Region " Свойства "

    ''' <summary>
    ''' Backing fields for the designer properties below; the paint handler reads these fields
    ''' directly, not the properties.
    ''' </summary>
    Private mAxisVisible As Boolean = True
    Private mAxisColor As Color = Color.Gray
    Private mAxisWidth As Short = 2
    Private mShowValues As Boolean = True
    Private mDecimalValues As Short = 0
    Private mShowTrend As Boolean = True
    ''' <summary>
    ''' Shared category name that groups the attributed properties together in the designer's
    ''' property grid.
    ''' </summary>
    Private Const CATEGORY As String = "График"

    Public Sub New()
        InitializeComponent()
        ' Double buffering applies to this control's own surface; the chart itself is drawn in the
        ' Paint handler of pn_box.
        DoubleBuffered = True
    End Sub

    <Browsable(True)>
    <Category(CATEGORY)>
    <Description("Показывать оси графика")>
    Public Property AxisVisible As Boolean
        Get
            Return Me.mAxisVisible
        End Get
        Set(value As Boolean)
            ' Setters return early on an unchanged value, so assigning the same value again causes
            ' no invalidation.
            If Me.mAxisVisible = value Then Exit Property
            Me.mAxisVisible = value
            Invalidate()
        End Set
    End Property

    <Browsable(True)>
    <Category(CATEGORY)>
    <Description("Цвет осей графика")>
    Public Property AxisColor As Color
        Get
            Return mAxisColor
        End Get
        Set(value As Color)
            ' Compares ARGB values, so a named colour and an unnamed colour with the same
            ' components count as equal and cause no repaint.
            If value.ToArgb = mAxisColor.ToArgb Then Exit Property
            mAxisColor = value
            ' A colour change only matters when the axes are drawn, so hidden axes skip the
            ' repaint.
            If mAxisVisible Then Invalidate()
        End Set
    End Property

    Public Property AxisWidth As Short
        Get
            Return mAxisWidth
        End Get
        Set(value As Short)
            ' Negative widths are stored as their absolute value, e.g. -3 becomes 3; -32768 cannot
            ' be negated within Short and raises an OverflowException on assignment.
            If value < 0 Then value *= -1
            If mAxisWidth = value Then Exit Property
            mAxisWidth = value
            If mAxisVisible Then Invalidate()
        End Set
    End Property

    Private Sub Lines_Graphis_PaddingChanged(sender As Object, e As EventArgs) Handles Me.PaddingChanged
        ' Keeps the top-left corner of pn_box at the padding offset; its size is set at the end of
        ' each paint.
        pn_box.Location = New Drawing.Point(Me.Padding.Left, Me.Padding.Top)
    End Sub

    <Browsable(True)>
    <Category(CATEGORY)>
    <Description("Показывать значения по оси Y")>
    Public Property ShowValues As Boolean
        Get
            Return mShowValues
        End Get
        Set(value As Boolean)
            If mShowValues = value Then Exit Property
            mShowValues = value
            Invalidate()
        End Set
    End Property

    <Browsable(True)>
    <Category(CATEGORY)>
    <Description("Количество отображаемых знаков после запятой")>
    Public Property DecimalValues As Short
        Get
            Return mDecimalValues
        End Get
        Set(value As Short)
            ' Negative counts are made positive like AxisWidth; the value is the number of
            ' decimals passed to FormatNumber for every axis label.
            If value < 0 Then value *= -1
            If mDecimalValues = value Then Exit Property
            mDecimalValues = value
            If mShowValues Then Invalidate()
        End Set
    End Property

    <Description("Показывать линию тренда)")>
    Public Property ShowTrend As Boolean
        Get
            Return mShowTrend
        End Get
        Set(value As Boolean)
            If mShowTrend = value Then Exit Property
            mShowTrend = value
            Invalidate()
        End Set
    End Property

    Private _colorGraphLine As Color = Color.FromArgb(248, 172, 89)
    <Description("Цвет линии графика")>
    Public Property ColorGraphLine() As Color
        Get
            Return _colorGraphLine
        End Get
        Set(value As Color)
            ' Color equality here also compares names, so Color.Red and an equal FromArgb colour
            ' count as different and trigger a repaint.
            If _colorGraphLine = value Then Exit Property
            _colorGraphLine = value
            Invalidate()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Copy of the values from the last SetData call; later changes to the caller's array don't
    ''' reach the chart.
    ''' </summary>
    Private ValuesList As New List(Of Double)
    ''' <summary>
    ''' Both stay 0 until SetData runs; the paint handler uses them to scale points and to choose
    ''' the value labels.
    ''' </summary>
    Private max As Double = 0, min As Double = 0
    ''' <summary>
    ''' Slope and intercept of the last fitted trend line in screen pixels; they stay Nothing until
    ''' a trend line has been drawn.
    ''' </summary>
    Private a As Double?, b As Double?
    ''' <summary>
    ''' Replaces the series and recomputes min and max in one pass; it does not invalidate, so the
    ''' new data appears on the next repaint.
    ''' </summary>
    Public Sub SetData(ByVal rows As Double())
        ValuesList.Clear()
        max = 0
        min = 0

        ' The first value seeds both max and min so that negative-only or positive-only series get
        ' correct bounds.
        Dim First As Boolean = True
        For Each val As Double In rows
            ValuesList.Add(val)
            If First Then
                max = val
                min = val
                First = False
            Else
                max = Math.Max(max, val)
                min = Math.Min(min, val)
            End If
        Next
        ' Widening a flat or empty series by 1 keeps (max - min) nonzero for the scaling in the
        ' paint handler, e.g. 5,5,5 gives min 5 and max 6.
        If max = min Then max += 1
    End Sub

    Private Sub pn_box_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pn_box.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit

        e.Graphics.Clear(BackColor)

        ' The space comes from this control's size minus padding, not from pn_box, which is
        ' resized to the result at the end.
        Dim cWidth As Integer = Me.Width - Me.Padding.Left - Me.Padding.Right
        Dim cHeight As Integer = Me.Height - Me.Padding.Top - Me.Padding.Bottom

        ' The drawing area is never smaller than 200 x 200 pixels; a larger client area raises it.
        Dim Width_D As Integer = 200, Height_D As Integer = 200
        If Width_D < cWidth Then Width_D = cWidth
        If Height_D < cHeight Then Height_D = cHeight
        Dim r As Rectangle = New Rectangle(0, 0, Width_D, Height_D)

        ' This centred format is reused for every label, including the trend angle box.
        Dim sf As New StringFormat With {.Alignment = StringAlignment.Center,
                                         .LineAlignment = StringAlignment.Center}

        Dim RectValuesSize As New SizeF
        If mShowValues Then
            ' Only the text of max is measured, so the label column fits max; a value with longer
            ' text, such as a more negative min, can be wider than the column.
            RectValuesSize = e.Graphics.MeasureString(FormatNumber(max, mDecimalValues, TriState.True, TriState.False, TriState.True), Me.Font)
            ' Adds 6 pixels of margin and rounds to whole pixels.
            RectValuesSize.Width = CInt(RectValuesSize.Width + 6)
            RectValuesSize.Height = CInt(RectValuesSize.Height + 6)

            ' The label column spans the plot height; a strip of one label height stays free below
            ' the plot.
            Dim rect_val As Rectangle = New Rectangle(r.X, r.Y, RectValuesSize.Width, r.Height - RectValuesSize.Height)
            r.X = r.X + RectValuesSize.Width
            r.Width = r.Width - RectValuesSize.Width
            r.Height = r.Height - RectValuesSize.Height
            ' Forces a square plot: with a 400 x 300 client area and 40 x 20 labels, r goes from
            ' (0,0,400,300) to (40,0,360,280) and then to (40,0,280,280).
            If r.Width <> r.Height Then r.Width = r.Height

            Using ValueBrush As New SolidBrush(ForeColor)
                ' SetData always widens a flat series, so this case arises before any data is set,
                ' while min and max are both 0; one label is centred vertically.
                If min = max Then
                    Dim rect_str As New Rectangle(rect_val.X, rect_val.Y + rect_val.Height / 2 - RectValuesSize.Height / 2, rect_val.Width, RectValuesSize.Height)
                    e.Graphics.DrawString(FormatNumber(max, mDecimalValues, TriState.True, TriState.False, TriState.True), Me.Font, ValueBrush, rect_str, sf)

                Else
                    ' With exactly two points only the extremes are labelled, max at the top and
                    ' min in the last label-high band of the plot.
                    If ValuesList.Count = 2 Then
                        Dim ValuRect As New Rectangle(rect_val.X, rect_val.Y, rect_val.Width, RectValuesSize.Height)
                        e.Graphics.DrawString(FormatNumber(max, mDecimalValues, TriState.True, TriState.False, TriState.True), Me.Font, ValueBrush, ValuRect, sf)

                        ValuRect.Offset(0, r.Height - RectValuesSize.Height)
                        e.Graphics.DrawString(FormatNumber(min, mDecimalValues, TriState.True, TriState.False, TriState.True), Me.Font, ValueBrush, ValuRect, sf)
                    Else
                        ' Number of labels that fit in the plot height; VB division gives a Double
                        ' that is rounded on assignment, e.g. 280 / 20 = 14.
                        Dim Count_Vis As Integer = r.Height / RectValuesSize.Height
                        Select Case Count_Vis
                            ' With room for at most one label, the midpoint of the range is shown
                            ' centred.
                            Case 0, 1
                                Dim rect_str As New Rectangle(rect_val.X, rect_val.Y + rect_val.Height / 2 - RectValuesSize.Height / 2, rect_val.Width, RectValuesSize.Height)
                                e.Graphics.DrawString(FormatNumber((max + min) / 2, mDecimalValues, TriState.True, TriState.False, TriState.True), Me.Font, ValueBrush, rect_str, sf)

                            Case 2
                                Dim ValuRect As New Rectangle(rect_val.X, rect_val.Y, rect_val.Width, RectValuesSize.Height)
                                e.Graphics.DrawString(FormatNumber(max, mDecimalValues, TriState.True, TriState.False, TriState.True), Me.Font, ValueBrush, ValuRect, sf)

                                ValuRect.Offset(0, r.Height - RectValuesSize.Height)
                                e.Graphics.DrawString(FormatNumber(min, mDecimalValues, TriState.True, TriState.False, TriState.True), Me.Font, ValueBrush, ValuRect, sf)

                            Case Else
                                ' Splits the height and the value range into Count_Vis equal
                                ' steps, e.g. 280 px and 0..10 give 20 px and about 0.714 per
                                ' step.
                                Dim Interval As Integer = r.Height / Count_Vis
                                Dim Step_V As Double = (max - min) / Count_Vis
                                Dim LastVal As Double

                                Dim ValuRect As New Rectangle(rect_val.X, rect_val.Y, rect_val.Width, RectValuesSize.Height)
                                For f As Integer = 0 To Count_Vis - 1
                                    If f <> 0 Then ValuRect.Offset(0, Interval)

                                    ' The first label is one step below max and the last equals
                                    ' min, so max itself gets no label in this case.
                                    Dim Val As Double = max - Step_V * (f + 1)
                                    ' Skips a label whose value rounds to the same integer as the
                                    ' last drawn label, whatever DecimalValues is; LastVal starts
                                    ' at 0, so a first value rounding to 0 is skipped too. With
                                    ' 0..10 in 14 steps, 9.29 is drawn and 8.57 is skipped.
                                    If CInt(Val) = CInt(LastVal) Then Continue For
                                    LastVal = Val

                                    Dim rect as new Rectangle(ValuRect.Location, ValuRect.Size)
                                    ' Moving down half a label height centres label f at about (f
                                    ' + 1) * Interval, the height where its value is plotted; for
                                    ' f = 0 that is y = 20 in the example above.
                                    rect.offset(0, rect.height/2)

                                    e.Graphics.DrawString(FormatNumber(Val, mDecimalValues, TriState.True, TriState.False, TriState.True), Me.Font, ValueBrush, rect, sf)

                                Next
                        End Select
                    End If
                End If
            End Using
        End If

        'Рисуем сами графики: линии нужно хотя бы две точки
        If ValuesList.Count > 1 Then
            ' Insets the plot by 4 pixels on each side so the widened lines are not cut at the
            ' edges; the inset is undone before the axes are drawn.
            r.Inflate(-4, -4)
            Dim PointCoord(ValuesList.Count - 1) As PointF
            ' Dividing by Count rather than Count - 1 leaves the last point one step short of the
            ' right edge, e.g. width 272 with 4 points puts X at offsets 0, 68, 136 and 204.
            Dim stepX As Double = r.Width / ValuesList.Count
            For i As Integer = 0 To ValuesList.Count - 1
                Dim raz As Double = (ValuesList(i) - min) / (max - min)
                ' Min maps to r.Bottom and max to r.Top because screen Y grows downward; with r =
                ' (44,4,272,272), a value halfway between min and max lands at y = 140. Building a
                ' Point rounds both coordinates to whole pixels.
                PointCoord(i) = New Point(r.X + stepX * i, r.Bottom - r.Height * raz)
            Next i

            'Рисуем линии графика
            Using pn As New Pen(Color.FromArgb(70, Color.White), 4.0)
                pn.Alignment = Drawing2D.PenAlignment.Center
                pn.LineJoin = Drawing2D.LineJoin.Round
                ' The first pass lays a 4 px translucent white band; the same pen is then narrowed
                ' and recoloured so the series line is drawn on top of that band.
                e.Graphics.DrawLines(pn, PointCoord)
                pn.Color = _colorGraphLine
                pn.Width = 2.0
                e.Graphics.DrawLines(pn, PointCoord)
            End Using

            'Рисуем линию тренда
            If mShowTrend AndAlso PointCoord.Count > 1 Then
                ' The sums for an ordinary least-squares line through the screen points, so the
                ' fit uses pixel coordinates rather than data values.
                Dim sumX2 As Double
                Dim sumX As Double
                Dim sumXY As Double
                Dim sumY As Double
                Dim s As Double
                For i As Integer = 0 To PointCoord.Count - 1
                    sumX2 += PointCoord(i).X ^ 2
                    sumX += PointCoord(i).X
                    sumXY += PointCoord(i).X * PointCoord(i).Y
                    sumY += PointCoord(i).Y
                Next
                ' Determinant n * sum(x^2) - (sum x)^2 is zero only when all X coordinates
                ' coincide.
                s = sumX2 * PointCoord.Count - sumX ^ 2
                If Math.Abs(s) < 1.0E-17 Then Throw New ArgumentException("Invalid data!")

                ' Because Y points down, a rising series gives a negative slope a, and b is the Y
                ' value at screen X = 0.
                a = (sumXY * PointCoord.Count - sumX * sumY) / s
                b = (sumY - a * sumX) / PointCoord.Count

                Using pn As New Pen(Color.FromArgb(50, Color.White), 5.0)
                    ' The trend line runs from the first to the last point's X, with Y taken from
                    ' the fitted line.
                    Dim Pt1 As New PointF(PointCoord(0).X, CSng(a * PointCoord(0).X + b))
                    Dim Pt2 As New PointF(PointCoord(PointCoord.Count - 1).X, CSng(a * PointCoord(PointCoord.Count - 1).X + b))

                    ' Clipping to the inset plot keeps the trend line and its label inside it;
                    ' ResetClip below removes the clip before the axes are drawn.
                    e.Graphics.Clip = New Region(r)
                    pn.Width = 5
                    pn.Color = Color.FromArgb(70, Color.White)
                    pn.EndCap = Drawing2D.LineCap.Round
                    pn.StartCap = Drawing2D.LineCap.Round
                    e.Graphics.DrawLine(pn, Pt1, Pt2)
                    pn.Width = 3
                    ' The colour comes from the slope via GetColorTrendLabel, drawn dashed over
                    ' the wider white band from the previous pass.
                    pn.Color = Color.FromArgb(200, GetColorTrendLabel(a.Value))
                    pn.EndCap = Drawing2D.LineCap.Round
                    pn.StartCap = Drawing2D.LineCap.Round
                    pn.DashStyle = Drawing2D.DashStyle.Dash
                    e.Graphics.DrawLine(pn, Pt1, Pt2)
                    ' Negating the arctangent turns the screen slope into a data-style angle, e.g.
                    ' a = -1 gives atan = -45° and the label shows 45.0.
                    Dim StrCorners_Grad As String = FormatNumber(Math.Atan(a.Value) * (180 / Math.PI) * -1, 1, TriState.True, TriState.UseDefault, TriState.True)
                    Dim FontCorners As New Font(Me.Font.FontFamily, 12, FontStyle.Bold)
                    Dim Size_Rect As Size = e.Graphics.MeasureString(StrCorners_Grad, FontCorners).ToSize
                    Size_Rect.Width += 6
                    Size_Rect.Height += 6
                    sf.Alignment = StringAlignment.Center
                    ' The angle box sits 6 pixels inside the top-left corner of the plot, sized to
                    ' the text plus 6 pixels.
                    Dim Corners_Rect As New Rectangle(r.X + 6, r.Y + 6, Size_Rect.Width, Size_Rect.Height)
                    ' The returned path is owned here and disposed after filling.
                    Dim pPath As Drawing2D.GraphicsPath = DrawRoundRect(e.Graphics, Corners_Rect, 4)
                    Using brush As New SolidBrush(Color.FromArgb(150, Color.White))
                        e.Graphics.FillPath(brush, pPath)
                        brush.Color = GetColorTrendLabel(a.Value)
                        e.Graphics.DrawString(StrCorners_Grad, FontCorners, brush, Corners_Rect, sf)
                    End Using
                    FontCorners.Dispose()
                    pPath.Dispose()
                    e.Graphics.ResetClip()

                End Using
            End If

            ' Restores r to the square plot rectangle from before the 4 px inset.
            r.Inflate(4, 4)
        End If

        If mAxisVisible Then
            ' Insets by the pen width so the axis strokes stay inside the plot; with width 2,
            ' (40,0,280,280) becomes (42,2,276,276).
            r.Inflate(-mAxisWidth, -mAxisWidth)

            Using pn As New Pen(mAxisColor, mAxisWidth)
                ' An L shape from the top-left corner down the left side and along the bottom.
                e.Graphics.DrawLines(pn, {r.Location, New Drawing.Point(r.X, r.Bottom), New Drawing.Point(r.Right, r.Bottom)})
            End Using
        End If

        ' The panel is sized to the plot's right and bottom edges plus the bottom label strip,
        ' e.g. 318 x 298 in the example above, and is only set when that size differs.
        If pn_box.Width <> r.Right OrElse pn_box.Height <> r.Bottom + RectValuesSize.Height Then
            pn_box.Size = New Drawing.Size(r.Right, r.Bottom + RectValuesSize.Height)
        End If
    End Sub

    ''' <summary>
    ''' Both overloads return the path built by Functions.DrawRoundRect for the rectangle and corner
    ''' radius; the caller owns and disposes it.
    ''' </summary>
    Public Function DrawRoundRect(ByVal gr As Graphics, ByVal r As RectangleF, ByVal radius As Single) As Drawing2D.GraphicsPath
        Return DrawRoundRect(gr, r.X, r.Y, r.Width, r.Height, radius)
    End Function

    Public Function DrawRoundRect(ByVal gr As Graphics, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal radius As Single) As Drawing2D.GraphicsPath
        Return Functions.DrawRoundRect(New RectangleF(x, y, width, height), radius)
    End Function

    ''' <summary>
    ''' Converts the slope to degrees by multiplying by -180/π directly, without an arctangent, so
    ''' the colour can differ from the shown angle: a = -1 gives 57.3, Green, while the label shows
    ''' 45.0.
    ''' </summary>
    Private Function GetColorTrendLabel(ByVal angle As Double) As Color
        angle = -180 / Math.PI * angle
        Return GetColorFromTrendAngle(angle)
    End Function

    ''' <summary>
    ''' Bands in degrees: below -20 Crimson, from -20 to below -5 OrangeRed, -5 through 5 inclusive
    ''' Gray, above 5 to below 20 LimeGreen, 20 and above Green; e.g. -5 and 5 are both Gray.
    ''' </summary>
    Public Function GetColorFromTrendAngle(ByVal angle As Double) As Color
        Select Case angle
            Case Is < -20 : Return Color.Crimson

            Case Is < -5 : Return Color.OrangeRed

            Case -5 To 5 : Return Color.Gray

            Case Is < 20 : Return Color.LimeGreen

            Case Else : Return Color.Green
        End Select
    End Function

    ''' <summary>
    ''' Multiplies by 180/π without negation and picks MediumPurple for exactly 0, Lime for negative
    ''' and OrangeRed for positive values.
    ''' </summary>
    Private Function GetColorTrend(ByVal angle As Double) As Color
        angle = 180 / Math.PI * angle

        If angle = 0 Then Return Color.MediumPurple
        If angle < 0 Then Return Color.Lime
        Return Color.OrangeRed
    End Function
End Class
End Namespace
