' Extends DataGridView to draw its own column headers, selected-cell backgrounds, optional row
' numbers, an outer window frame that depends on focus, and an outline for a drop-target row.
' Colors come from the grid's own properties when they are set and otherwise from the palette that
' RgManager supplies. OnCellPainting sends header cells to PaintHeader and data cells through
' background, selection and content painting, then marks every cell handled. WndProc draws the
' frame after each WM_PAINT and raises HScrollPositionChange. The mouse overrides record a drag
' box on a press over a selected cell and start a drag of SelectedCells once the pointer leaves
' that box.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Toolkit
<ToolboxBitmap(GetType(RgDataGridView), "EvdeFen.RgDataGridView.bmp")>
Public Class RgDataGridView
    Inherits DataGridView

    ''' <summary>
    ''' Raised from WndProc, not on scrolling itself: it fires only when a WM_PAINT finds a
    ''' HorizontalScrollingOffset different from the last one recorded.
    ''' </summary>
    Public Event HScrollPositionChange(sender As Object, e As HScrollPositionEventArgm)

    Private Const WM_CTLCOLORSCROLLBAR As Integer = 311
    Private Const WM_HSCROLL As Integer = 276
    Private Const WM_VSCROLL As Integer = 277
    Private Const WM_SIZE As Integer = 5
    Private Const WM_PAINT As Integer = 15

    ''' <summary>
    ''' Empty colors act as "not set". Each getter then falls back to the RgManager palette for the
    ''' current _style, so clearing a color to Color.Empty restores the palette value.
    ''' </summary>
    Private _style As Enums.Style = Enums.Style.Base
    Private _backColor As Color = Color.Empty
    Private _headerBackColor As Color = Color.Empty
    Private _headerBorderColor As Color = Color.Empty
    Private _headerContentColor As Color = Color.Empty
    Private _headerAlignment As StringAlignment = StringAlignment.Near
    Private _headerLineAlignment As StringAlignment = StringAlignment.Center
    ''' <summary>
    ''' Used for both the column header text and the row numbers in the row header.
    ''' </summary>
    Private _font As Font = New Font("Segoe UI", 10)
    Private _showNumberRow As Boolean = False
    ''' <summary>
    ''' The last horizontal offset reported. It starts at 0, so a first paint at offset 0 raises no
    ''' event.
    ''' </summary>
    Private scrollPosition As Integer
    Private oldWidthValue As Integer
    Private _borderColor As Color = Color.LightGray
    Private _focusedBorderColor As Color = Color.Orange
    Private _selectedColor As Color = Color.Empty

    ''' <summary>
    ''' Double buffering is enabled here, and CreateParams also asks for a composited window, to
    ''' limit flicker from the custom painting.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        DoubleBuffered = True

        ' Rows built from the row template get this header cell type.
        RowTemplate.HeaderCell = New DataGridViewRowHeaderCellEx()
        DefaultCellStyle.ForeColor = Color.Black
        DefaultCellStyle.SelectionForeColor = RgManager.GetForeSelectedColor()

        ' The subscription on RgManager holds a reference to this grid until the Disposed handler
        ' below removes it, so these two lines must stay paired.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange

    End Sub

    Private Sub RgDataGridView_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
    End Sub

    <Category("RG")>
    Public Property RG_SelectedColor As Color
        Get
            Return _selectedColor
        End Get
        Set(value As Color)

            ' Only the selected cells are invalidated because only they are painted with this
            ' color, through PainSelectedBackground.
            If _selectedColor <> value Then
                _selectedColor = value
                For Each cell In SelectedCells
                    InvalidateCell(cell)
                Next
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property FocusedBorderColor As Color
        Get
            Return _focusedBorderColor
        End Get
        Set(value As Color)
            If _focusedBorderColor <> value Then
                _focusedBorderColor = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(value As Color)
            If _borderColor <> value Then
                _borderColor = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property RG_HeaderFont As Font
        Get
            Return _font
        End Get
        Set(value As Font)
            ' Unlike the other setters, this one repaints on every assignment, even when the same
            ' font is set again.
            _font = value
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Style As Enums.Style
        Get
            Return _style
        End Get
        Set(value As Enums.Style)
            If _style <> value Then
                _style = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_BackColor As Color
        Get
            Return _backColor
        End Get
        Set(value As Color)
            If _backColor <> value Then
                _backColor = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_HeaderBackColor As Color
        Get
            Return _headerBackColor
        End Get
        Set(value As Color)
            If _headerBackColor <> value Then
                _headerBackColor = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_HeaderBorderColor As Color
        Get
            Return _headerBorderColor
        End Get
        Set(value As Color)
            If _headerBorderColor <> value Then
                _headerBorderColor = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_HeaderContentColor As Color
        Get
            Return _headerContentColor
        End Get
        Set(value As Color)
            If _headerContentColor <> value Then
                _headerContentColor = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_HeaderAlignment As StringAlignment
        Get
            Return _headerAlignment
        End Get
        Set(value As StringAlignment)
            If _headerAlignment <> value Then
                _headerAlignment = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_HeaderLineAlignment As StringAlignment
        Get
            Return _headerLineAlignment
        End Get
        Set(value As StringAlignment)
            If _headerLineAlignment <> value Then
                _headerLineAlignment = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_ShowRowNumber As Boolean
        Get
            Return _showNumberRow
        End Get
        Set(value As Boolean)
            If _showNumberRow <> value Then
                _showNumberRow = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This flag only controls whether OnMouseMove calls DoDragDrop. OnMouseDown still records a
    ''' drag box, and skips base handling, for a press on a selected cell even when the flag is
    ''' False.
    ''' </summary>
    Private _SupportDrag As Boolean = True
    'Указывает можно ли перетаскивать выбранные ячейки
    <Category("RG"), Description("Указывает можно ли перетаскивать выбранные ячейки")>
    Public Property SupportDrag() As Boolean
        Get
            Return _SupportDrag
        End Get
        Set(value As Boolean)
            _SupportDrag = value
        End Set
    End Property

    ''' <summary>
    ''' This is the pen color for the outline that OnPaint draws around the row at
    ''' currentInputDropIndex.
    ''' </summary>
    Private _DropInputColor As Color = Color.FromArgb(30, 173, 143)

    'Цвет при наведении вставляемого элемента
    <Category("RD"), Description("Цвет при наведении вставляемого элемента")>
    Public Property DropInputColor() As Color
        Get
            Return _DropInputColor
        End Get
        Set(value As Color)
            _DropInputColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' A value of -1 means there is no drop target. OnPaint draws only when 0 &lt;= index &lt;
    ''' Rows.Count, so a stale index beyond the row count is ignored.
    ''' </summary>
    Private currentInputDropIndex As Integer = -1

    <Browsable(False)>
    Public ReadOnly Property GetDropInputIndex As Integer
        Get
            Return currentInputDropIndex
        End Get
    End Property

    Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
        Invalidate()
    End Sub

    ''' <summary>
    ''' The state argument matters only when no explicit header color is set. Header painting passes
    ''' State.Pressed.
    ''' </summary>
    Public Function GetHeaderBackColor(ByVal state As Enums.State) As Color
        If Not _headerBackColor.IsEmpty Then
            Return _headerBackColor
        Else
            Return RgManager.GetBasePalette().DataGridViewPalette.GetBackColor(_style, state)
        End If
    End Function

    Public Function GetBorderColor(ByVal state As Enums.State) As Color
        If Not _headerBorderColor.IsEmpty Then
            Return _headerBorderColor
        Else
            Return RgManager.GetBasePalette().DataGridViewPalette.GetBorderColor(_style, state)
        End If
    End Function

    ''' <summary>
    ''' The cell is filled first, then the borders and text are drawn on top. Left edges are drawn
    ''' only where no neighbour on the left already draws its right edge, so lines are not doubled.
    ''' </summary>
    Private Sub PaintHeader(e As DataGridViewCellPaintingEventArgs)
        Using brush As New SolidBrush(GetHeaderBackColor(Enums.State.Pressed))
            e.Graphics.FillRectangle(brush, e.CellBounds)
        End Using
        Using p As New Pen(New SolidBrush(GetBorderColor(Enums.State.Pressed)))
            ' The last column's right edge takes the Normal border color, which sets it apart from
            ' the Pressed color used between headers.
            If e.ColumnIndex = Me.Columns.Count - 1 Then
                p.Color = GetBorderColor(Enums.State.Normal)
            End If
            e.Graphics.DrawLine(p, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Right - 1, e.CellBounds.Y)
            e.Graphics.DrawLine(p, e.CellBounds.Right - 1, e.CellBounds.Y, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
            ' Column index -1 is the top-left corner cell. Column 0 needs its own left edge only
            ' when no row header stands to its left.
            If e.ColumnIndex < 0 OrElse (e.ColumnIndex = 0 AndAlso Not RowHeadersVisible) Then
                e.Graphics.DrawLine(p, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.X, e.CellBounds.Bottom - 1)
            End If
            ' The bottom line stays Pressed-colored under the corner cell and becomes Normal under
            ' the column headers.
            If e.ColumnIndex = -1 Then
                p.Color = GetBorderColor(Enums.State.Pressed)
            Else
                p.Color = GetBorderColor(Enums.State.Normal)
            End If
            e.Graphics.DrawLine(p, e.CellBounds.X, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
        End Using

        If e.ColumnIndex >= 0 Then
            ' The text box is 8 px narrower than the cell, which leaves room for the sort glyph at
            ' Right - 12. For example, a 100×24 cell gives a 92×23 text box.
            Dim stringBounds As New Rectangle(e.CellBounds.Location, New Size(e.CellBounds.Width - 8, e.CellBounds.Height - 1))
            Dim displayStr = Functions.GetSrtingFromRect(e.Graphics, Me.Columns(e.ColumnIndex).HeaderText, stringBounds, _font)
            Dim sf As StringFormat = GetHeaderStringFormat()
            ' The hint is saved and restored so that other painting on the same Graphics keeps its
            ' own rendering mode.
            Dim rendering As Drawing.Text.TextRenderingHint = e.Graphics.TextRenderingHint
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            Using foreBrush As New SolidBrush(GetHeaderForeColor())
                e.Graphics.DrawString(displayStr, _font, foreBrush, stringBounds, sf)
            End Using
            e.Graphics.TextRenderingHint = rendering
            PaintSortedButton(e)
        End If
    End Sub

    Friend Sub PaintSortedButton(e As DataGridViewCellPaintingEventArgs)
        If e.ColumnIndex >= 0 AndAlso e.RowIndex = -1 Then
            If Me.SortedColumn IsNot Nothing AndAlso Me.SortedColumn.Index = e.ColumnIndex Then
                ' The "/" operator gives a Double, which VB rounds to Integer (halves to even).
                ' For a height of 25: 24/2 - 5 = 7, giving a 10×10 box at Y + 7 that Inflate(-1,
                ' -1) shrinks to 8×8 at Y + 8.
                Dim buttonRect As New Rectangle(e.CellBounds.Right - 12, e.CellBounds.Y + ((e.CellBounds.Height - 1) / 2 - 5), 10, 10)
                buttonRect.Inflate(-1, -1)

                ' A sorted column with SortOrder None draws no glyph.
                If Me.SortOrder = Windows.Forms.SortOrder.None Then
                    Return
                End If

                Dim path As GraphicsPath
                ' Descending uses the Position.Bottom triangle, and any other order uses
                ' Position.Top.
                If Me.SortOrder = Windows.Forms.SortOrder.Descending Then
                    path = Functions.GetTrianglePath(buttonRect, Enums.Position.Bottom)
                Else
                    path = Functions.GetTrianglePath(buttonRect, Enums.Position.Top)
                End If

                If path IsNot Nothing Then
                    Using brush As Brush = New SolidBrush(Color.Gray)
                        e.Graphics.FillPath(brush, path)
                    End Using
                    Using pen As Pen = New Pen(Brushes.WhiteSmoke) With {
                        .EndCap = LineCap.Round,
                        .StartCap = LineCap.Round
                    }
                        e.Graphics.DrawPath(pen, path)
                    End Using
                End If
            End If
        End If
    End Sub

    Public Function GetHeaderForeColor() As Color
        If Not _headerContentColor.IsEmpty Then
            Return _headerContentColor
        Else
            Return RgManager.GetBasePalette().DataGridViewPalette.GetContentColor(_style, Enums.State.Pressed)
        End If
    End Function

    Friend Function GetHeaderStringFormat() As StringFormat
        Dim sf = New StringFormat()

        sf.Alignment = _headerAlignment
        sf.LineAlignment = _headerLineAlignment
        Return sf
    End Function

    ''' <summary>
    ''' Builds the gradient's end colors from the two RgManager selection colors at alpha 200. A
    ''' disabled gradient collapses both ends to the base color. An explicit RG_SelectedColor
    ''' replaces both ends and keeps its own alpha, not 200.
    ''' </summary>
    Public Sub PainSelectedBackground(e As DataGridViewCellPaintingEventArgs)
        Dim colorStart = Color.FromArgb(200, RgManager.GetOtherSelectedColor())
        Dim colorEnd = Color.FromArgb(200, RgManager.GetBaseSelectedColor())

        If Not RgManager.GetGradientSelected Then
            colorStart = colorEnd
        End If

        If Not RG_SelectedColor.IsEmpty Then
            colorStart = RG_SelectedColor
            colorEnd = colorStart
        End If

        ' The gradient runs top to bottom across this cell only, so every selected cell shows the
        ' same gradient on its own.
        Using sldBrush As New LinearGradientBrush(e.CellBounds, colorStart, colorEnd, LinearGradientMode.Vertical)
            sldBrush.Blend = Functions.GetGradientBlend()
            e.Graphics.FillRectangle(sldBrush, e.CellBounds)
        End Using

        Using pen As New Pen(New SolidBrush(GetBorderColor(Enums.State.Normal)))
            ' These three points draw an L along the bottom and right edges, which matches the
            ' cell grid lines drawn over the selection.
            e.Graphics.DrawLines(pen, {New Point(e.CellBounds.X, e.CellBounds.Bottom - 1), New Point(e.CellBounds.Right - 1, e.CellBounds.Bottom - 1), New Point(e.CellBounds.Right - 1, e.CellBounds.Y)})
        End Using
    End Sub


    ''' <summary>
    ''' Pass -1 to clear the outline. Repeated calls with the same index cause no repaint.
    ''' </summary>
    Public Sub SetInputDrop(dropRowIndex As Integer)
        If currentInputDropIndex <> dropRowIndex Then
            currentInputDropIndex = dropRowIndex
            Invalidate()
        End If
    End Sub

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp = MyBase.CreateParams
            ' &H2000000 is WS_EX_COMPOSITED, which makes Windows paint the window and its children
            ' bottom to top with double buffering.
            cp.ExStyle = cp.ExStyle Or &H2000000
            Return cp
        End Get
    End Property

    Protected Overrides Sub PaintBackground(graphics As Graphics, clipBounds As Rectangle, gridBounds As Rectangle)
        ' With the Windows palette type the stock background is kept. Otherwise the clip area is
        ' filled with RG_BackColor, or with the panel palette back color for the current style.
        If RgManager.GetPaleteType() = Enums.PaleteType.Windows Then
            MyBase.PaintBackground(graphics, clipBounds, gridBounds)
        Else
            Dim backColor As Color = If(Me.RG_BackColor.IsEmpty, RgManager.GetBasePalette().PanelPalette.GetBackColor(Me.RG_Style, Enums.State.Normal), Me.RG_BackColor)
            Using brush As SolidBrush = New SolidBrush(backColor)
                graphics.FillRectangle(brush, clipBounds)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The base handler runs first, then the two colors are forced back. Any ForeColor or
    ''' SelectionForeColor that a host assigns to DefaultCellStyle is therefore overwritten.
    ''' </summary>
    Protected Overrides Sub OnDefaultCellStyleChanged(e As EventArgs)
        MyBase.OnDefaultCellStyleChanged(e)
        Me.DefaultCellStyle.ForeColor = Color.Black
        Me.DefaultCellStyle.SelectionForeColor = RgManager.GetForeSelectedColor()
    End Sub

    Protected Overrides Sub OnCellPainting(e As DataGridViewCellPaintingEventArgs)
        ' RowIndex < 0 covers the whole column header row, including the corner cell at column -1.
        If e.RowIndex < 0 Then
            PaintHeader(e)
        Else
            ' False keeps the base from painting its selection background, so the custom selection
            ' fill below is the only one drawn.
            e.PaintBackground(e.CellBounds, False)
            '** Paint selected background
            If e.ColumnIndex >= 0 AndAlso Me.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected Then
                ' This runs only for data cells. Selected row header cells get their selection
                ' look from PaintBackground in the row-number block.
                PainSelectedBackground(e)

            End If

            '** Paint content
            e.PaintContent(e.CellBounds)

            '** Paint Number Cell
            If e.ColumnIndex < 0 AndAlso e.RowIndex > -1 Then
                ' The number is skipped on the new-row line and on rows with ErrorText, so those
                ' keep what PaintContent drew.
                Dim row As DataGridViewRow = Me.Rows(e.RowIndex)
                If row IsNot Nothing AndAlso Me._showNumberRow AndAlso e.RowIndex <> Me.NewRowIndex AndAlso (row.ErrorText Is Nothing OrElse row.ErrorText = "") Then
                    ' Painting the background again erases the content just drawn, this time with
                    ' the Selected state applied, before the number is written.
                    e.PaintBackground(e.CellBounds, (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected)
                    ' Example: a 41×22 header cell gives 40×21, and Inflate(-2, 0) makes it 36
                    ' wide starting at X + 2.
                    Dim contentBounds As New Rectangle(e.CellBounds.Location, New Size(e.CellBounds.Width - 1, e.CellBounds.Height - 1))
                    contentBounds.Inflate(-2, 0)
                    '** - Pain Text Button
                    Dim measure As Size = e.Graphics.MeasureString((e.RowIndex + 1).ToString(), _font).ToSize()
                    ' This centers the text vertically. With a height of 21 and a measured height
                    ' of 17: Y += 10.5 - 8.5 = 2, then Height = 17.
                    contentBounds.Y += contentBounds.Height / 2 - measure.Height / 2
                    contentBounds.Height = measure.Height

                    Using measureBrush As New SolidBrush(GetHeaderForeColor())
                        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                        e.Graphics.DrawString((e.RowIndex + 1).ToString(), _font, measureBrush, contentBounds, New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter})
                        ' The hint is reset to SystemDefault rather than to the value it had
                        ' before.
                        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                    End Using
                End If

                '** Pain left border
                Using pen As New Pen(New SolidBrush(GetBorderColor(Enums.State.Pressed)))
                    ' The left border is drawn for every row header cell, whether or not numbers
                    ' are shown.
                    e.Graphics.DrawLine(pen, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.X, e.CellBounds.Bottom - 1)
                End Using
            End If
        End If

        '** Mark as handled. Otherwise default event is invoked again and it overrides our painting.
        e.Handled = True
        ' The base call still raises the CellPainting event, so host handlers run after this
        ' drawing and see Handled already True.
        MyBase.OnCellPainting(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The base paints first. The frame and the scroll check below then work on the finished
        ' paint.
        MyBase.WndProc(m)

        If m.Msg = WM_PAINT Then
            Dim hOfset = HorizontalScrollingOffset
            ' Comparing with the stored offset means one event per change, however many WM_PAINT
            ' messages arrive.
            If scrollPosition <> hOfset Then
                scrollPosition = hOfset
                RaiseEvent HScrollPositionChange(Me, New HScrollPositionEventArgm(scrollPosition))
            End If

            If Me.BorderStyle <> Windows.Forms.BorderStyle.None Then
                Dim frameColor = BorderColor
                If Focused Then
                    frameColor = FocusedBorderColor
                End If

                ' GetWindowDC covers the whole window, including the non-client border, so the
                ' rectangle from (0,0) to (Width-1, Height-1) traces the outer edge over the
                ' standard border.
                Dim dc = USER32.GetWindowDC(Handle)
                Using graphics = Drawing.Graphics.FromHdc(dc)
                    Using p = New Drawing.Pen(frameColor)
                        graphics.DrawRectangle(p, New Rectangle(0, 0, Width - 1, Height - 1))
                    End Using
                End Using

                ' The DC is released only after the Graphics built on it has been disposed.
                USER32.ReleaseDC(Handle, dc)
            End If
        End If
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        ' The base resize runs with layout suspended. ResumeLayout() then performs any layout that
        ' was held back.
        SuspendLayout()
        MyBase.OnResize(e)
        ResumeLayout()
    End Sub

    ''' <summary>
    ''' Holds the editor between OnEditingControlShowing and OnCellEndEdit, so OnMouseUp can give
    ''' focus back to it.
    ''' </summary>
    Private editControl As Control = Nothing

    ''' <summary>
    ''' During editing, mouse up gives focus back to the editing control. The base handler is
    ''' skipped, so MouseUp is not raised to the host in that state. A release ends the press, so
    ''' its drag box is dropped.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        dragBoxFromMouseDown = Rectangle.Empty
        If IsCurrentCellInEditMode Then
            If editControl IsNot Nothing Then
                editControl.Focus()
            End If
        Else
            MyBase.OnMouseUp(e)
        End If
    End Sub

    Private dragBoxFromMouseDown As Rectangle

    ''' <summary>
    ''' There are three outcomes. If a drag box is still recorded, it is cleared and the press goes
    ''' to the base. A plain left press, with no modifier keys, on a cell already selected records a
    ''' box and skips the base, so the current selection survives for dragging. Any other press
    ''' clears the box and goes to the base.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        Dim info = Me.HitTest(e.X, e.Y)

        If Not dragBoxFromMouseDown.IsEmpty Then
            dragBoxFromMouseDown = Rectangle.Empty
            MyBase.OnMouseDown(e)
        ElseIf (e.Button And MouseButtons.Left) = MouseButtons.Left AndAlso ModifierKeys = Nothing AndAlso SelectedCells.Count > 0 AndAlso info.ColumnIndex >= 0 AndAlso info.RowIndex >= 0 AndAlso SelectedCells.Contains(Me.Rows(info.RowIndex).Cells(info.ColumnIndex)) Then
            Dim dragSize = SystemInformation.DragSize
            ' The box is centered on the pointer. With a DragSize of 4×4 at (100,50), it is
            ' (98,48,4,4).
            dragBoxFromMouseDown = New Rectangle(New Point(e.X - (dragSize.Width / 2), e.Y - (dragSize.Height / 2)), dragSize)
        Else
            dragBoxFromMouseDown = Rectangle.Empty
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' The drag starts only after the pointer leaves the box recorded in OnMouseDown. This
            ' keeps a small jitter during a click from starting a drag.
            If dragBoxFromMouseDown <> Rectangle.Empty AndAlso Not dragBoxFromMouseDown.Contains(e.Location) Then
                If SupportDrag Then
                    Try
                        ' The data passed is the live SelectedCells collection. Exceptions from
                        ' the drag operation are swallowed, and the box is cleared later by
                        ' OnMouseUp.
                        Me.DoDragDrop(SelectedCells, DragDropEffects.All)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)
        editControl = e.Control
        MyBase.OnEditingControlShowing(e)
    End Sub

    Protected Overrides Sub OnCellEndEdit(e As DataGridViewCellEventArgs)
        editControl = Nothing
        MyBase.OnCellEndEdit(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' The outline is drawn after the base paint, so it sits on top of the cells.
        If currentInputDropIndex > -1 AndAlso currentInputDropIndex < Rows.Count Then
            Dim rectBounds As New Rectangle()

            ' Scanning from the right finds the last visible column, whose display rectangle
            ' supplies the outline's right edge.
            For index = Me.Columns.Count - 1 To 0 Step -1
                If Columns(index).Visible Then
                    rectBounds = Me.GetCellDisplayRectangle(index, currentInputDropIndex, False)
                    Exit For
                End If
            Next

            ' Scanning from the left finds the first visible column. Its X and height, combined
            ' with the earlier right edge, give the row's span. Example: X = 41 and Right = 300
            ' give a width of 259.
            For index = 0 To Me.Columns.Count - 1
                If Columns(index).Visible Then
                    Dim cellBounds = Me.GetCellDisplayRectangle(index, currentInputDropIndex, False)
                    rectBounds = New Rectangle(cellBounds.Location, New Size(rectBounds.Right - cellBounds.X, cellBounds.Height))
                    Exit For
                End If
            Next

            ' An empty rectangle, for example when no column is visible, draws nothing. Width and
            ' height are reduced by 1 because DrawRectangle draws one pixel past its size.
            If Not rectBounds.IsEmpty Then
                rectBounds.Width -= 1
                rectBounds.Height -= 1
                Using p = New Pen(Me.DropInputColor)
                    e.Graphics.DrawRectangle(p, rectBounds)
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Carries the horizontal scrolling offset, in pixels, that WndProc read at the moment it
    ''' raised HScrollPositionChange.
    ''' </summary>
    Public Class HScrollPositionEventArgm
        Inherits EventArgs

        Public position As Integer

        Public Sub New(position As Integer)
            Me.position = position
        End Sub
    End Class
End Class
End Namespace
