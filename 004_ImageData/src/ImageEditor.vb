' A user control that shows a bitmap at a zoom clamped between 0.3 and 2, lets the user drag the
' view, build a crop shape point by point, and rotate the image by 90 degrees with undo and redo.
' The mouse handlers on the image panel share drag flags and start points: MouseDown sets them,
' MouseMove reads them and MouseUp clears them. Paint reads the same flags to draw the active tool
' as it is being created, selected or moved. Each edit enters a history list through SetAction,
' and Undo and Redo move mActionIndex along that list and report through the Change property.
' RotateImage clones the current picture, so SetImage must run first.
Imports System.ComponentModel
Imports ImageData.EventArguments
Imports System.ComponentModel.Design

Public Class ImageEditor
    '   базовая обертка, доступная определенно всем панелям инструментов(их может и не быть или захочется использовать и другое)
    Private mCaptionTools As New List(Of String) From {
        "Отменить последнее действие",
        "Повторить последнее действие",
        "Обрезать изображение",
        "Повернуть на 90 градусов"
    }

    ''' <summary>
    ''' The enum converts to its integer value and is used as a list index, so a value outside 0 to
    ''' 3 throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetCaptionTool(caption As Enums.ToolsCaption) As String
        Return mCaptionTools(caption)
    End Function

    ''' <summary>
    ''' Side in pixels of the square handles drawn at tool points and of the hit area for grabbing
    ''' them. DrawActiveTool scales it by Zoom, while DrawCreatedTool, the hover test and
    ''' IsClickToBasePoint use it unscaled.
    ''' </summary>
    Const BASE_POINT_WIDTH As Integer = 8

    ''' <summary>
    ''' Working copy that rotate, undo and redo replace and that painting shows; SetImage makes it a
    ''' clone so changes never reach sourcePicture.
    ''' </summary>
    Private mPicture As Bitmap 'нужно знать ссылку на объект изображения, с которым работаем в данный момент
    Private sourcePicture As Bitmap 'оригинальное изображение, с которым запустили редактирование, чтобы можно было восстановленить его


    Private _offset As Point = Point.Empty 'обязательная переменная, когда объекты, размещаемые в рабочем пространстве чем-то перемещаются
    Private mElements As New List(Of Object)


    ''' <summary>
    ''' Происходит при сохранении изменений в пользовательском контроле
    ''' </summary>
    Event ChangePicture As EventHandler
    ''' <summary>
    ''' Изменился масштаб
    ''' </summary>
    Event ZoomChange As EventHandler

    ''' <summary>
    ''' Происходит при изменении координат мыши, используется для информации в интерфейсном приложении
    ''' </summary>
    Event MousePositionChange As EventHandler(Of PointArgument)

    ''' <summary>
    ''' Происходит при перемещении изображения холста , относительно окна отображения
    ''' </summary>
    Event ImageMovePositionChange As EventHandler(Of Point2Argument)


    Private _Change As Boolean
    ''' <summary>
    ''' ChangePicture fires only when the flag actually flips, but the undo and redo availability
    ''' events fire on every assignment, so callers assign Change after moving mActionIndex to
    ''' refresh them. For example, with three actions and index 1 both are true; at index 2 redo
    ''' becomes false; at index -1 undo becomes false.
    ''' </summary>
    Public Property Change As Boolean
        Get
            Return _Change
        End Get
        Set(value As Boolean)
            If _Change <> value Then
                _Change = value
                RaiseEvent ChangePicture(Me, New EventArgs)
            End If
            RaiseEvent Undo_Change(Me, New BooleanArguments(mActionList.Count > 0 AndAlso mActionIndex >= 0))
            RaiseEvent Redo_Change(Me, New BooleanArguments(mActionList.Count > 0 AndAlso mActionIndex < mActionList.Count - 1))
        End Set
    End Property

    Private _zoom As Double = 1
    ''' <summary>
    ''' Out-of-range values are clamped rather than rejected: 5 becomes 2 and 0.1 becomes 0.3. The
    ''' panel is then resized and ZoomChange raised.
    ''' </summary>
    Public Property Zoom As Double
        Get
            Return _zoom
        End Get
        Set(value As Double)
            _zoom = Math.Max(0.3, Math.Min(2, value))
            UpdateImageDisplay()
            RaiseEvent ZoomChange(Me, New EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Each notch multiplies or divides by 1.1, so 1 goes to 1.1 or about 0.909. The backing field
    ''' is changed first and then sent through the property for clamping and refresh, so at 2 a step
    ''' up gives 2.2, which is clamped back to 2.
    ''' </summary>
    Private Sub ImageEditor_MouseWheel(sender As Object, e As MouseEventArgs) Handles pn_image.MouseWheel
        If e.Delta > 0 Then
            _zoom *= 1.1
        Else
            _zoom /= 1.1
        End If
        Me.Zoom = _zoom
    End Sub

    ''' <summary>
    ''' History of applied actions, each holding in HistoryImage the picture as it was before that
    ''' action. mActionIndex points at the last applied entry, and -1 means nothing is left to undo.
    ''' </summary>
    Private mActionList As New List(Of Tool)
    ' последнее произведенные действия, состоящие из классов
    Private mActionIndex As Integer = -1
    Private mCurrentActionIndex As Integer = -1
    ''' <summary>
    ''' True while SetTool has selected a tool; when false, a left drag on the image scrolls the
    ''' view instead.
    ''' </summary>
    Private IsTool As Boolean

    ''' <summary>
    ''' Drops the undone actions after the current one, appends the action and makes it the current
    ''' one. Setting Change also refreshes the undo/redo state.
    ''' </summary>
    Private Sub SetAction(tool As Tool)
        ' Cuts off entries that were undone so a new action replaces the redo branch. With five
        ' entries and index 2 it removes the two entries from position 3; with index -1 it empties
        ' the list.
        mActionList.RemoveRange(mActionIndex + 1, mActionList.Count - mActionIndex - 1)
        mActionList.Add(tool)
        mActionIndex = mActionList.Count - 1
        Change = True
    End Sub

    Public ReadOnly Property ActionCount As Integer
        Get
            Return mActionList.Count
        End Get
    End Property

    Public ReadOnly Property CurrentActionIndex As Integer
        Get
            Return mCurrentActionIndex
        End Get
    End Property


    ''' <summary>
    ''' Visible means the splitter's second panel is not collapsed.
    ''' </summary>
    Public Property ShowPropertyGrid As Boolean
        Get
            Return Not sc_base.Panel2Collapsed
        End Get
        Set(value As Boolean)
            sc_base.Panel2Collapsed = Not value
        End Set
    End Property

    Sub New()
        MyBase.New
        InitializeComponent()
        ' Nothing for a Point structure is (0,0), so the image panel starts at the top-left of its
        ' container.
        pn_image.Location = Nothing
    End Sub

    Sub New(picture As Bitmap)
        InitializeComponent()
        pn_image.Location = Nothing
        ' The bitmap is cloned by SetImage, so it must not be Nothing.
        Call SetImage(picture)
    End Sub

    ''' <summary>
    ''' Zoom is applied by sizing the panel to the scaled image, with the result rounded: an 800×600
    ''' picture at 1.5 gives a 1200×900 panel. Paint then stretches the bitmap to fill that panel.
    ''' </summary>
    Private Sub UpdateImageDisplay()
        If mPicture Is Nothing Then
            pn_image.Visible = False
            pn_image.Size = Nothing
        Else
            pn_image.Size = New Size(mPicture.Width * Zoom, mPicture.Height * Zoom)
            pn_image.Visible = True
            pn_image.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Draws the picture stretched to the panel size, then overlays the active tool. While the tool
    ''' is being created it draws a rubber band to the cursor; otherwise it draws the filled shape
    ''' with handles, and during a move it adds a dashed copy shifted by the drag delta.
    ''' </summary>
    Private Sub pn_image_Paint(sender As Object, e As PaintEventArgs) Handles pn_image.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

        If mPicture Is Nothing Then Exit Sub
        Dim rect As Rectangle = New Rectangle(New Point, pn_image.Size)
        e.Graphics.DrawImage(mPicture, rect)
        For i As Integer = 0 To mCurrentActionIndex
            MsgBox("прорисовываем текущие изменения")
        Next

        If IsTool AndAlso Not mActiveTool Is Nothing Then
            If mActiveTool.IsCreate Then
                ' Paint has no mouse arguments, so the screen-coordinate cursor position is
                ' converted to panel coordinates for the rubber band.
                DrawCreatedTool(e.Graphics, mActiveTool, pn_image.PointToClient(Control.MousePosition))
            Else
                DrawActiveTool(e.Graphics, mActiveTool)
            End If
            If tool_Move = True Then
                If tool_Edit Then
                    Stop
                Else
                    DrawActiveToolMove(e.Graphics, mActiveTool, tool_Move_Delta)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tool points are in image coordinates, so each point is shifted by the delta and then scaled.
    ''' The delta is the start point minus the current point, so dragging 10 image pixels right
    ''' gives delta.X = -10. A point at (50,20) with zoom 2 then draws at (120,40).
    ''' </summary>
    Private Sub DrawActiveToolMove(gr As Graphics, tool As Tool, delta As Point)
        Select Case tool.ToolType
            Case Enums.ToolType.line, Enums.ToolType.rectangle, Enums.ToolType.ellipse, Enums.ToolType.polygon
            Case Else
                Exit Sub
        End Select

        Dim arrPoint(tool.Points.Count - 1) As Point
        For i As Integer = 0 To arrPoint.Count - 1
            arrPoint(i) = New Point(CInt((tool.Points(i).X - delta.X) * Zoom), CInt((tool.Points(i).Y - delta.Y) * Zoom))
        Next

        If tool.ToolType = Enums.ToolType.rectangle OrElse tool.ToolType = Enums.ToolType.polygon Then
            ' A VB array bound is its last index, so this adds one slot, which takes the first
            ' point and closes the outline.
            ReDim Preserve arrPoint(arrPoint.Count)
            arrPoint(arrPoint.Count - 1) = arrPoint(0)
        End If

        ' Draws twice, first with a wide translucent white pen and then with a pen narrowed by
        ' 2*Zoom in the border colour, so the outline has a halo on any background. A border of 3
        ' at zoom 1 gives 5 and then 3.
        Using DrawPen As New Pen(Color.FromArgb(180, Color.White), (tool.BorderWidth + 2) * Zoom)
            DrawPen.Alignment = Drawing2D.PenAlignment.Center
            DrawPen.EndCap = Drawing2D.LineCap.Round
            DrawPen.StartCap = Drawing2D.LineCap.Round
            DrawPen.LineJoin = Drawing2D.LineJoin.Round

            gr.DrawLines(DrawPen, arrPoint)

            DrawPen.Width -= 2 * Zoom
            DrawPen.DashStyle = Drawing2D.DashStyle.Dash
            DrawPen.Color = tool.BorderColor

            gr.DrawLines(DrawPen, arrPoint)

        End Using

    End Sub

    ''' <summary>
    ''' Only rectangles and polygons are drawn. The points are scaled into a closed path that is
    ''' filled with BackColor and outlined with the same two-pen halo, and then a handle is drawn on
    ''' every point.
    ''' </summary>
    Private Sub DrawActiveTool(gr As Graphics, tool As Tool)
        Select Case tool.ToolType
            Case Enums.ToolType.rectangle, Enums.ToolType.polygon
            Case Else
                Exit Sub
        End Select

        If tool.Points.Count = 0 Then Exit Sub

        'рисуем основу инструмента
        Using br As New SolidBrush(tool.BackColor)
            'создаем массив точек из существующего
            Dim arrPoint(tool.Points.Count - 1) As Point
            For i As Integer = 0 To arrPoint.Count - 1
                arrPoint(i) = New Point(tool.Points(i).X * Zoom, tool.Points(i).Y * Zoom)
            Next

            'линия для рисования получается тогда,когда у выбранного инструмента только две точки, для остальных инструментов не работает
            Using path As New Drawing2D.GraphicsPath
                path.AddPolygon(arrPoint)
                gr.FillPath(br, path)
                Using DrawPen As New Pen(Color.FromArgb(180, Color.White), (tool.BorderWidth + 2) * Zoom)
                    DrawPen.LineJoin = Drawing2D.LineJoin.Round
                    DrawPen.Alignment = Drawing2D.PenAlignment.Center
                    gr.DrawPath(DrawPen, path)
                    DrawPen.Width -= 2 * Zoom
                    DrawPen.Color = tool.BorderColor
                    gr.DrawPath(DrawPen, path)

                End Using
            End Using


            br.Color = Color.FromArgb(180, Color.White)
            For Each pointRect As Point In arrPoint
                ' Each handle is BASE_POINT_WIDTH*Zoom wide, shifted up and left by 3*Zoom, and
                ' built in layers, each inset by Zoom. The point equal to SelectedPoint gets a
                ' green centre; every other point gets a red ring around an orange centre.
                Dim rec = New Rectangle(pointRect.X, pointRect.Y, BASE_POINT_WIDTH * Zoom, BASE_POINT_WIDTH * Zoom)
                rec.Offset(-3 * Zoom, -3 * Zoom)
                gr.FillRectangle(br, rec)
                If tool.SelectedPoint IsNot Nothing AndAlso CType(tool.SelectedPoint, Point) = pointRect Then
                    br.Color = Color.FromArgb(30, 173, 143)
                    rec.Inflate(-1 * Zoom, -1 * Zoom)
                    gr.FillRectangle(br, rec)
                Else
                    br.Color = Color.FromArgb(237, 85, 100)
                    rec.Inflate(-1 * Zoom, -1 * Zoom)
                    gr.FillRectangle(br, rec)
                    br.Color = Color.FromArgb(235, 181, 80)
                    rec.Inflate(-1 * Zoom, -1 * Zoom)
                    gr.FillRectangle(br, rec)
                End If
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Rubber band for a rectangle under construction, drawn with a fixed 3-pixel white pen and
    ''' then a 1-pixel dashed red pen, so it does not scale with zoom. The handle loop reads
    ''' mActiveTool rather than the parameter; Paint passes that same object.
    ''' </summary>
    Private Sub DrawCreatedTool(gr As Graphics, tool As Tool, position As Point)
        Using DrawPen As New Pen(Color.FromArgb(180, Color.White), 3)
            DrawPen.Alignment = Drawing2D.PenAlignment.Center
            Select Case tool.ToolType
                Case Enums.ToolType.rectangle
                    If tool.Points.Count > 0 AndAlso tool.Points.Count <= 2 Then
                        Dim rect As Rectangle = Nothing
                        If tool.Points.Count = 1 Then
                            ' Min and Abs normalise the corner, so dragging up-left still gives a
                            ' positive size. At zoom 1, a first point of (100,80) and a cursor at
                            ' (40,120) give the rectangle (40,80,60,40).
                            rect = New Rectangle(Math.Min(tool.Points(0).X * Zoom, position.X), Math.Min(tool.Points(0).Y * Zoom, position.Y), Math.Abs(tool.Points(0).X * Zoom - position.X), Math.Abs(tool.Points(0).Y * Zoom - position.Y))
                        ElseIf tool.Points.Count = 2 Then
                            rect = New Rectangle(Math.Min(tool.Points(0).X * Zoom, tool.Points(1).X * Zoom), Math.Min(tool.Points(0).Y * Zoom, tool.Points(1).Y * Zoom), Math.Abs(tool.Points(0).X * Zoom - tool.Points(1).X * Zoom), Math.Abs(tool.Points(0).Y * Zoom - tool.Points(1).Y * Zoom))
                        End If
                        gr.DrawRectangle(DrawPen, rect)
                        DrawPen.Color = Color.FromArgb(237, 85, 100)
                        DrawPen.DashStyle = Drawing2D.DashStyle.Dash
                        DrawPen.Width -= 2
                        gr.DrawRectangle(DrawPen, rect)
                    ElseIf tool.Points.Count = 4 Then
                        Dim arrPoint(3) As Point
                        For i As Integer = 0 To 4 - 1
                            arrPoint(i) = New Point(tool.Points(i).X * Zoom, tool.Points(i).Y * Zoom)
                        Next


                        gr.DrawLines(DrawPen, arrPoint)

                        DrawPen.Color = Color.FromArgb(237, 85, 100)
                        DrawPen.DashStyle = Drawing2D.DashStyle.Dash
                        DrawPen.Width -= 2

                        gr.DrawLines(DrawPen, arrPoint)

                    End If
            End Select

        End Using

        Using br As New SolidBrush(Color.FromArgb(180, Color.White))
            For Each pointBase As Point In mActiveTool.Points
                Dim rectBase = New Rectangle(pointBase.X * Zoom, pointBase.Y * Zoom, BASE_POINT_WIDTH, BASE_POINT_WIDTH)

                rectBase.Offset(-3, -3)
                gr.FillRectangle(br, rectBase)
                br.Color = Color.FromArgb(237, 85, 100)
                rectBase.Inflate(-1, -1)
                gr.FillRectangle(br, rectBase)
                br.Color = Color.FromArgb(235, 181, 80)
                rectBase.Inflate(-1, -1)
                gr.FillRectangle(br, rectBase)
            Next

        End Using
    End Sub


    Private Sub pn_image_MouseMove(sender As Object, e As MouseEventArgs) Handles pn_image.MouseMove
        ' The cursor position is divided by Zoom and rounded to get image coordinates. At zoom 2,
        ' the pixel (101,40) reports (50,20) (51 would round to 50 by banker's rounding).
        Dim position As New Point(CInt(e.X / Zoom), CInt(e.Y / Zoom))
        RaiseEvent MousePositionChange(Me, New PointArgument(position))
        'перемещаем  холст при зажатом крестике мыши и отсутствии активного инструмента
        If e.Button = MouseButtons.Left AndAlso Me.IsTool = False AndAlso mouse_Down = True Then
            If pn_image.Cursor <> Cursors.SizeAll Then
                pn_image.Cursor = Cursors.SizeAll
            End If
            RaiseEvent ImageMovePositionChange(Me, New Point2Argument(mouse_StartDisplay, Control.MousePosition))
        ElseIf e.Button = MouseButtons.Left AndAlso mouse_Down AndAlso mActiveTool IsNot Nothing AndAlso mActiveTool.IsCreate = False AndAlso tool_Move Then
            If pn_image.Cursor <> Cursors.SizeAll Then
                pn_image.Cursor = Cursors.SizeAll
            End If
            ' The shape itself does not move until MouseUp; until then only the delta changes and
            ' Paint draws a shifted preview.
            tool_Move_Delta = mouse_StartZoom - position
            pn_image.Invalidate()
        ElseIf e.Button = MouseButtons.Left AndAlso mouse_Down AndAlso Not mActiveTool Is Nothing AndAlso Not mActiveTool.IsCreate AndAlso Not tool_Move AndAlso Not tool_Edit Then
            If pn_image.Cursor <> Cursors.SizeAll Then
                pn_image.Cursor = Cursors.SizeAll
            End If
            RaiseEvent ImageMovePositionChange(Me, New Point2Argument(mouse_StartDisplay, Control.MousePosition))
        ElseIf IsTool AndAlso Not mActiveTool Is Nothing AndAlso mActiveTool.IsCreate = True Then
            pn_image.Invalidate()
        ElseIf IsTool AndAlso mActiveTool IsNot Nothing AndAlso Not mActiveTool.IsCreate AndAlso Not mActiveTool.IsEdit AndAlso Not tool_Move Then
            If pn_image.Cursor <> Cursors.SizeAll Then
                Dim isCursor = False
                For Each toolPoint As Point In mActiveTool.Points
                    ' The hit square is centred on the scaled point: a point (30,40) at zoom 2
                    ' gives the square from (56,76), 8 pixels wide.
                    Dim rectPoint = New Rectangle(New Point(toolPoint.X * Zoom, toolPoint.Y * Zoom), New Size(BASE_POINT_WIDTH, BASE_POINT_WIDTH))
                    rectPoint.Offset(-BASE_POINT_WIDTH / 2, -BASE_POINT_WIDTH / 2)
                    If rectPoint.Contains(e.Location) Then
                        isCursor = True
                        Exit For
                    End If
                Next

                If isCursor Then
                    pn_image.Cursor = Cursors.SizeAll
                Else
                    pn_image.Cursor = Cursors.Default
                End If
            End If

        ElseIf pn_image.Cursor <> Cursors.Default Then
            pn_image.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' The wheel goes to the focused control, so the image takes the focus under the mouse and
    ''' the wheel zooms it.
    ''' </summary>
    Private Sub pn_image_MouseEnter(sender As Object, e As EventArgs) Handles pn_image.MouseEnter
        ' The wheel goes to the focused control, so focusing here lets MouseWheel zoom the image
        ' without a click.
        pn_image.Focus()
    End Sub

    Private Sub pn_image_MouseLeave(sender As Object, e As EventArgs) Handles pn_image.MouseLeave
        ' Reports (0,0) so the host's position display is reset when the cursor leaves the image.
        RaiseEvent MousePositionChange(Me, New PointArgument(New Point))
    End Sub

    ''' <summary>
    ''' True from a left press on the panel until the matching release; the drag branches of
    ''' MouseMove require it.
    ''' </summary>
    Private mouse_Down As Boolean ','анное состояние запоминается при первом клике на левую кнопку
    ''' <summary>
    ''' Set by the first scroll-drag event after a press so the scroll start values are captured
    ''' once per drag; cleared on release.
    ''' </summary>
    Private start_Move As Boolean
    ''' <summary>
    ''' The grabbed tool's position is only changed on release, using the delta from its last
    ''' MouseMove.
    ''' </summary>
    Private tool_Move As Boolean 'состояние, когда добавлено минимальное количество точке для инструмента , но при этом пользователь кликнул на нээту точку, и может перетаскивать ее
    Private tool_Edit As Boolean
    ''' <summary>
    ''' The press point is kept in three spaces: panel pixels here, image coordinates in
    ''' mouse_StartZoom, and screen coordinates in mouse_StartDisplay for scrolling, which must not
    ''' depend on the panel moving under the cursor.
    ''' </summary>
    Private mouse_Start As Point 'точка начала нового действия
    Private mouse_StartZoom As Point
    Private mouse_StartDisplay As Point 'реальная точка курсора при нажатой кнопки,потом идет рассчет
    Private tool_Move_Delta As Point 'вспомогательная переменная, показывающая расстояние, на которое переместили элемент за раз, с учетом масштаба
    Private start_hScrollValue As Integer
    Private start_vScrollValue As Integer
    ''' <summary>
    ''' Only the left button counts. While a tool is being created, each press adds a point in image
    ''' coordinates, and AddPoint reports whether it was taken. Once the tool leaves creation mode
    ''' the repaint switches from rubber band to filled shape. A press inside a finished tool
    ''' selects the handle under the cursor, if any, and starts a move.
    ''' </summary>
    Private Sub pn_image_MouseDown(sender As Object, e As MouseEventArgs) Handles pn_image.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        mouse_Down = True
        mouse_Start = e.Location
        mouse_StartZoom = New Point(CInt(e.X / Zoom), CInt(e.Y / Zoom))
        mouse_StartDisplay = Control.MousePosition
        If Not mActiveTool Is Nothing AndAlso mActiveTool.IsCreate = True Then
            If mActiveTool.AddPoint(New Point(CInt(e.X / Zoom), CInt(e.Y / Zoom))) Then
                pn_image.Invalidate()
            End If

            If mActiveTool.IsCreate = False Then
                pn_image.Invalidate()
            End If

        ElseIf Not mActiveTool Is Nothing AndAlso tool_Edit Then
            Stop
        ElseIf Not mActiveTool Is Nothing AndAlso Not mActiveTool.IsEdit AndAlso mActiveTool.Contains(mouse_StartZoom) Then
            mActiveTool.SelectedPoint = IsClickToBasePoint(mActiveTool.Points, e.Location)
            tool_Edit = mActiveTool.IsEdit
            tool_Move = True
            pn_image.Invalidate()

        End If
    End Sub

    ''' <summary>
    ''' Returns the first point whose handle square, centred on its scaled position, contains the
    ''' panel location; a point (10,10) at zoom 2 covers (16,16) to (24,24). The result is boxed as
    ''' Object because a Point cannot be Nothing, which leaves Nothing free for a miss.
    ''' </summary>
    Private Function IsClickToBasePoint(points As List(Of Point), location As Point) As Object
        For Each pointBase As Point In points
            If New Rectangle(pointBase.X * Zoom - BASE_POINT_WIDTH / 2, pointBase.Y * Zoom - BASE_POINT_WIDTH / 2, BASE_POINT_WIDTH, BASE_POINT_WIDTH).Contains(location) Then
                Return pointBase
            End If
        Next
        Return Nothing
    End Function

    Private Sub pn_image_MouseUp(sender As Object, e As MouseEventArgs) Handles pn_image.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        mouse_Down = False
        start_Move = False
        If tool_Move = True Then

            tool_Move = False
            ' Applies the accumulated delta to the tool's points; the delta is the start minus the
            ' current position in image coordinates.
            mActiveTool.OffSet(New Point(tool_Move_Delta.X, tool_Move_Delta.Y))
            pn_image.Invalidate()


        End If
    End Sub

    ''' <summary>
    ''' The control handles its own event, so the host is told about the drag and the view scrolls
    ''' as well. The offset is the start screen point minus the current one, so dragging left 30
    ''' pixels from a scroll value of 100 gives 130, clamped to 0 through Maximum.
    ''' </summary>
    Private Sub ImageEditor_ImageMovePositionChange(sender As Object, e As Point2Argument) Handles Me.ImageMovePositionChange
        If start_Move = False Then
            start_Move = True
            start_hScrollValue = pn_base.HorizontalScroll.Value
            start_vScrollValue = pn_base.VerticalScroll.Value
        End If
        Dim Pos = e.point1 - e.point2
        pn_base.HorizontalScroll.Value = Math.Max(0, Math.Min(start_hScrollValue + Pos.X, pn_base.HorizontalScroll.Maximum))
        pn_base.VerticalScroll.Value = Math.Max(0, Math.Min(start_vScrollValue + Pos.Y, pn_base.VerticalScroll.Maximum))
    End Sub

    ''' <summary>
    ''' WithEvents lets ToolChange repaint the panel. Assigning a new tool detaches the handler from
    ''' the previous one.
    ''' </summary>
    Private WithEvents mActiveTool As Tool

    Private Sub mActiveTool_ToolChange(sender As Object, e As EventArgs) Handles mActiveTool.ToolChange
        pn_image.Invalidate()
    End Sub

    ''' <summary>
    ''' присваиваем null выбранный инструмент
    ''' </summary>
    Public Sub ClearCurrentTool()
        ' Raises the finish event while the tool is still set, then disables the property grid and
        ' resets the cursor.
        RaiseEvent ToolsActiveFinish(Me, New EventArgs)
        mActiveTool = Nothing
        Me.IsTool = False
        mProperty.Enabled = False
        pn_image.Cursor = Cursors.Default
        pn_image.Invalidate()
    End Sub



    ''' <summary>
    ''' Only crop is handled. Each call raises the finish event, then the start event with the
    ''' caption's integer value. The new tool copies colours, width, font and transparency from the
    ''' previous tool so the styling carries over; any other caption shows a message and keeps the
    ''' current tool.
    ''' </summary>
    Public Sub SetTool(toolCaption As Enums.ToolsCaption)
        RaiseEvent ToolsActiveFinish(Me, New EventArgs)
        Select Case toolCaption
            Case Enums.ToolsCaption.crop
                RaiseEvent ToolsActiveStart(Me, New IntegerArgument(Enums.ToolsCaption.crop))
                Dim tool = New Tool(Enums.ToolsCaption.crop)
                If Not mActiveTool Is Nothing Then
                    With mActiveTool
                        tool.BackColor = .BackColor
                        tool.BorderColor = .BorderColor
                        tool.BorderWidth = .BorderWidth
                        tool.FontColor = .FontColor
                        tool.FontSize = .FontSize
                        tool.Transparent = .Transparent
                    End With
                End If
                mActiveTool = tool
                mProperty.SelectedObject = mActiveTool
                mProperty.Enabled = True
                Me.IsTool = True
                pn_image.Cursor = Cursors.Cross
                pn_image.Invalidate()
            Case Else
                MsgBox("Не обработанный тип инструмента", MsgBoxStyle.Exclamation)
        End Select
    End Sub

    ''' <summary>
    ''' Событие вызывается при присетании дочерних элементом , в данном случае propertyGrid
    ''' </summary>
    Public Event ToolsActiveStart As EventHandler(Of IntegerArgument)
    ''' <summary>
    ''' Событие вызывается только при потере фокуса самого контрола , но не для дочерних элементов. Так происходит из-за особенности элемента
    ''' </summary>
    Public Event ToolsActiveFinish As EventHandler
    Public Event ToolsActionChange As EventHandler
    Public Event LoadImage_finish As EventHandler
    Public Event Undo_Change As EventHandler(Of BooleanArguments)
    Public Event Redo_Change As EventHandler(Of BooleanArguments)

    Public Sub Undo()
        If mActionIndex > -1 Then
            Dim tool = mActionList(mActionIndex)
            ' HistoryImage is the picture before this action, and it is cloned so the stored copy
            ' stays intact for Redo. Stepping from index 0 to -1 sets Change to False.
            mPicture = tool.HistoryImage.Clone
            mActionIndex -= 1
        End If
        Change = mActionIndex > -1
        UpdateImageDisplay()
    End Sub

    ''' <summary>
    ''' Replays the next action from the image saved before it: a rotate is recomputed from
    ''' HistoryImage rather than stored as a result. Any other caption throws ArgumentException.
    ''' </summary>
    Public Sub Redo()
        If mActionIndex < mActionList.Count - 1 Then
            mActionIndex += 1
            Dim tool = mActionList(mActionIndex)
            Select Case tool.ToolCaption
                Case Enums.ToolsCaption.rotate
                    mPicture = GetRotateImage(tool.HistoryImage)
                Case Else
                    Throw New ArgumentException("Неизвестный тип инструмента")
            End Select
            Change = mActionIndex > -1
            UpdateImageDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Drops the active tool, saves a copy of the current image as history, rotates, and records
    ''' the action, which also cuts off any redo entries.
    ''' </summary>
    Public Sub RotateImage()
        mActiveTool = Nothing
        mProperty.SelectedObject = Nothing
        Me.IsTool = False
        pn_image.Cursor = Cursors.Default

        Dim tool As New Tool(Enums.ToolsCaption.rotate)
        tool.HistoryImage = mPicture.Clone
        mPicture = GetRotateImage(mPicture)
        SetAction(tool)
        UpdateImageDisplay()
    End Sub

    ''' <summary>
    ''' The result has the width and height swapped. The source is drawn centred in the result and
    ''' then turned 90 degrees clockwise about the centre. For a 400×300 source the result is
    ''' 300×400, the source is drawn at (-50,50), and the rotation about (150,200) makes it fill the
    ''' result exactly.
    ''' </summary>
    Private Function GetRotateImage(picture As Bitmap) As Bitmap
        Dim resultBMP = New Bitmap(picture.Height, picture.Width, Imaging.PixelFormat.Format32bppPArgb)
        Using gr As Graphics = Graphics.FromImage(resultBMP)
            Using mat As New Drawing2D.Matrix
                mat.RotateAt(90, New PointF(resultBMP.Width / 2, resultBMP.Height / 2))
                gr.Transform = mat
                gr.DrawImage(picture, New PointF((resultBMP.Width - picture.Width) / 2, (resultBMP.Height - picture.Height) / 2))

            End Using
        End Using
            Return resultBMP
    End Function

    ''' <summary>
    ''' Returning the current location stops the container from scrolling to the focused child,
    ''' which would otherwise jump whenever MouseEnter focuses the image panel.
    ''' </summary>
    Protected Overrides Function ScrollToControl(activeControl As Control) As Point
        Return DisplayRectangle.Location
    End Function


    Protected Overrides Sub WndProc(ByRef m As Message)
        If (m.Msg >= &H200 AndAlso m.Msg <= &H209) AndAlso Not DesignMode Then
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Returns the working bitmap itself rather than a copy, so any change the caller makes shows
    ''' on the next repaint.
    ''' </summary>
    Public Function GetImage() As Bitmap
        Return mPicture
    End Function

    Public Sub SetImage(picture As Bitmap)
        ' The history is cleared before Change is set to False, so the undo and redo events then
        ' report nothing available. The given bitmap is kept as the source and the control works
        ' on a clone. LoadImage_finish fires after the panel has been sized.
        mElements.Clear()
        ' The history belongs to the previous image.
        mActionList.Clear()
        mActionIndex = -1
        Change = False
        sourcePicture = picture
        mPicture = picture.Clone
        UpdateImageDisplay() 'обновляем интерфейс
        RaiseEvent LoadImage_finish(Me, New EventArgs)
    End Sub


End Class
