' Draws a tree of rows from a node DataTable (id, parentId, position, caption, expand, checked,
' foreColor) onto a cached bitmap, and handles selection, multi-selection, checking,
' expand/collapse, in-place caption editing, drag reordering inside the control and dragging rows
' out to other controls. CreateBuffer is the central step: CalculateSize walks the rows depth
' first and fills drawNodes with one rectangle per visible row in display order, then DrawItem
' paints every row into the buffer. OnPaint copies that buffer at the scroll offset and draws the
' current row, the multi-selection and the move pointer over it. Handlers that change rows must
' rebuild the buffer, because SelectIndex and MultiSelectedIdList hold draw indices, and these
' shift whenever visibility or order changes.
Imports System.Drawing.Drawing2D
Imports EvdeFen.Toolkit
Namespace RgTreeViewNew
Public Class TreeViewNew
    Inherits UserControl

#Region "Const"
    ''' <summary>
    ''' Added to the measured height of one text line to give the smallest row height that
    ''' GetMaxSizeFromNode allows.
    ''' </summary>
    Protected Const TEXT_PADDIND As Integer = 4
    ''' <summary>
    ''' Width in pixels of the expand/collapse sign column at the left of every row; it is also the
    ''' horizontal offset for move pointers and for the selection outlines.
    ''' </summary>
    Private Const SING_SIZE As Integer = 12
    ''' <summary>
    ''' Distance in pixels the mouse must travel from the press point before a press turns into an
    ''' internal node move.
    ''' </summary>
    Private Const MOVE_DELTA As Integer = 8
#End Region

#Region "Events"
    ''' <summary>
    ''' Payload passed to DoDragDrop when rows are dragged out of the control: the source control
    ''' and the rows selected when the drag began.
    ''' </summary>
    Public Class DropData
        Public ReadOnly sender As Control
        Public ReadOnly selectedRows As DataRow()

        Public Sub New(sender As Control, selectedRows As DataRow())
            Me.sender = sender
            Me.selectedRows = selectedRows
        End Sub
    End Class
    ''' <summary>
    ''' Смена текущего нода
    ''' </summary>
    Public Event SelectNodeChange As EventHandler(Of NodeNewEventArgm)
    ''' <summary>
    ''' Смена множественного выбора
    ''' </summary>
    Public Event MultiSelectChange As EventHandler
    ''' <summary>
    ''' Начало перетаскивания текущего или выбранных нодов 
    ''' и передача данных для перетаскиваемого нода в событие MovedNodesDrop
    ''' </summary>
    Public Event MovedNodesBegin As EventHandler
    ''' <summary>
    ''' Перетаскивание нод внутри контрола
    ''' </summary>
    Public Event MovedNodeChange As EventHandler
    ''' <summary>
    ''' Изменение состояния выбраного нода
    ''' </summary>
    Public Event CheckedChange As EventHandler(Of NodeNewEventArgm)
    ''' <summary>
    ''' Начало сворачивания/разворачивания нода
    ''' </summary>
    Public Event CollapseBegin As EventHandler(Of NodeNewEventArgm)
    ''' <summary>
    ''' Смена состояния свернут/разверуть нод
    ''' </summary>
    Public Event CollapseChange As EventHandler(Of NodeNewEventArgm)
    ''' <summary>
    ''' Начало изменения наименования нода
    ''' </summary>
    Public Event BeginEdit As EventHandler(Of TreeCaption_EventArgm)
    ''' <summary>
    ''' Окончание изменения наименования
    ''' </summary>
    Public Event EndEdit As EventHandler(Of TreeCaption_EventArgm)

#End Region

#Region "Data"
    ''' <summary>
    ''' True while the DataSource setter swaps tables, so that the ListChanged handler ignores the
    ''' changes this causes.
    ''' </summary>
    Public FL_SET As Boolean = False

    <ComponentModel.Description("Таблица нодов")>
    Public ReadOnly Property TableNodes As DataTable
        Get
            Return _tableNodes
        End Get
    End Property

    ''' <summary>
    ''' Until a DataSource is assigned, the control works on an empty typed dataset and its
    ''' "NodeItem" table, so TableNodes is never Nothing.
    ''' </summary>
    Private _DS As DataSet = New DS_TreeView
    Private _tableNodes As DataTable = _DS.Tables("NodeItem")

    'Дополнительные поля
    Private WithEvents bs_Nodes As BindingSource

    ''' <summary>
    ''' Controls whether Ctrl/Shift clicks and Ctrl+A build a multi-selection; when off, every click
    ''' is handled as a plain single selection.
    ''' </summary>
    Private Property _multiSelect As Boolean = True

    Public Property MultiSelect As Boolean
        Get
            Return _multiSelect
        End Get
        Set(value As Boolean)
            _multiSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts a table only if it has every column in nodeTableColumNames. A null table, a table
    ''' with no columns or a table missing a column falls back to a fresh empty typed table, so
    ''' drawing code can always read the required columns.
    ''' </summary>
    Public Overloads Property DataSource As DataTable
        Get
            Return _tableNodes
        End Get

        Set(value As DataTable)

            FL_SET = True
            ' Stored multi-selection entries are draw indices into the old table's rows and mean
            ' nothing for the new one.
            MultiSelectedIdList.Clear()

            If value Is Nothing OrElse value.Columns.Count = 0 Then
                _DS = New DS_TreeView
                _tableNodes = _DS.Tables("NodeItem")
            Else

                ' Column names are sorted so that each required name can be found by binary
                ' search, which needs sorted input.
                Dim columnList(value.Columns.Count - 1) As String
                For index = 0 To value.Columns.Count - 1
                    columnList(index) = value.Columns.Item(index).ColumnName
                Next
                Array.Sort(columnList)

                Dim allColumnPresent As Boolean = True

                ' Stops at the first missing column, so the message names only that one even if
                ' several are absent.
                For Each columnName As String In nodeTableColumNames
                    Dim foundIndex As Integer = Array.BinarySearch(columnList, columnName)
                    If foundIndex < 0 Then
                        MsgBox(String.Format("Отсутствует обязательный столбец <{0}>", columnName), MsgBoxStyle.Exclamation)
                        allColumnPresent = False
                        Exit For
                    End If
                Next

                If allColumnPresent Then
                    _DS = value.DataSet
                    _tableNodes = value
                Else
                    _DS = New DS_TreeView
                    _tableNodes = _DS.Tables("NodeItem")
                End If
            End If

            ' A new BindingSource is created on every assignment; because the field is WithEvents,
            ' its BindingComplete and DataMemberChanged handlers are attached to the new instance
            ' and rebuild the buffer.
            bs_Nodes = New BindingSource
            bs_Nodes.DataSource = _DS
            bs_Nodes.DataMember = _tableNodes.TableName
            FL_SET = False
        End Set
    End Property

    ''' <summary>
    ''' Any finished binding on the node source rebuilds the drawn rows so they match the table.
    ''' </summary>
    Private Sub bs_Nodes_BindingComplete(sender As Object, e As BindingCompleteEventArgs) Handles bs_Nodes.BindingComplete
        CreateBuffer()
    End Sub

    Private Sub bs_Nodes_DataMemberChanged(sender As Object, e As EventArgs) Handles bs_Nodes.DataMemberChanged
        CreateBuffer()
    End Sub

    Private Sub bs_Nodes_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles bs_Nodes.ListChanged
        If FL_SET Then Return

    End Sub

    ''' <summary>
    ''' Columns every node table must have; DrawItem, CalculateSize, moving and checking read these
    ''' names directly.
    ''' </summary>
    Private nodeTableColumNames() As String = New String() {"id", "parentId", "position", "caption", "expand", "checked", "foreColor"}

#End Region

#Region "Style"
    ''' <summary>
    ''' Colours used to clear the buffer and draw normal captions; SetRgStyle refreshes them from
    ''' the palette.
    ''' </summary>
    Private mStyle As Enums.Style = Enums.Style.Base
    Private mBackColor As Color = SystemColors.Control
    Private mForeColor As Color = Color.Black

    <ComponentModel.Category("RG")>
    Public Property RG_Style() As Enums.Style
        Get
            Return mStyle
        End Get
        Set(ByVal value As Enums.Style)
            ' An unchanged style returns early so that the palette lookup and the full buffer
            ' rebuild are skipped.
            If mStyle = value Then Return
            mStyle = value
            SetRgStyle(Nothing, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Row height in pixels; GetMaxSizeFromNode can raise it to fit the current font.
    ''' </summary>
    Private mItemHeight As Integer = 23
    Public Property ItemHeight As Integer
        Get
            Return mItemHeight
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 16..100 before storing: 10 becomes 16, 150 becomes 100; the buffer is
            ' rebuilt only when the clamped value differs.
            If value < 16 Then
                value = 16
            ElseIf value > 100 Then
                value = 100
            End If
            If mItemHeight = value Then Return
            mItemHeight = value
            CreateBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Horizontal step in pixels added to x for each nesting level when rows are laid out.
    ''' </summary>
    Private _indetChildrenNode As Integer = 20
    Public Property IndetChildrenNode As Integer
        Get
            Return _indetChildrenNode
        End Get
        Set(value As Integer)
            If _indetChildrenNode = value Then Return
            _indetChildrenNode = value
            CreateBuffer()
        End Set
    End Property

#Region "Override"
    ''' <summary>
    ''' Padding moves the starting x/y of the layout and adds to the content size, so rows must be
    ''' laid out again.
    ''' </summary>
    Protected Overrides Sub OnPaddingChanged(e As EventArgs)
        CreateBuffer()
        MyBase.OnPaddingChanged(e)
    End Sub


    ''' <summary>
    ''' Returns the current scroll position so that focusing the caption editor or another child
    ''' does not make the panel scroll to it.
    ''' </summary>
    Protected Overrides Function ScrollToControl(activeControl As Control) As Point
        Return AutoScrollPosition
    End Function

    ''' <summary>
    ''' Hidden from the designer; the visible colours come from the palette through SetRgStyle,
    ''' which writes BackColor itself.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            MyBase.BackColor = value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            MyBase.ForeColor = value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides Property AutoScroll As Boolean
        Get
            Return MyBase.AutoScroll
        End Get
        Set(value As Boolean)
            MyBase.AutoScroll = value
        End Set
    End Property

    ''' <summary>
    ''' OnPaint offsets its drawing by the scroll values, so every scroll needs a repaint.
    ''' </summary>
    Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
        MyBase.OnScroll(se)
        Invalidate()
    End Sub

#End Region
#End Region

#Region "Properties"

    ''' <summary>
    ''' When set, a left press with no modifier keys and a non-empty selection arms a drag box;
    ''' leaving that box starts DoDragDrop with a DropData.
    ''' </summary>
    <ComponentModel.Description("Возможность перетаскивания выбранных нодов в другие контролы")>
    Public Property SupportDrag As Boolean 'Возможность перетаскивания выбранных нодов в другие контролы

    ''' <summary>
    ''' Draw index of the current row, or -1 when nothing is selected.
    ''' </summary>
    Private _selectIndex As Integer = -1
    Public Property SelectIndex As Integer
        Get
            Return _selectIndex
        End Get
        Set(value As Integer)
            ' Out-of-range values are clamped rather than rejected: with 5 drawn rows, 9 becomes 4
            ' and -3 becomes -1; with no rows every value ends at -1.
            If value < 0 Then
                value = -1
            ElseIf value > drawNodes.Count - 1 Then
                value = drawNodes.Count - 1
            End If

            _selectIndex = value
            Invalidate()
            ' Both events fire on every assignment, including when the index is unchanged, so
            ' handlers must tolerate repeats.
            RaiseEvent SelectNodeChange(Me, New NodeNewEventArgm(If(value < 0, Nothing, drawNodes.Values(value).mNode)))
            RaiseEvent MultiSelectChange(Me, New EventArgs)
        End Set
    End Property

    Public Property SelectNode As DataRow
        Get
            If SelectIndex >= 0 AndAlso SelectIndex < drawNodes.Count Then
                Return drawNodes.Values(SelectIndex).mNode
            Else
                Return Nothing
            End If
        End Get
        Set(value As DataRow)

            ' The row is first matched by id among visible rows. If it is hidden, its collapsed
            ' ancestors are expanded and the buffer is rebuilt so it gains a draw index. If it is
            ' still not found, or is Nothing, the selection stays as it was.
            If value Is Nothing Then Return
            For index = 0 To drawNodes.Count - 1
                If value("id") = drawNodes.Values(index).mNode("id") Then
                    SelectIndex = index
                    Return
                End If
            Next

            ' Root rows (parentId 0) are always drawn, so only a non-root row can be hidden behind
            ' collapsed ancestors.
            If value("parentId") > 0 Then
                Dim roots = _tableNodes.Select("id=" & value("parentId"))
                While roots.Count <> 0
                    roots(0)("expand") = True
                    roots = _tableNodes.Select("id=" & roots(0)("parentId"))
                End While
                CreateBuffer()

                For idPrority = 0 To drawNodes.Count - 1
                    If value("id") = drawNodes.Values(idPrority).mNode("id") Then
                        SelectIndex = idPrority
                        Return
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the row at a draw index, or Nothing when the index is outside the drawn rows.
    ''' </summary>
    Public Function GetNode(ind As Integer) As DataRow
        If ind >= 0 AndAlso ind < drawNodes.Count Then
            Return drawNodes.Values(ind).mNode
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Maps each multi-selected draw index to its row in list order, which is click order and not
    ''' display order. With no multi-selection it returns a one-element array holding the current
    ''' row, and that element is Nothing when no row is selected.
    ''' </summary>
    Public ReadOnly Property SelectedNodes As DataRow()
        Get
            If MultiSelectedIdList.Count <> 0 AndAlso drawNodes.Count <> 0 Then
                Try
                    Dim result(MultiSelectedIdList.Count - 1) As DataRow
                    For index = 0 To MultiSelectedIdList.Count - 1
                        result(index) = drawNodes.Values(MultiSelectedIdList(index)).mNode
                    Next

                    Return result
                Catch ex As Exception
                    ' A stored draw index outside the drawn rows makes the lookup throw; the
                    ' result then falls back to the current row alone.
                    Return {SelectNode}
                End Try
            Else
                Return {SelectNode}
            End If

        End Get

    End Property

    ''' <summary>
    ''' Row height and caption widths come from font measurement, so a new font needs a full layout
    ''' and redraw.
    ''' </summary>
    Public Overrides Property Font As Font
        Get
            Return MyBase.Font
        End Get

        Set(value As Font)
            MyBase.Font = value
            CreateBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Colour of the line and dot that show where a dragged node will land.
    ''' </summary>
    Private _movePointerColor As Color = Color.FromArgb(30, 173, 143)
    <ComponentModel.Description("Цвет указателя перемещения нода")>
    Public Property MovePointerColor() As Color
        Get
            Return _movePointerColor
        End Get
        Set(ByVal value As Color)
            _movePointerColor = value
            CreateBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Icon for rows that have children; when set, it widens every such row by the image width plus
    ''' 4 pixels.
    ''' </summary>
    Private _ImageItemParent As Image = Nothing
    <ComponentModel.Description("Изображение для нода с вложенными нодами")>
    Public Property ImageItemParent As Image
        Get
            Return _ImageItemParent
        End Get
        Set(ByVal value As Image)
            _ImageItemParent = value
            CreateBuffer()
        End Set
    End Property


    Private _ImageItemChildren As Image = Nothing
    <ComponentModel.Description("Изображение для нода без вложенных нодов")>
    Public Property ImageItemChildren As Image
        Get
            Return _ImageItemChildren
        End Get
        Set(ByVal value As Image)
            _ImageItemChildren = value
            CreateBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Size of both row icons; the icon is centred vertically in its row.
    ''' </summary>
    Private _ImageItemSize As New Size(16, 16)
    <ComponentModel.Description("Размер изображения для нода")>
    Public Property ImageItemSize As Size
        Get
            Return _ImageItemSize
        End Get
        Set(ByVal value As Size)
            If _ImageItemSize = value Then Return
            _ImageItemSize = value
            CreateBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Turns on the check box drawn before each caption; a click in the box toggles the row's
    ''' checked value.
    ''' </summary>
    Private _CheckedMode As Boolean = False
    <ComponentModel.Description("Режим выбора нодов")>
    Public Property CheckedMode() As Boolean
        Get
            Return _CheckedMode
        End Get
        Set(ByVal value As Boolean)
            If _CheckedMode = value Then Return
            _CheckedMode = value
            CreateBuffer()
        End Set
    End Property

    Private _CheckedBackGround As Color = Color.White
    Public Property CheckedBackGround As Color
        Get
            Return _CheckedBackGround
        End Get
        Set(value As Color)
            _CheckedBackGround = value
            CreateBuffer()
        End Set
    End Property

    Private _CheckedForeColor As Color = Color.FromArgb(30, 173, 143)
    Public Property CheckedForeColor As Color
        Get
            Return _CheckedForeColor
        End Get
        Set(value As Color)
            _CheckedForeColor = value
            CreateBuffer()
        End Set
    End Property

    Private _CheckedSize As New Size(14, 14)
    Public Property CheckedSize As Size
        Get
            Return _CheckedSize
        End Get
        Set(value As Size)
            _CheckedSize = value
            CreateBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Allows dragging rows to new positions inside the control; if false, a long press-and-move
    ''' only changes selection.
    ''' </summary>
    Private _MovedNodes As Boolean = True
    Public Property MovedNodes As Boolean
        Get
            Return _MovedNodes
        End Get
        Set(value As Boolean)
            _MovedNodes = value
        End Set
    End Property

    ''' <summary>
    ''' Band colour behind multi-selected rows; Color.Empty draws an outline around them instead.
    ''' Only OnPaint uses it, so a repaint is enough.
    ''' </summary>
    Private _MultiBackColor As Color = Color.Empty
    Public Property MultiBackColor As Color
        Get
            Return _MultiBackColor
        End Get
        Set(value As Color)
            If _MultiBackColor = value Then Return
            _MultiBackColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' When true, a row with a non-null foreColor value draws its caption in that ARGB colour
    ''' instead of the palette colour.
    ''' </summary>
    Private _UseForeColor As Boolean = True
    <ComponentModel.Description("Использовать пользовательский цвет текста")>
    Public Property UseForeColor As Boolean
        Get
            Return _UseForeColor
        End Get
        Set(value As Boolean)
            If _UseForeColor = value Then Return
            _UseForeColor = value
            CreateBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Allows a double click on a caption to open the caption editor.
    ''' </summary>
    Private _EditableLabel As Boolean = True
    <ComponentModel.Description("Возможность изменить наименование нода")>
    Public Property EditableLabel As Boolean
        Get
            Return _EditableLabel
        End Get
        Set(value As Boolean)
            _EditableLabel = value
        End Set
    End Property
#End Region

#Region "ctor"
    ''' <summary>
    ''' Double buffering avoids flicker when OnPaint copies the buffer and draws overlays.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        AutoScroll = True
        DoubleBuffered = True

        ' Following the global palette event keeps colours in line with the rest of the toolkit;
        ' the first call sets the starting colours.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
        SetRgStyle(Nothing, Nothing)

        ' A 100 ms timer drives auto-scrolling while a node is moved near the top or bottom edge;
        ' it ticks all the time, and the handler only acts during a move.
        Dim timerMove As New Timers.Timer(100)
        AddHandler timerMove.Elapsed, AddressOf tmrMove_Tick
        timerMove.Start()

    End Sub

    ''' <summary>
    ''' The first layout happens on load, when the control has its final font and padding.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        CreateBuffer()
        MyBase.OnLoad(e)
    End Sub
#End Region

#Region "NodePath"
    ''' <summary>
    ''' Only the overlay changes, so a repaint is enough and no rebuild is needed.
    ''' </summary>
    Public Sub ClearMultiSelected()
        MultiSelectedIdList.Clear()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Writes the same expand value to every row, rebuilds, and moves the selection to the first
    ''' row; an empty table leaves the selection at -1.
    ''' </summary>
    Public Sub AllCollapse(expand As Boolean)
        MultiSelectedIdList.Clear()
        For Each row In _tableNodes.Rows
            row("expand") = expand
        Next
        CreateBuffer()
        SelectIndex = 0
    End Sub
    ''' <summary>
    ''' Expands the ancestors of every id in the list, then rebuilds once at the end; the single-id
    ''' overload does not rebuild on its own.
    ''' </summary>
    Public Sub ExpandToParent(idList As List(Of Integer))
        For Each id In idList
            ExpandToParent(id)
        Next
        CreateBuffer()
    End Sub
    ''' <summary>
    ''' Marks the parent of the given row as expanded and continues up the chain; unknown ids and
    ''' root rows stop at once.
    ''' </summary>
    Public Sub ExpandToParent(id As Integer)
        Dim nodes = _tableNodes.Select("id=" & id)
        If nodes.Count = 0 Then Return
        Dim node = nodes(0)
        nodes = _tableNodes.Select("id=" & node("parentId"))
        If nodes.Count = 0 Then Return
        node = nodes(0)
        node("expand") = True
        ExpandToParent(node(0))
    End Sub

    ''' <summary>
    ''' Finds the draw index whose row band holds the y coordinate (top inclusive, bottom exclusive)
    ''' in content coordinates; returns -1 over empty space.
    ''' </summary>
    Private Function GetIndex(location As Point) As Integer
        Dim result = -1
        For index = 0 To drawNodes.Count - 1
            If location.Y >= drawNodes.Keys(index).Top AndAlso
                location.Y < drawNodes.Keys(index).Bottom Then
                result = index
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Finds a row's draw index by id; returns -1 when the row is hidden under a collapsed
    ''' ancestor.
    ''' </summary>
    Private Function GetIndex(row As DataRow) As Integer
        Dim result = -1
        For index = 0 To drawNodes.Count - 1
            If drawNodes.Values(index).mNode("id") = row("id") Then
                result = index
                Exit For
            End If
        Next
        Return result
    End Function

#End Region

#Region "Draw"

    ''' <summary>
    ''' One entry per visible row: the key is the row's layout rectangle in content coordinates, the
    ''' value holds the row and its hit areas. Code reads entries by position, which follows the
    ''' depth-first order in which CalculateSize adds them. Keys stay distinct because each row's y
    ''' is one item height below the previous one.
    ''' </summary>
    Private drawNodes As New Dictionary(Of Rectangle, NodeDrawItem)
    Private buffer As Bitmap = Nothing
    ''' <summary>
    ''' Captions start at the left and are centred vertically in their row band.
    ''' </summary>
    Private sf_rc As New StringFormat With {.Alignment = StringAlignment.Near,
                                            .LineAlignment = StringAlignment.Center}

    ''' <summary>
    ''' The system palette uses fixed control colours; any other palette asks the panel palette for
    ''' the current style. The caption editor gets the selection colours so it matches the
    ''' highlighted row it covers.
    ''' </summary>
    Private Sub SetRgStyle(sender As Object, e As EventArgs)
        Select Case RgManager.GetPaleteType
            Case Enums.PaleteType.System
                mBackColor = SystemColors.Control
                mForeColor = Color.Black
            Case Else
                mBackColor = RgManager.GetBasePalette.PanelPalette.GetBackColor(mStyle, Enums.State.Normal)
                mForeColor = RgManager.GetBasePalette.PanelPalette.GetContentColor(mStyle, Enums.State.Normal)
        End Select
        BackColor = mBackColor
        txt_label.BackColor = RgManager.GetBaseSelectedColor
        txt_label.ForeColor = RgManager.GetForeSelectedColor
        CreateBuffer()
    End Sub

    ''' <summary>
    ''' Clears and refills drawNodes through CalculateSize, then paints every visible row into a new
    ''' bitmap of the content size. A zero size, as with an empty table, leaves no buffer. Any
    ''' exception during the rebuild is caught and the control is still repainted.
    ''' </summary>
    Public Sub CreateBuffer()
        Try
            drawNodes.Clear()
            Dim size = CalculateSize()

            If size.Height <= 0 OrElse size.Width <= 0 Then
                buffer = Nothing
            Else
                buffer = New Bitmap(size.Width, size.Height)

                Using gr = Graphics.FromImage(buffer)
                    gr.Clear(mBackColor)
                    gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    gr.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

                    For Each itm In drawNodes
                        ' The per-row colour is used only when UseForeColor is set and the row's
                        ' foreColor is not null; otherwise the palette text colour applies.
                        DrawItem(gr, itm, If(UseForeColor AndAlso Not itm.Value.mNode.IsNull("foreColor"), Color.FromArgb(CInt(itm.Value.mNode("foreColor"))), mForeColor))
                    Next
                End Using
            End If
        Catch ex As Exception
        End Try
        Invalidate()
    End Sub

    ''' <summary>
    ''' Band fill passed to DrawItem so that a multi-selected row gets its background painted before
    ''' its content.
    ''' </summary>
    Private Class MultiBack

        Public Property Rect As Rectangle
        Public Property Color As Color

        Public Sub New()
            Rect = New Rectangle
            Color = Color.Empty
        End Sub

        Public Sub New(rect As Rectangle, color As Color)
            Me.Rect = rect
            Me.Color = color
        End Sub

    End Class

    ''' <summary>
    ''' Paints one row from left to right: expand sign, optional icon, optional check box, then the
    ''' caption. Along the way it stores the check box and text rectangles on the row's
    ''' NodeDrawItem, which mouse hit-testing and caption editing read later.
    ''' </summary>
    Private Sub DrawItem(gr As Graphics,
                         item As KeyValuePair(Of Rectangle, NodeDrawItem),
                         fColor As Color,
                         Optional mData As MultiBack = Nothing)

        If mData IsNot Nothing Then
            Using sb = New SolidBrush(mData.Color)
                gr.FillRectangle(sb, mData.Rect)
            End Using
        End If

        Dim draw = item.Value
        Dim nod = draw.mNode

        ' Running x offset from the row's left edge. Example with a 16 px icon and check boxes on:
        ' 12, plus 18 for the icon is 30, plus 2 is 32 for the box, plus 16 is 48, so the text
        ' starts 50 px in and is 48 px narrower.
        Dim indetX = SING_SIZE

        ' A 12 px square centred on the row; the sign is drawn only for rows with children, shrunk
        ' by 2 px on every side to 8x8.
        Dim rc As New Rectangle(item.Key.X, CInt(Math.Ceiling(item.Key.Y + item.Key.Height / 2 - 6)), SING_SIZE, SING_SIZE)
        If GetNodesCount(nod) <> 0 Then
            rc.Inflate(-2, -2)
            gr.DrawImage(If(CType(nod("expand"), Boolean), My.Resources.sing_down_12, My.Resources.sing_right_12), rc)
        End If

        If ImageItemChildren IsNot Nothing OrElse ImageItemParent IsNot Nothing Then
            Dim countNodes = GetNodesCount(draw.mNode)

            ' The icon sits 2 px right of the sign column and is centred vertically; the offset
            ' grows only when an icon is actually drawn for this kind of row.
            Dim rect As New Rectangle(New Point(item.Key.X + indetX + 2, CInt(Math.Ceiling(item.Key.Y + item.Key.Height / 2 - ImageItemSize.Height / 2))), ImageItemSize)

            If countNodes <> 0 AndAlso ImageItemParent IsNot Nothing Then
                gr.DrawImage(ImageItemParent, rect)
                indetX += ImageItemSize.Width + 2
            ElseIf countNodes = 0 AndAlso ImageItemChildren IsNot Nothing Then
                gr.DrawImage(ImageItemChildren, rect)
                indetX += ImageItemSize.Width + 2
            End If
        End If

        If CheckedMode Then

            indetX += 2

            Dim rc_ch As New Rectangle(New Point(item.Key.X + indetX, CInt(Math.Ceiling(item.Key.Y + item.Key.Height / 2 - CheckedSize.Height / 2))), CheckedSize)
            ' Saved so that a click inside this rectangle toggles the checked value instead of
            ' selecting.
            item.Value.CheckedRectagle = rc_ch

            Using br = New SolidBrush(CheckedBackGround)
                Using pat = Functions.DrawRoundRect(rc_ch, 2)
                    gr.FillPath(br, pat)
                End Using
            End Using

            If Not IsDBNull(draw.mNode("checked")) AndAlso CType(draw.mNode("checked"), Boolean) Then
                Using pn As New Pen(CheckedForeColor, 2)
                    pn.EndCap = LineCap.Round
                    pn.StartCap = LineCap.Round
                    ' The tick is drawn in the box shrunk by 3 px per side, for example 14x14 to
                    ' 8x8, as a line from the middle of the left edge to the bottom centre and up
                    ' to the top-right corner.
                    rc_ch.Inflate(-3, -3)
                    Using pat As New GraphicsPath
                        pat.AddLines({New Point(rc_ch.X, rc_ch.Y + rc_ch.Height / 2),
                                    New Point(rc_ch.X + rc_ch.Width / 2, rc_ch.Bottom),
                                    New Point(rc_ch.Right, rc_ch.Y)})
                        gr.DrawPath(pn, pat)
                    End Using
                End Using
            End If

            indetX += 2 + CheckedSize.Width
        End If

        ' Text area is the layout rectangle moved right past the sign, icon and box, with its
        ' width reduced by the same offset.
        Dim rectTxt = item.Key
        rectTxt.Offset(indetX + 2, 0)
        rectTxt.Width -= indetX

        Using sb = New SolidBrush(fColor)

            gr.DrawString(CType(draw.mNode("caption"), String),
                           Me.Font,
                           sb,
                           rectTxt, sf_rc)

            ' Lets a subclass draw extra text after the caption in the same brush; the width it
            ' needs must be reported by AddedCaptionWidth so the layout makes room for it.
            DrawAddedCaption(gr, draw, Me.Font, sb, rectTxt)
        End Using


        ' Saved text area; HitTest with fromTextOnly, the drop logic and StartEditLabel use its x
        ' and position.
        item.Value.TextRectagle = rectTxt
    End Sub

    ''' <summary>
    ''' Override point that draws extra content after a row's caption; the base version draws
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub DrawAddedCaption(gr As Graphics, nod As NodeDrawItem, font As Font, brush As SolidBrush, rectTxt As Rectangle)
    End Sub

    ''' <summary>
    ''' Draws in content coordinates by translating by the scroll values, copies the buffer, then
    ''' draws the overlays that change without a rebuild: current row, move pointer, multi-selection
    ''' and auto-scroll zone. Paint errors are caught so that one bad overlay does not stop the base
    ''' paint.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        Try
            e.Graphics.Clear(mBackColor)
            e.Graphics.TranslateTransform(-Me.HorizontalScroll.Value, -Me.VerticalScroll.Value)

            If Not buffer Is Nothing Then e.Graphics.DrawImage(buffer, New Point(0, 0))

            'Выделение текущего
            If drawNodes.Count <> 0 AndAlso SelectIndex = -1 Then SelectIndex = 0
            ' A rebuild can leave fewer rows than before, so the current index is pulled back to
            ' the last row; going through the SelectIndex setter also raises the selection events
            ' from inside painting.
            If SelectIndex >= drawNodes.Count Then SelectIndex = drawNodes.Count - 1

            If SelectIndex > -1 Then
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

                Dim rectKey = drawNodes.Keys(SelectIndex)
                ' The highlight spans the full visible width plus the horizontal scroll, so it
                ' reaches the right edge however far the view is scrolled.
                Dim rectSelect = New Rectangle(0, rectKey.Y, Me.Width + Me.HorizontalScroll.Value, rectKey.Height)

                Using sb = New SolidBrush(RgManager.GetBaseSelectedColor)
                    e.Graphics.FillRectangle(sb, rectSelect)
                    ' The current row is painted again over the highlight in the selection text
                    ' colour, because the buffer holds it in normal colours.
                    DrawItem(e.Graphics, drawNodes.ElementAt(SelectIndex), RgManager.GetForeSelectedColor)
                End Using
            End If

            ' While moving, the drop target row is outlined when the node would become its child,
            ' and a thick line with a ring at its left end marks the insert position.
            If fl_Move AndAlso Not movePoint.IsEmpty Then

                If parentMoveId <> -1 Then
                    Dim rectKey = drawNodes.Keys(parentMoveId)
                    rectKey.Offset(SING_SIZE, 0)
                    rectKey.Width = Me.Width + Me.HorizontalScroll.Value - 1 - rectKey.X
                    Using pn = New Pen(RgManager.GetBorderSelectedColor)
                        e.Graphics.DrawRectangle(pn, rectKey)
                    End Using
                End If

                Using pn = New Pen(MovePointerColor, 3) With {.Alignment = PenAlignment.Center,
                                                               .EndCap = Drawing2D.LineCap.Round}
                    e.Graphics.DrawLine(pn, movePoint, New Point(Me.Width + Me.HorizontalScroll.Value - 4, movePoint.Y))
                    Dim rc As New Rectangle(movePoint, New Size(6, 6))
                    rc.Offset(-rc.Width / 2, -rc.Width / 2)

                    e.Graphics.FillEllipse(System.Drawing.Brushes.WhiteSmoke, rc)
                    pn.Width = 2
                    e.Graphics.DrawEllipse(pn, rc)
                End Using

            End If

            ' Every multi-selected row other than the current one gets either a filled band with
            ' its content repainted, or, when MultiBackColor is empty, a thin outline starting
            ' right of the sign column.
            For Each id In MultiSelectedIdList
                Dim rectKey = drawNodes.Keys(id)

                If id <> SelectIndex AndAlso MultiBackColor <> Color.Empty Then
                    Dim rectSelect = New Rectangle(0, rectKey.Y, Me.Width + Me.HorizontalScroll.Value, rectKey.Height)
                    DrawItem(e.Graphics, drawNodes.ElementAt(id), RgManager.GetForeSelectedColor,
                             New MultiBack(rectSelect, MultiBackColor))
                ElseIf id <> SelectIndex Then
                    rectKey.Offset(SING_SIZE, 0)
                    rectKey.Width = Me.Width + Me.HorizontalScroll.Value - 1 - rectKey.X
                    Using pn = New Pen(RgManager.GetBorderSelectedColor)
                        e.Graphics.DrawRectangle(pn, rectKey)
                    End Using
                End If
            Next

            ' The lower scroll zone wins when both are set; it is stored in client coordinates, so
            ' it is shifted down by the scroll value to counter the paint translation.
            Dim rectScroll As Rectangle = Nothing
            If Not rectMoveUp.IsEmpty Then
                rectScroll = rectMoveUp
            End If

            If Not rectMoveDown.IsEmpty Then rectScroll = rectMoveDown

            If Not rectScroll.IsEmpty Then
                rectScroll.Offset(0, Me.VerticalScroll.Value)

                Using sb = New SolidBrush(Color.FromArgb(120, Color.Black))
                    e.Graphics.FillRectangle(sb, rectScroll)
                End Using

            End If

        Catch ex As Exception
        End Try
        MyBase.OnPaint(e)
    End Sub

#End Region

#Region "Mouse"

    ''' <summary>
    ''' Press, move and modifier state. Ctrl and Shift are tracked from key events instead of
    ''' ModifierKeys, and OnLostFocus clears them so they cannot stay set after focus leaves.
    ''' </summary>
    Private fl_Move As Boolean = False
    Private fl_Down As Boolean = False
    Private fl_Cntrl As Boolean = False
    Private fl_Shift As Boolean = False

    ''' <summary>
    ''' Insert point for a move in content coordinates; empty means no valid drop position.
    ''' </summary>
    Private movePoint As Point = Nothing
    Private downPoint As Point = Nothing
    ''' <summary>
    ''' Largest horizontal or vertical distance from the press point reached during the current
    ''' press.
    ''' </summary>
    Private deltaMove As Integer
    ''' <summary>
    ''' Draw index of the row that would become the moved node's parent, or -1 for the top level.
    ''' </summary>
    Private parentMoveId As Integer = -1
    ''' <summary>
    ''' Draw indices, not ids, of the multi-selected rows, in the order they were added; anything
    ''' that shifts drawn rows must remap or clear it.
    ''' </summary>
    Public ReadOnly MultiSelectedIdList As New List(Of Integer)

    ''' <summary>
    ''' Anchor row for Shift ranges and the starting entry for Ctrl selection; it is set to the row
    ''' under each press.
    ''' </summary>
    Private lastIndNode As Integer = -1
    ''' <summary>
    ''' Area around the press point; leaving it with the button held starts an external drag. Empty
    ''' means no drag is armed.
    ''' </summary>
    Private dragBoxFromMouseDown As Rectangle = Nothing

    ''' <summary>
    ''' Ends a move. Only a left-button release after more than MOVE_DELTA pixels with a valid
    ''' insert point changes the table, so a move that started at exactly 8 px and never went
    ''' further commits nothing. Moving state and scroll zones are cleared in every case.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        If fl_Move Then
            rectMoveDown = Nothing
            rectMoveUp = Nothing

            fl_Move = False
            ' Each branch rewrites sibling positions, rebuilds the layout, reselects the moved row
            ' and raises MovedNodeChange.
            If e.Button = MouseButtons.Left AndAlso deltaMove > MOVE_DELTA AndAlso Not movePoint.IsEmpty Then
                Dim nod = drawNodes.Values(SelectIndex).mNode

                ' A point at or above the first row makes the node the first root: the other roots
                ' are renumbered from 1 and the node gets 0. For example, roots A(0), B(1) and
                ' node C moved up give C 0, A 1, B 2.
                If movePoint.Y <= drawNodes.Keys(0).Y Then
                    Dim donels = _tableNodes.Select(String.Format("parentId=0 and id<>{0}", nod("id")), "position")
                    For index = 0 To donels.Count - 1
                        donels(index)("position") = index + 1
                    Next

                    nod("parentId") = 0
                    nod("position") = 0
                    CreateBuffer()
                    SelectIndex = 0
                    RaiseEvent MovedNodeChange(Me, New EventArgs)
                ElseIf parentMoveId = -1 AndAlso movePoint.Y >= drawNodes.Keys(drawNodes.Count - 1).Y Then
                    ' Below the last row with no target parent, the node becomes the last root:
                    ' the other roots are renumbered 0..n-1 and the node gets n.
                    Dim donels = _tableNodes.Select(String.Format("parentId=0 and id<>{0}", nod("id")), "position")
                    For index = 0 To donels.Count - 1
                        donels(index)("position") = index
                    Next

                    nod("parentId") = 0
                    nod("position") = donels.Count
                    CreateBuffer()
                    SelectNode = nod
                    RaiseEvent MovedNodeChange(Me, New EventArgs)
                Else
                    ' Every other drop works out the parent and position from parentMoveId and
                    ' movePoint.
                    SetNewPositionFromMove(nod)
                    CreateBuffer()
                    SelectNode = nod
                    RaiseEvent MovedNodeChange(Me, New EventArgs)
                End If

            End If
            movePoint = Nothing
            parentMoveId = -1
            Invalidate()
        End If

        ' Cleared on every release so that a later move cannot start without a new press.
        fl_Down = False

        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' Clicking anywhere while the caption editor is open commits the edit first. Drag arming and
    ''' selection follow.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        If txt_label.Visible Then EndEditLabel()

        If e.Button = Windows.Forms.MouseButtons.Left Then
            downPoint = e.Location
            deltaMove = 0
            fl_Down = True
        End If

        ' A box left from an earlier press is cleared on this press instead of being armed again.
        If Not dragBoxFromMouseDown.IsEmpty Then
            dragBoxFromMouseDown = Rectangle.Empty
        ElseIf SupportDrag AndAlso (e.Button And MouseButtons.Left) = MouseButtons.Left AndAlso
                ModifierKeys = Nothing AndAlso SelectedNodes.Count <> 0 AndAlso SelectedNodes(0) IsNot Nothing Then

            ' The box is the system drag size centred on the press point, the same tolerance
            ' Windows uses before starting a drag.
            Dim dragSize = SystemInformation.DragSize

            dragBoxFromMouseDown = New Rectangle(New Point(CInt(e.X - dragSize.Width / 2),
                                                           CInt(e.Y - dragSize.Height / 2)),
                                 dragSize)
        Else
            dragBoxFromMouseDown = Rectangle.Empty
        End If

        myMouseDown(e)

        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' Handles selection for a press: Ctrl toggles rows in the multi-selection, Shift adds a range
    ''' from the anchor, and a plain click clears the multi-selection and either toggles a check
    ''' box, toggles expansion in the sign column, or selects the row.
    ''' </summary>
    Private Sub myMouseDown(e As MouseEventArgs)

        Dim clientPoint As New Point(e.X, e.Y)
        ' The mouse point is moved into content coordinates so it can be compared with the stored
        ' row rectangles.
        clientPoint.Offset(Me.HorizontalScroll.Value, Me.VerticalScroll.Value)

        Dim selectInd As Integer = -1
        ' The bottom edge counts as inside, so a point on a boundary between two rows hits the
        ' upper row, the first one found.
        For index = 0 To drawNodes.Count - 1
            If clientPoint.Y >= drawNodes.Keys(index).Y AndAlso
                 clientPoint.Y <= drawNodes.Keys(index).Bottom Then
                selectInd = index
                Exit For
            End If
        Next

        ' With no anchor yet, for example after a click on empty space, the current row becomes
        ' the anchor.
        If lastIndNode = -1 Then lastIndNode = SelectIndex

        If e.Button = Windows.Forms.MouseButtons.Left Then

            If MultiSelect AndAlso (fl_Cntrl OrElse fl_Shift) Then

                If selectInd = -1 Then
                    ' Empty space below the last row adds nothing to the selection.
                ElseIf fl_Cntrl Then

                    ' The first Ctrl click seeds the list with the anchor row, so the row that was
                    ' already selected stays part of the multi-selection.
                    If MultiSelectedIdList.Count = 0 AndAlso lastIndNode > -1 AndAlso
                        lastIndNode < drawNodes.Count Then
                        MultiSelectedIdList.Add(lastIndNode)
                    End If

                    If Not MultiSelectedIdList.Contains(selectInd) Then
                        MultiSelectedIdList.Add(selectInd)
                    Else
                        ' Ctrl-clicking the current row when the list holds more than two entries
                        ' removes it and moves the current row to the first entry left. With
                        ' exactly one entry nothing changes; in the remaining cases only the
                        ' clicked entry is removed.
                        If selectInd = SelectIndex AndAlso MultiSelectedIdList.Count > 2 Then
                            MultiSelectedIdList.Remove(selectInd)
                            SelectIndex = MultiSelectedIdList(0)
                        ElseIf selectInd = SelectIndex AndAlso MultiSelectedIdList.Count = 1 Then
                        Else
                            MultiSelectedIdList.Remove(selectInd)
                        End If

                    End If

                    Invalidate()
                Else
                    ' Shift adds the whole inclusive range between anchor and clicked row without
                    ' duplicates: anchor 2 and a click on 5 add 2, 3, 4 and 5.
                    Dim minId = Math.Min(lastIndNode, selectInd)
                    Dim maxId = Math.Max(lastIndNode, selectInd)

                    For index = minId To maxId
                        If Not MultiSelectedIdList.Contains(index) Then MultiSelectedIdList.Add(index)
                    Next
                    Invalidate()
                End If
                RaiseEvent MultiSelectChange(Me, New EventArgs)
            Else
                ' Remembers whether a multi-selection existed so the control repaints after
                ' clearing it, even when the current row stays the same.
                Dim selectMulti = MultiSelectedIdList.Count <> 0
                MultiSelectedIdList.Clear()
                If selectInd > -1 Then
                    ' A row's check box area is tested before the sign column, so a click in the
                    ' box never changes selection or expansion.
                    If drawNodes.Values(selectInd).CheckedRectagle.Contains(clientPoint) Then
                        ' A null value is drawn unchecked, so a click checks it.
                        drawNodes.Values(selectInd).mNode("checked") = IsDBNull(drawNodes.Values(selectInd).mNode("checked")) OrElse Not drawNodes.Values(selectInd).mNode("checked")
                        CreateBuffer()
                        RaiseEvent CheckedChange(Me, New NodeNewEventArgm(drawNodes.Values(selectInd).mNode))
                    Else

                        'проверка при сворачивании
                        Dim rc = New Rectangle(drawNodes.Keys(selectInd).Location,
                                               New Size(SING_SIZE, drawNodes.Keys(selectInd).Height))

                        If rc.Contains(clientPoint) Then 'Изменение состояния нода (свернут/разврет)
                            ' CollapseBegin fires before the flag flips and CollapseChange after
                            ' the rebuild, so handlers can prepare the child rows before they are
                            ' laid out.
                            Dim nodNew = drawNodes(drawNodes.Keys(selectInd)).mNode
                            RaiseEvent CollapseBegin(Me, New NodeNewEventArgm(nodNew))
                            nodNew("expand") = Not nodNew("expand")
                            CreateBuffer()
                            RaiseEvent CollapseChange(Me, New NodeNewEventArgm(nodNew))
                        End If

                        ' Clicking the current row again does not go through SelectIndex, so only
                        ' MultiSelectChange is raised.
                        If selectInd <> SelectIndex Then
                            SelectIndex = selectInd
                        Else
                            RaiseEvent MultiSelectChange(Me, New EventArgs)
                        End If
                    End If

                End If

                If selectMulti Then Invalidate()
            End If

        End If
        ' The clicked row, or -1 for empty space, becomes the anchor for the next Shift or Ctrl
        ' click.
        lastIndNode = selectInd
    End Sub

    ''' <summary>
    ''' With the left button held, tracks the distance moved and chooses between an external drag,
    ''' starting an internal move, or updating the move pointer.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ' Distance is measured as the larger of the x and y offsets: moving by (5, -9) gives
            ' 9, which passes the 8 px threshold.
            Dim p = e.Location - downPoint
            deltaMove = Math.Max(deltaMove, Math.Abs(p.X))
            deltaMove = Math.Max(deltaMove, Math.Abs(p.Y))

            ' Leaving the armed drag box hands the selected rows to Windows drag and drop;
            ' DoDragDrop blocks until the drop ends, after which the press no longer counts as
            ' held.
            If SupportDrag AndAlso dragBoxFromMouseDown <> Rectangle.Empty AndAlso
                Not dragBoxFromMouseDown.Contains(e.Location) Then

                Try
                    DoDragDrop(New DropData(Me, SelectedNodes), DragDropEffects.All)
                    fl_Down = False
                Catch ex As Exception
                End Try
            Else
                ' An internal move begins once while the button is held and the threshold is
                ' reached; later mouse moves only recompute the insert point.
                If (fl_Down AndAlso Not fl_Move) And deltaMove >= MOVE_DELTA Then

                    If MovedNodes Then 'Перемещение нодов
                        fl_Move = True
                        RaiseEvent MovedNodesBegin(Me, New EventArgs)
                    End If


                ElseIf fl_Move Then

                    CalculatePointMoves(e.Location)

                End If
            End If
        End If

        MyBase.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' Delegate used to run the timer handler again on the UI thread.
    ''' </summary>
    Private Delegate Sub DLGT_EVENT(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Auto-scroll zones in client coordinates: a band one row high at the top or bottom edge that
    ''' is active while a dragged node is held there.
    ''' </summary>
    Private rectMoveUp As Rectangle = Nothing
    Private rectMoveDown As Rectangle = Nothing
    Private fl_scrollMove As Boolean = False

    ''' <summary>
    ''' Scrolls one row height per tick towards the active zone during a move.
    ''' </summary>
    Private Sub tmrMove_Tick(sender As Object, ByVal e As EventArgs)
        If fl_Move Then
            ' System.Timers.Timer raises Elapsed on a pool thread, so the handler is invoked again
            ' on the control's thread before it touches the scroll bar.
            If Me.InvokeRequired Then
                Dim d = New DLGT_EVENT(AddressOf tmrMove_Tick)
                Me.Invoke(d, New Object() {sender, e})
            Else
                ' Scrolling down is capped at Maximum minus the control height: with value 40 and
                ' row height 23 the target is 63, unless that is past the cap.
                Dim scrolValue As Integer = Me.VerticalScroll.Value + ItemHeight

                If Not rectMoveDown.IsEmpty Then
                    If scrolValue > Me.VerticalScroll.Maximum - Me.Height Then scrolValue = Me.VerticalScroll.Maximum - Me.Height

                    If scrolValue > Me.VerticalScroll.Value Then
                        Me.VerticalScroll.Value = scrolValue
                        Me.PerformLayout()
                        Me.Invalidate()
                    End If

                ElseIf Not rectMoveUp.IsEmpty Then
                    ' Scrolling up stops at 0; the scroll bar is written and the view repainted
                    ' only if the value really changes.
                    scrolValue = Me.VerticalScroll.Value - ItemHeight
                    If scrolValue < 0 Then scrolValue = 0
                    If scrolValue <> Me.VerticalScroll.Value Then
                        Me.VerticalScroll.Value = scrolValue
                        Me.PerformLayout()
                        Me.Invalidate()
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Updates the auto-scroll zones from the client position, then finds the insert point and
    ''' target parent from the content position, and repaints only when one of them changed.
    ''' </summary>
    Private Sub CalculatePointMoves(location As Point)
        Dim rc_location = location

        ' rc_location keeps the client position for the edge zones, and location becomes the
        ' content position used against row rectangles.
        location.Offset(Me.HorizontalScroll.Value, Me.VerticalScroll.Value)
        If Me.VerticalScroll.Value <> 0 Then
            Dim flChanged = False

            ' The top zone is active only when the view is already scrolled down and the pointer
            ' is within the first row height of the client area.
            If rc_location.Y <= ItemHeight Then
                flChanged = rectMoveUp.IsEmpty
                rectMoveUp = New Rectangle(New Point(0, 0), New Size(Me.Width, ItemHeight))
            Else
                flChanged = Not rectMoveUp.IsEmpty
                rectMoveUp = Nothing
            End If
            If flChanged Then Me.Invalidate()
        Else
            If Not rectMoveUp.IsEmpty Then
                rectMoveUp = Nothing
                Me.Invalidate()
            End If
        End If

        If Me.VerticalScroll.Visible Then

            Dim flChanged As Boolean = False
            ' The bottom zone needs the pointer within the last row height (above any horizontal
            ' scroll bar) and content still below the pointer's content position.
            If rc_location.Y >= Me.Height - ItemHeight AndAlso
                     (Me.VerticalScroll.Maximum - ItemHeight -
                     If(Me.HorizontalScroll.Visible, SystemInformation.HorizontalScrollBarHeight, 0)) > location.Y Then
                flChanged = rectMoveDown.IsEmpty
                rectMoveDown = New Rectangle(New Point(0, Me.Height - ItemHeight -
                                        If(Me.HorizontalScroll.Visible, SystemInformation.HorizontalScrollBarHeight, 0)),
                                             New Size(Me.Width, ItemHeight))
            Else
                flChanged = Not rectMoveDown.IsEmpty
                rectMoveDown = Nothing
            End If
            If flChanged Then Me.Invalidate()
        End If


        Dim pointNew As Point = Nothing
        Dim parentMoveIdNew = -1

        ' No insert point is set when the pointer is over the moved row itself or over one of its
        ' descendants, which blocks dropping a node into its own subtree.
        Dim idNode = GetIndex(location)
        If idNode > -1 Then
            Dim nodeItem = drawNodes.Values(idNode)
            Dim rect = drawNodes.Keys(idNode)

            If idNode = SelectIndex OrElse IsChildrenNod(SelectIndex, idNode) Then
                'Не верное перемещение
            ElseIf location.X > nodeItem.TextRectagle.X + SING_SIZE Then
                ' Pointing more than 12 px right of a row's text start makes that row the new
                ' parent; the line starts 4 px left of its text at the row's bottom.
                parentMoveIdNew = idNode
                pointNew = New Point(nodeItem.TextRectagle.X - 4, rect.Bottom)

            Else
                'Проверка вложенности  
                For prNodId = idNode - 1 To 0 Step -1
                    ' Otherwise the target parent is the nearest row above whose id equals this
                    ' row's parentId, so the node would become a sibling of the pointed row.
                    If nodeItem.mNode("parentId") = drawNodes.Values(prNodId).mNode("id") Then
                        parentMoveIdNew = prNodId
                        Exit For
                    End If
                Next

                ' Top half of a row means inserting before it; bottom half means inserting after
                ' it.
                If location.Y < rect.Top + rect.Height / 2 Then
                    ' В свенрнутом состоянии перемещение над парентом
                    pointNew = New Point(rect.X + SING_SIZE, rect.Top)
                Else

                    pointNew = New Point(rect.X + SING_SIZE, rect.Bottom)

                    ' If the row is expanded with visible children, inserting after it moves the
                    ' line below its whole subtree: to the first following row at or left of its
                    ' indent, or below the last row if the subtree runs to the end.
                    If idNode + 1 < drawNodes.Count AndAlso drawNodes.Keys(idNode + 1).X > rect.X Then

                        Dim fl_ch As Boolean = False

                        For index = idNode + 1 To drawNodes.Count - 1
                            If drawNodes.Keys(index).X <= drawNodes.Keys(idNode).X Then
                                fl_ch = True
                                pointNew.Y = drawNodes.Keys(index).Y

                                Exit For
                            End If
                        Next

                        If Not fl_ch Then pointNew.Y = drawNodes.Keys(drawNodes.Count - 1).Bottom
                    End If

                End If
            End If
        Else
            ' Over empty space the line goes above the first row when the pointer is at or above
            ' it, otherwise below the last row.
            If drawNodes.Count <> 0 Then
                If location.Y <= drawNodes.Keys(0).Y Then
                    pointNew = New Point(drawNodes.Keys(0).X + SING_SIZE, drawNodes.Keys(0).Y)
                Else
                    pointNew = New Point(drawNodes.Keys(0).X + SING_SIZE, drawNodes.Keys(drawNodes.Count - 1).Bottom)
                End If
            End If
        End If


        ' Repaints only on a change, because this runs for every mouse move during a drag.
        If pointNew <> movePoint OrElse parentMoveId <> parentMoveIdNew Then
            movePoint = pointNew
            parentMoveId = parentMoveIdNew
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Scans rows after curentId and returns the index just before the first row indented no deeper
    ''' than parentId's row, or the last index if all following rows are deeper; it returns -1 when
    ''' curentId is the last row.
    ''' </summary>
    Private Function GetNextChildrenNode(parentId As Integer, curentId As Integer) As Integer
        Dim result = -1
        Dim parentX = drawNodes.Keys(parentId).X


        Dim fl_invalidate As Boolean = False
        For index = curentId + 1 To drawNodes.Count - 1
            If drawNodes.Keys(index).X <= parentX Then
                Return index - 1
            Else
                fl_invalidate = True
            End If
        Next

        If fl_invalidate Then Return drawNodes.Count - 1

        Return result
    End Function


    ''' <summary>
    ''' True when pNod is an ancestor of cNod, found by walking cNod's parentId chain through table
    ''' lookups until a root (parentId 0) or a missing parent ends it.
    ''' </summary>
    Private Function IsChildrenNod(pNod As DataRow, cNod As DataRow) As Boolean

        If cNod("parentId") = 0 Then
            Return False
        End If

        If cNod("parentId") = pNod("id") Then
            Return True
        End If

        While True
            Dim nods = _tableNodes.Select("id=" & cNod("parentId"))
            If nods.Count = 0 Then Return False
            cNod = nods(0)

            If cNod("parentId") = 0 Then Return False
            If cNod("parentId") = pNod("id") Then Return True
        End While
        Return False
    End Function

    ''' <summary>
    ''' Same test for two draw indices; both must be valid indices into drawNodes.
    ''' </summary>
    Private Function IsChildrenNod(pNod As Integer, cNod As Integer) As Boolean
        Return IsChildrenNod(drawNodes.Values(pNod).mNode, drawNodes.Values(cNod).mNode)
    End Function

    ''' <summary>
    ''' Sets the moved node's parentId and position, and renumbers the other children of the new
    ''' parent so that positions stay 0-based and gapless around the inserted node.
    ''' </summary>
    Private Sub SetNewPositionFromMove(nod As DataRow)
        Dim parentId As Integer

        If parentMoveId = -1 Then
            parentId = 0
        Else
            parentId = drawNodes.Values(parentMoveId).mNode("id")
        End If


        ' The first value is the target row's layout rectangle and the second its text rectangle;
        ' with no target parent both are empty.
        Dim rectTxtParent As Rectangle = If(parentMoveId <> -1, drawNodes.Keys(parentMoveId), Nothing)
        Dim rectParent As Rectangle = If(parentMoveId <> -1, drawNodes.Values(parentMoveId).TextRectagle, Nothing)
        ' Siblings under the new parent, excluding the moved node, in current position order.
        Dim donels = _tableNodes.Select(String.Format("parentId={0} and id<>{1}", parentId, nod("id")), "position")


        ' The insert point lies in the target parent's own row band at or right of its text start
        ' minus 4, which is where the pointer for the become-a-child case is placed, so the node
        ' becomes the first child: siblings go to 1..n and the node to 0.
        If movePoint.Y >= rectTxtParent.Top AndAlso movePoint.Y <= rectTxtParent.Bottom AndAlso movePoint.X >= rectParent.X - 4 Then

            For index = 0 To donels.Count - 1
                donels(index)("position") = index + 1
            Next

            nod("parentId") = parentId
            nod("position") = 0
        Else
            Dim position As Integer = 0

            For index = 0 To donels.Count - 1
                donels(index)("position") = index
            Next

            ' Siblings are first compacted to 0..n-1, then visible siblings are scanned in draw
            ' order. A sibling whose band holds the pointer gives its position (top half) or
            ' position+1 (bottom half); otherwise the last scanned sibling's position is kept, or
            ' 1 when there is a single sibling.
            For index = 0 To drawNodes.Count - 1
                If drawNodes.Values(index).mNode("id") <> nod("id") AndAlso
                  drawNodes.Values(index).mNode("parentId") = parentId Then
                    Dim rc = drawNodes.Keys(index)

                    If movePoint.Y >= rc.Top AndAlso movePoint.Y <= rc.Bottom Then
                        If movePoint.Y < rc.Top + rc.Height / 2 Then
                            position = drawNodes.Values(index).mNode("position")
                        Else
                            position = drawNodes.Values(index).mNode("position") + 1
                        End If
                        Exit For
                    Else
                        If donels.Count = 1 Then
                            position = 1
                        Else
                            position = drawNodes.Values(index).mNode("position")
                        End If
                    End If
                End If
            Next

            ' Position 0 inserts in front of all siblings.
            If position = 0 Then
                For index = 0 To donels.Count - 1
                    donels(index)("position") = index + 1
                Next

                nod("parentId") = parentId
                nod("position") = 0
            Else
                ' Siblings at or after the chosen position move up by one. Example: A 0, B 1, C 2
                ' with the pointer in B's lower half gives position 2, so C becomes 3 and the node
                ' takes 2.
                For index = 0 To donels.Count - 1
                    If index < position Then
                        donels(index)("position") = index
                    Else
                        donels(index)("position") = index + 1
                    End If
                Next

                nod("parentId") = parentId
                nod("position") = position
            End If

        End If
    End Sub


    ''' <summary>
    ''' Serialises the row's parentId, id, caption and position to indented JSON; if reading a
    ''' column fails, the exception message is returned instead.
    ''' </summary>
    Function NodToString(nod As DataRow) As String
        Try
            Dim st = New Dictionary(Of String, Object) From {
                {"parentId", nod("parentId")},
                {"id", nod("id")},
                {"caption", nod("caption")},
                {"position", nod("position")}
            }
            Return Newtonsoft.Json.JsonConvert.SerializeObject(
                 st, Newtonsoft.Json.Formatting.Indented)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Escape during a move cancels it without touching the table; Ctrl and Shift presses set the
    ''' modifier flags; Ctrl+A with multi-select on expands every row and then selects all drawn
    ''' rows.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        Try
            If e.KeyCode = Windows.Forms.Keys.Escape AndAlso fl_Down AndAlso fl_Move Then
                fl_Move = False
                fl_Down = False
                MultiSelectedIdList.Clear()
                Invalidate()
            ElseIf e.KeyCode = Keys.ControlKey Then
                fl_Cntrl = True
            ElseIf e.KeyCode = Keys.ShiftKey Then
                fl_Shift = True
            ElseIf MultiSelect AndAlso fl_Cntrl AndAlso e.KeyCode = Keys.A Then 'Выделение всех нодов
                ' Every row is expanded first so that the whole table is laid out, making every
                ' draw index 0..count-1 stand for a real row.
                MultiSelectedIdList.Clear()
                For Each npod As DataRow In _tableNodes.Rows
                    npod("expand") = True
                Next
                CreateBuffer()

                For index = 0 To drawNodes.Count - 1
                    MultiSelectedIdList.Add(index)
                Next

                Invalidate()
                RaiseEvent MultiSelectChange(Me, New EventArgs)
            End If
        Catch ex As Exception
            LogComponent.Write(ex, Me)
        End Try

        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Releasing a modifier clears its flag. Arrow keys move the selection on key up, and only when
    ''' no press, move or modifier is active; the SelectIndex setter clamps at both ends.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        If e.KeyCode = Keys.ControlKey Then
            fl_Cntrl = False
            Invalidate()
        ElseIf e.KeyCode = Keys.ShiftKey Then
            fl_Shift = False
            Invalidate()
        ElseIf Not fl_Down AndAlso Not fl_Move AndAlso Not fl_Cntrl AndAlso Not fl_Shift Then
            If e.KeyCode = Keys.Down Then
                SelectIndex += 1
            ElseIf e.KeyCode = Keys.Up Then
                SelectIndex -= 1
            End If
        End If
        MyBase.OnKeyUp(e)
    End Sub

    ''' <summary>
    ''' Focus loss ends any press or move and forgets modifiers, since their key-up may go to
    ''' another control.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        fl_Move = False
        fl_Down = False
        fl_Cntrl = False
        fl_Shift = False
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub

    ''' <summary>
    ''' Linear search by id through the drawn rows; true only when the row is currently laid out.
    ''' </summary>
    Private Function IsNodVisible(nod As DataRow) As Boolean
        For Each itm In drawNodes
            If itm.Value.mNode("id") = nod("id") Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region "CalculateSize"
    ''' <summary>
    ''' Lays out all roots in position order, starting from the top-left padding, and adds padding
    ''' to the total. The result becomes AutoScrollMinSize, which sizes the scroll bars and the
    ''' buffer bitmap.
    ''' </summary>
    Private Function CalculateSize() As Size
        Dim result As Size = Nothing

        Dim x = Me.Padding.Left
        Dim y = Me.Padding.Top

        ' A 1x1 bitmap supplies a Graphics object only for text measurement.
        Using backMap = New Bitmap(1, 1)
            Using gr = Graphics.FromImage(backMap)
                gr.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

                For Each nod In GetNodes()
                    Dim size = GetMaxSizeFromNode(nod, gr, 0, x, y)
                    result.Width = Math.Max(result.Width, size.Width)
                    result.Height += size.Height
                Next

            End Using
        End Using
        result.Width += Me.Padding.Left + Me.Padding.Right
        result.Height += Me.Padding.Top + Me.Padding.Bottom

        Me.AutoScrollMinSize = New Size(result.Width, result.Height)
        Return result

    End Function

    ''' <summary>
    ''' Adds this row's rectangle at (x, y), advances y by the row height through the ByRef
    ''' argument, and recurses into children one indent further right when the row is expanded. It
    ''' returns the widest right edge and total height of the subtree.
    ''' </summary>
    Private Function GetMaxSizeFromNode(nod As DataRow, gr As Graphics, indent As Integer, x As Integer, ByRef y As Integer) As Size
        ' Row height is one line of text in the current font plus 4 px; the item height is raised
        ' to it, so a large font overrides a smaller ItemHeight set earlier.
        Dim heightRow As Integer = CInt(Math.Floor(gr.MeasureString("9", Me.Font).Height + TEXT_PADDIND))

        If nod Is Nothing Then
            Return New Size(ImageItemSize.Width + 4, heightRow)
        End If

        If mItemHeight < heightRow Then mItemHeight = heightRow

        ' Width is the caption width plus 8 px, plus the sign column, plus any extra caption width
        ' a subclass reports; icons and the check box add their widths plus 4 px each.
        Dim widthTxt = gr.MeasureString(CType(nod("caption"), String), Me.Font).Width + 8 + SING_SIZE + AddedCaptionWidth(nod, gr, Me.Font)
        If GetNodesCount(nod) <> 0 Then
            If ImageItemParent IsNot Nothing Then widthTxt += ImageItemSize.Width + 4
        Else
            If ImageItemChildren IsNot Nothing Then widthTxt += ImageItemSize.Width + 4
        End If
        If CheckedMode Then widthTxt += CheckedSize.Width + 4

        ' Insertion order here is the display order, and every draw index depends on it.
        drawNodes.Add(New Rectangle(x, y, CInt(widthTxt), mItemHeight), New NodeDrawItem(nod))

        y += mItemHeight
        Dim rc = New Size(CInt(widthTxt + x), mItemHeight)

        x += IndetChildrenNode

        ' Children of a collapsed row are skipped, so they get no rectangle and no draw index.
        If CType(nod("expand"), Boolean) Then
            For Each nodChl In GetNodes(nod)
                Dim size = GetMaxSizeFromNode(nodChl, gr, indent + IndetChildrenNode, x, y)
                rc.Width = Math.Max(rc.Width, size.Width)
                rc.Height += size.Height
            Next
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Override point reporting the width of the extra content drawn by DrawAddedCaption; the base
    ''' version reports 0.
    ''' </summary>
    Protected Overridable Function AddedCaptionWidth(nod As DataRow, gr As Graphics, font As Font) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Roots are the rows whose parentId is 0, ordered by position; children are found by parentId.
    ''' </summary>
    Private Function GetNodes() As DataRow()
        Return _tableNodes.Select("parentId=0", "position")
    End Function

    Private Function GetNodes(nod As DataRow) As DataRow()
        Return _tableNodes.Select("parentId=" & nod("id"), "position")
    End Function

    Private Function GetNodesCount() As Integer
        Return _tableNodes.Select("parentId=0").Count
    End Function

    Private Function GetNodesCount(nod As DataRow) As Integer
        Return _tableNodes.Select("parentId=" & nod("id")).Count
    End Function
#End Region

#Region "AddNode"
    ''' <summary>
    ''' Appends a new root at the end of the roots, with a caption numbered from the row count (5
    ''' rows give "Новый элемент 6"). The id comes from the table when the row is added.
    ''' </summary>
    Public Function AddNode(Optional ifCreateBuffer As Boolean = True) As Integer
        Dim row = _tableNodes.NewRow
        row("caption") = "Новый элемент " & (_tableNodes.Rows.Count + 1)
        row("position") = _tableNodes.Select("parentId=0").Count
        _tableNodes.Rows.Add(row)
        ' The first rebuild gives the new row a draw index, MovedMultiSelect shifts stored indices
        ' at or after it so they keep pointing at the same rows, and the second rebuild redraws
        ' with the adjusted selection.
        If ifCreateBuffer Then
            CreateBuffer()
            MovedMultiSelect(row("id"))
            CreateBuffer()
        End If

        Return row("id")
    End Function

    ''' <summary>
    ''' Appends a child at the end of the given parent's children; its position is the number of
    ''' children before it.
    ''' </summary>
    Public Function AddNode(parentId As Integer, caption As String, Optional ifCreateBuffer As Boolean = True) As Integer
        Dim row = _tableNodes.NewRow
        row("caption") = caption
        row("parentId") = parentId
        row("position") = _tableNodes.Select("parentId=" & parentId).Count
        _tableNodes.Rows.Add(row)
        If ifCreateBuffer Then
            CreateBuffer()
            MovedMultiSelect(row("id"))
            CreateBuffer()
        End If

        Return row("id")
    End Function


    ''' <summary>
    ''' Adds a row with a given id, expanded, unchecked and with foreColor -1, passing values in
    ''' column order. An exception from the add, such as a duplicate id, is swallowed and the
    ''' rebuild still runs.
    ''' </summary>
    Public Sub AddNode(id As Integer, parentId As Integer, position As Integer, caption As String,
                       Optional ifCreateBuffer As Boolean = True)
        Try
            _tableNodes.Rows.Add(New Object() {id, parentId, position, caption, True, False, -1})
        Catch ex As Exception
        End Try

        If ifCreateBuffer Then
            CreateBuffer()
            MovedMultiSelect(id)
            CreateBuffer()
        End If
    End Sub

    'Сделать сдвиг мультивыделения при добавлении/перемещении нода 
    Private Sub MovedMultiSelect(id As Integer)
        ' Example: the new row lands at draw index 3, the multi-selection {1, 4} becomes {1, 5},
        ' and a current index of 3 becomes 4.
        Dim ind = GetDrawIndex(id)
        If ind > -1 Then
            For index As Integer = 0 To MultiSelectedIdList.Count - 1
                If MultiSelectedIdList(index) >= ind Then
                    MultiSelectedIdList(index) += 1
                End If
            Next
        End If

        If ind > -1 AndAlso SelectIndex >= ind Then SelectIndex += 1
    End Sub

    ''' <summary>
    ''' Returns the row whose band holds the point, or Nothing; with fromTextOnly, a point left of
    ''' the row's text start also returns Nothing.
    ''' </summary>
    Public Function HitTest(location As Point, Optional fromTextOnly As Boolean = False) As DataRow
        ' AutoScrollPosition is negative when scrolled, so subtracting it converts the client
        ' point to content coordinates: with 50 px scrolled, client y 10 becomes 60.
        location -= ScrollToControl(Me)

        For Each nod As KeyValuePair(Of Rectangle, NodeDrawItem) In drawNodes
            If nod.Key.Y <= location.Y AndAlso nod.Key.Bottom >= location.Y Then
                If fromTextOnly Then
                    If location.X >= nod.Value.TextRectagle.X Then
                        Return nod.Value.mNode
                    Else
                        Return Nothing
                    End If
                Else
                    Return nod.Value.mNode
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same search as HitTest, returning the row's layout rectangle, or its text rectangle when
    ''' fromTextOnly is set; both are in content coordinates.
    ''' </summary>
    Public Function HitTestRectangle(location As Point, Optional fromTextOnly As Boolean = False) As Rectangle
        location -= ScrollToControl(Me)

        For Each nod As KeyValuePair(Of Rectangle, NodeDrawItem) In drawNodes
            If nod.Key.Y <= location.Y AndAlso nod.Key.Bottom >= location.Y Then
                If fromTextOnly Then
                    If location.X >= nod.Value.TextRectagle.X Then
                        Return nod.Value.TextRectagle
                    Else
                        Return Nothing
                    End If
                Else
                    Return nod.Key
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the drawn item under the point, including its stored hit rectangles, or Nothing over
    ''' empty space.
    ''' </summary>
    Public Function HitTestNode(location As Point) As NodeDrawItem
        location -= ScrollToControl(Me)
        For Each nod As KeyValuePair(Of Rectangle, NodeDrawItem) In drawNodes
            If nod.Key.Y <= location.Y AndAlso nod.Key.Bottom >= location.Y Then
                Return nod.Value
            End If
        Next

        Return Nothing
    End Function

    Public Function DrawNodesCount() As Integer
        Return drawNodes.Count
    End Function

    ''' <summary>
    ''' Out-of-range indices return Nothing instead of throwing.
    ''' </summary>
    Public Function GetDrawNode(index As Integer) As NodeDrawItem
        If index < 0 OrElse index >= drawNodes.Count Then Return Nothing
        Return drawNodes.Values(index)
    End Function

    ''' <summary>
    ''' Draw index for a row id, or -1 when the row is not currently laid out.
    ''' </summary>
    Public Function GetDrawIndex(id As Integer) As Integer
        For index As Integer = 0 To drawNodes.Values.Count - 1
            If drawNodes.Values(index).mNode("id") = id Then
                Return index
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Sets every descendant's checked value to the given state, and the row itself only when
    ''' isParentCheckChange is true, then rebuilds and raises CheckedChange once for the row.
    ''' </summary>
    Public Sub SetCheckedChildren(row As DataRow, checked As Boolean, Optional isParentCheckChange As Boolean = False)
        Try
            If isParentCheckChange Then
                row("checked") = checked
            End If
            SetCheckedFromChildren(row, checked)
            CreateBuffer()
            RaiseEvent CheckedChange(Me, New NodeNewEventArgm(row))


        Catch ex As Exception
            Debug.WriteLine(String.Format("!!!Error TreeViewNew, SetCheckedChildren: {0};{1}{2}",
                                         ex.Message, vbCrLf, ex.StackTrace))
        End Try
    End Sub

    ''' <summary>
    ''' Recursively visits all descendants through the row's own table, not through the drawn rows,
    ''' so collapsed children change too.
    ''' </summary>
    Private Sub SetCheckedFromChildren(row As DataRow, checked As Boolean)
        Dim rowsChildren = row.Table.Select("parentId=" & row("id"))
        For Each r In rowsChildren
            r("checked") = checked
            SetCheckedFromChildren(r, checked)
        Next
    End Sub


#End Region

#Region "EditLabel"
    ''' <summary>
    ''' Commits the editor text to the current row's caption and raises EndEdit; text that is empty
    ''' after trimming is discarded and the old caption stays.
    ''' </summary>
    Private Sub EndEditLabel()

        If txt_label.Visible AndAlso SelectIndex >= 0 Then
            txt_label.Visible = False

            Dim s = txt_label.Text.Trim
            If s.Count <> 0 Then
                drawNodes.Values(SelectIndex).mNode("caption") = s
                CreateBuffer()
                RaiseEvent EndEdit(Me, New TreeCaption_EventArgm(s,
                                                                drawNodes.Values(SelectIndex).mNode))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Places the caption editor over the current row's text, from the text start to the buffer's
    ''' right edge minus padding, loads the caption, raises BeginEdit and focuses the editor with
    ''' all text selected.
    ''' </summary>
    Public Sub StartEditLabel()
        MultiSelectedIdList.Clear()
        Invalidate()

        If SelectIndex < 0 Then Return


        Dim drawNode = drawNodes.Values(SelectIndex)
        Dim rectText = drawNode.TextRectagle
        ' Only the vertical scroll offset is applied to the stored content rectangle to place the
        ' editor in client coordinates.
        rectText.Offset(0, ScrollToControl(Me).Y)
        rectText.Width = buffer.Width - Me.Padding.Right - rectText.X

        txt_label.Location = New Point(rectText.X, CInt(rectText.Y + (rectText.Height / 2 - txt_label.Height / 2)))
        txt_label.Width = rectText.Width

        txt_label.Text = drawNode.mNode("caption")
        RaiseEvent BeginEdit(Me, New TreeCaption_EventArgm(txt_label.Text, drawNode.mNode))

        txt_label.Visible = True
        txt_label.Focus()
        txt_label.SelectAll()

    End Sub

    ''' <summary>
    ''' Leaving the editor commits it the same way Enter does.
    ''' </summary>
    Private Sub txt_label_LostFocus(sender As Object, e As EventArgs) Handles txt_label.LostFocus
        EndEditLabel()
    End Sub

    ''' <summary>
    ''' Enter commits, and suppressing the key press keeps the Enter key from reaching the text box.
    ''' Escape only hides the editor.
    ''' </summary>
    Private Sub txt_label_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_label.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            e.Handled = True
            EndEditLabel()
        ElseIf e.KeyCode = Keys.Escape Then
            e.Handled = True
            ' The editor is hidden before focus moves away, so the LostFocus handler finds it
            ' invisible and does not commit the cancelled text.
            txt_label.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Returning focus to the tree after editing lets arrow and modifier keys reach it again.
    ''' </summary>
    Private Sub txt_label_VisibleChanged(sender As Object, e As EventArgs) Handles txt_label.VisibleChanged
        If Not txt_label.Visible Then Focus()
    End Sub

    ''' <summary>
    ''' A double click on a row's text, not its sign or icons, closes any open edit, selects the row
    ''' and opens the editor if editing is allowed.
    ''' </summary>
    Private Sub TreeViewNew_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick

        Dim n = HitTest(e.Location, True)
        If n IsNot Nothing Then
            If txt_label.Visible Then EndEditLabel()
            SelectNode = n

            If EditableLabel Then StartEditLabel()
        End If
    End Sub
#End Region

#Region "Sort"
    ''' <summary>
    ''' Reorders the children of parentId and all their descendants by the given column, rebuilds,
    ''' then restores the current row and the multi-selection by row identity, since their draw
    ''' indices may have moved.
    ''' </summary>
    Public Sub Sort(parentId As Integer, Optional fieldName As String = "caption", Optional isDesk As Boolean = False)
        Dim seletRow = SelectNode
        ' Rows are captured before sorting; an empty multi-selection maps to an empty array so
        ' that SelectedNodes' single-row fallback is not added as a multi-selection.
        Dim multiRows = If(MultiSelectedIdList.Count = 0, {}, SelectedNodes)
        Sorted(parentId, fieldName, isDesk)
        CreateBuffer()
        MultiSelectedIdList.Clear()
        For Each row In multiRows
            MultiSelectedIdList.Add(GetDrawIndex(row("id")))
        Next
        SelectNode = seletRow
    End Sub

    ''' <summary>
    ''' Sorts siblings with the DataTable sort expression, reverses them for descending order,
    ''' writes positions 0..n-1 and recurses into every child.
    ''' </summary>
    Private Sub Sorted(parentId As Integer, fieldName As String, isDesk As Boolean)
        Dim rows = _tableNodes.Select("parentId=" & parentId, fieldName)
        If isDesk = True Then
            Array.Reverse(rows)
        End If

        For index = 0 To rows.Count - 1
            rows(index)("position") = index
            ' Recursion covers collapsed subtrees too, because rows are read from the table and
            ' not from the drawn rows.
            Sorted(rows(index)("id"), fieldName, isDesk)
        Next
    End Sub

#End Region

End Class
End Namespace
