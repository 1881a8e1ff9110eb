' Draws a tab-strip header as a user control. Caption tabs sit on the left, followed by an
' optional add button, a group of icon buttons and, when space runs short, a pair of slider
' squares at the right edge. All drawing goes into an off-screen bitmap in Redraw, which also
' rebuilds the rectangle arrays that the mouse handlers hit-test, so hover, tooltips and clicks
' act on the layout of the last redraw. Property setters, list and palette changes, resizes and
' hover changes call Redraw, mostly through NewBuffer, while OnPaint only copies the bitmap.
' Clicking an inactive tab goes through ActiveTabId, which raises SelectTabChange, and clicking an
' enabled icon button raises SpecButtonClick.
Imports EvdeFen.Toolkit.TabsList
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace Toolkit
<ToolboxBitmap(GetType(RgTabHeader), "EvdeFen.RgTabControl.bmp")>
Public Class RgTabHeader : Inherits UserControl

    ''' <summary>
    ''' Each visible tab starts from this width before its caption is measured, and MaxWidthTab
    ''' never goes below it.
    ''' </summary>
    Public Const TAB_MIN_WIDTH As Integer = 50 ' Минимальная длина вкладки
    ''' <summary>
    ''' The add button and the icon buttons use a 22x22 box, and icons are drawn inset to 16x16
    ''' inside it.
    ''' </summary>
    Private Const TAB_SPECBUTTON_WIDTH As Integer = 22 ' Ширина
    Private Const TAB_SPECBUTTON_HEIHT As Integer = 22 ' Высота
    ''' <summary>
    ''' Raised only from the ActiveTabId setter, after the active tab has actually changed and the
    ''' header has been redrawn.
    ''' </summary>
    Public Event SelectTabChange As EventHandler(Of TabHeaderEventArgs)
    Public Event SpecButtonClick As EventHandler(Of SpecButtonEventArgs)
    Private WithEvents toolTip As ToolTip
    ''' <summary>
    ''' ListChange from this list and from specButtonsList both go to OnGlobalPaletteChange, so any
    ''' edit to either list redraws the header.
    ''' </summary>
    Private WithEvents tabList As New TabsList
    Private WithEvents specButtonsList As New SpecButtonList
#Region "Perm Prop"
    ''' <summary>
    ''' Carries the index, within the tab list, of the tab that has just become active.
    ''' </summary>
    Public Class TabHeaderEventArgs : Inherits EventArgs
        Public ReadOnly tabId As Integer
        Public Sub New(tabId As Integer)
            Me.tabId = tabId
        End Sub
    End Class
    ''' <summary>
    ''' btnId is the button's index in the icon list, tabId is the tab active at click time, and
    ''' bounds is the button's rectangle from the last redraw, in control coordinates.
    ''' </summary>
    Public Class SpecButtonEventArgs : Inherits EventArgs
        Public ReadOnly btnId As Integer
        Public ReadOnly tabId As Integer
        Public ReadOnly button As SpecButton
        Public ReadOnly bounds As Rectangle
        Public Sub New(tabId As Integer, btnId As Integer, button As SpecButton, bounds As Rectangle)
            Me.tabId = tabId : Me.btnId = btnId : Me.button = button : Me.bounds = bounds
        End Sub
    End Class
    ''' <summary>
    ''' Gap in pixels put before each icon button when there is more than one; MarginButton keeps it
    ''' within 0..25.
    ''' </summary>
    Private _MarginButton As Integer = 5
    Private _headerStyle As Enums.Style = Enums.Style.Alternative
    Private _headerColor As Color = Color.Empty
    Private _activeTabStyle As Enums.Style = Enums.Style.Dark
    Private _activeTabColor As Color = Color.Empty
    Private _maxWidthTab As Integer = 250
    Private _tapPadding As Integer = 6
    Private deltaMove As Integer = Nothing
    ''' <summary>
    ''' Caption layout: centred vertically and left-aligned within the tab's text rectangle.
    ''' </summary>
    Private ReadOnly sf_lc As StringFormat = New StringFormat() With {.LineAlignment = StringAlignment.Center, .Alignment = StringAlignment.Near}
    ''' <summary>
    ''' Nothing for a Boolean is False, so there is no add button until the property is set.
    ''' </summary>
    Private _addButton As Boolean = Nothing

#End Region
    ''' <summary>
    ''' Off-screen image of the whole control, rebuilt by Redraw and copied by OnPaint.
    ''' </summary>
    Private buff As Bitmap = Nothing
    ''' <summary>
    ''' Visible tab area, which can be narrower than the total width of all tabs; tab clicks and
    ''' hover only count inside it.
    ''' </summary>
    Private rectTabs As Rectangle = Nothing
    ''' <summary>
    ''' One entry per tab in list order; hidden tabs keep an empty rectangle, so they never contain
    ''' a point.
    ''' </summary>
    Private rectTabsButton As Rectangle() = {} 'Прямоугольники вкладок TabsButton
    Private rectAddButton As Rectangle = Nothing
    Private rectSpecButtons As Rectangle() = {} 'Массив спец кнопок видимых на панели
    ''' <summary>
    ''' Two entries, for the left and right slider squares; both are emptied when the slider is
    ''' hidden.
    ''' </summary>
    Private rectSlider As Rectangle() = New Rectangle(1) {}
    ''' <summary>
    ''' Last pointer position; PaintSpecButton uses it to highlight the icon button under the
    ''' pointer.
    ''' </summary>
    Private curMousePos As Point = Nothing
    ''' <summary>
    ''' Rectangle under the pointer at the last move; tab rectangles are compared with it by value
    ''' to draw the hover shade.
    ''' </summary>
    Private curRect As Rectangle = Nothing
    Public Sub New()
        DoubleBuffered = True
        ' Palette changes anywhere redraw this header with the new colours.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
        ' The tooltip starts with no text; OnMouseMove sets it when the pointer enters a tab or
        ' icon button.
        toolTip = New ToolTip : toolTip.SetToolTip(Me, Nothing)
    End Sub


    Private Sub RgTabHeader_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Marks the first tab as active when the control loads; no SelectTabChange is raised for
        ' this.
        tabList.SetActive(0) 'Делаем активной первую вкладку
    End Sub


#Region "Public Props"
    Public Property MarginButton As Integer
        Get
            Return _MarginButton
        End Get
        Set(value As Integer)
            ' Clamped into 0..25, so 30 is stored as 25 and -3 as 0.
            If value < 0 Then
                value = 0
            ElseIf value > 25 Then
                value = 25
            End If
            _MarginButton = value : NewBuffer()
        End Set
    End Property

    Public Property AddButton As Boolean
        Get
            Return _addButton
        End Get
        Set(ByVal value As Boolean)
            _addButton = value : NewBuffer()
        End Set
    End Property

    Public Property TabPadding As Integer
        Get
            Return _tapPadding
        End Get
        Set(ByVal value As Integer)
            ' Clamped into 0..20; the value is used on both sides of every tab and around the
            ' button groups.
            If value > 20 Then
                value = 20
            ElseIf value < 0 Then
                value = 0
            End If
            _tapPadding = value : NewBuffer()
        End Set
    End Property

    Public Property MaxWidthTab As Integer
        Get
            Return _maxWidthTab
        End Get
        Set(ByVal value As Integer)
            ' Values below the minimum are raised, so 30 becomes 50; an unchanged value skips the
            ' redraw.
            If value < TAB_MIN_WIDTH Then value = TAB_MIN_WIDTH
            If value = _maxWidthTab Then Exit Property
            _maxWidthTab = value
            NewBuffer()
        End Set
    End Property

    Public Property Tabs As TabButton()
        Get
            Return tabList.ToArray
        End Get
        Set(value As TabButton())
            ' Replaces the whole list and redraws once after all the adds.
            tabList.Clear()
            For Each tab As TabButton In value
                tabList.Add(tab)
            Next
            NewBuffer()
        End Set
    End Property

    Public Property SpecButtons As SpecButton()
        Get
            Return specButtonsList.ToArray
        End Get
        Set(value As SpecButton())
            specButtonsList.Clear()
            For Each tab As SpecButton In value
                specButtonsList.Add(tab)
            Next
            NewBuffer()
        End Set
    End Property

    <Category("RG")>
    Public Property ActiveTabColor As Color
        Get
            Return Me._activeTabColor
        End Get
        Set
            ' An equal colour skips the redraw.
            If Me._activeTabColor = Value Then
                Exit Property
            End If
            Me._activeTabColor = Value
            Me.NewBuffer()
        End Set
    End Property

    <Category("RG")>
    Public Property ActiveTabStyle As Enums.Style
        Get
            Return _activeTabStyle
        End Get
        Set(ByVal value As Enums.Style)
            If Me._activeTabStyle = value Then
                Exit Property
            End If
            Me._activeTabStyle = value
            Me.NewBuffer()
        End Set
    End Property

    <Category("RG")>
    Public Property HeaderStyle As Enums.Style
        Get
            Return _headerStyle
        End Get
        Set
            If Value = _headerStyle Then Exit Property
            _headerStyle = Value : NewBuffer()
        End Set
    End Property


    <Category("RG")>
    Public Property HeaderColor As Color
        Get
            Return _headerColor
        End Get
        Set
            If Value = _headerColor Then Exit Property
            _headerColor = Value : NewBuffer()
        End Set
    End Property

    Public Property ActiveTabId As Integer
        Get
            Return tabList.GetActive
        End Get
        Set(ByVal value As Integer)
            ' An index that is already active or out of range is ignored and raises no event. The
            ' hover rectangle is set to the new tab's rectangle from the last redraw, and the
            ' header redraws before handlers run, so they see the new tab painted as active.
            If value <> tabList.GetActive AndAlso value >= 0 AndAlso value < tabList.Count Then
                curRect = rectTabsButton(value)
                tabList.SetActive(value) : NewBuffer() : RaiseEvent SelectTabChange(Me, New TabHeaderEventArgs(value))
            End If
        End Set
    End Property

#End Region

#Region "Paint"
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        ' Tab and caption colours depend on Enabled, so the bitmap is rebuilt.
        NewBuffer() : MyBase.OnEnabledChanged(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' The bitmap is rebuilt here only when it is missing or its size no longer matches the
        ' control.
        If buff Is Nothing OrElse buff.Size <> Size Then Redraw()
        e.Graphics.DrawImage(buff, New Point())
    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        PaintBackground(e.Graphics)
    End Sub

    Private Sub PaintBackground(gr As Graphics)
        If Not HeaderColor.IsEmpty Then
            gr.Clear(HeaderColor)
        Else
            ' With HeaderColor empty, the palette's panel background for HeaderStyle is used.
            gr.Clear(RgManager.GetBasePalette().PanelPalette.GetBackColor(HeaderStyle, Enums.State.Normal))
        End If
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        ' The bitmap is rebuilt at the new size before the base class raises Resize.
        Redraw()
        MyBase.OnResize(e)
    End Sub

    Protected Overrides Sub OnFontChanged(e As EventArgs)
        Redraw()
        MyBase.OnFontChanged(e)
    End Sub

    Private Sub Redraw()
        ' A collapsed control has no area to draw; the next resize draws it.
        If Width <= 0 OrElse Height <= 0 Then Return
        buff = New Bitmap(Width, Height)
        Using gr As Graphics = Graphics.FromImage(buff)
            PaintBackground(gr)


            ' The stages run left to right, and each starts at the x returned by the one before.
            ' sp enters PaintTabs as 0 and serves as the tabs' horizontal offset; afterwards it
            ' holds the running x position.
            Dim sp As Integer
            rectTabs = PaintTabs(gr, sp)
            sp = PaintAddButton(gr, rectTabs.Right, rectAddButton)
            Dim fl_showSplitter As Boolean
            ' The flag says whether the icon buttons had to follow the tabs instead of sitting
            ' right-aligned, and that decides whether the slider is drawn.
            sp = PaintSpecButton(gr, sp, rectSpecButtons, fl_showSplitter)
            PaintSlider(gr, fl_showSplitter)


        End Using
    End Sub

    Private Sub PaintSlider(gr As Graphics, fl_show As Boolean)
        If fl_show Then

            ' With Width 600 and Height 30, the left square starts at x 539 and the right one at
            ' 570, each 30x30.
            rectSlider(0) = New Rectangle(Me.Width - 1 - Me.Height * 2, 0, Me.Height, Me.Height)
            rectSlider(1) = New Rectangle(Me.Width - Me.Height, 0, Me.Height, Me.Height)
            For i As Integer = 0 To 1
                gr.FillRectangle(Brushes.Green, rectSlider(i))
            Next
        Else
            For i As Integer = 0 To 1
                rectSlider(i) = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Places the icon buttons either right-aligned or directly after sp, draws them, and returns
    ''' the x after the last one plus padding. rects receives the rectSpecButtons field by
    ''' reference, so writes to rectSpecButtons(i) fill the same new array.
    ''' </summary>
    Private Function PaintSpecButton(gr As Graphics, sp As Integer, ByRef rects As Rectangle(), ByRef fl_showSplitter As Boolean) As Integer
        If specButtonsList.Count = 0 Then
            rects = New Rectangle() {}
            Return sp
        End If


        ' A fresh array every redraw, sized to the current button count.
        rects = New Rectangle(specButtonsList.Count - 1) {}

        '#Рассчитываем отображать или нет сплиттер
        Dim deltaX As Integer = Me.Width - 1 - Me.Height * 2 - TAB_SPECBUTTON_WIDTH * specButtonsList.Count - TabPadding * 2 - If(AddButton = True, TAB_SPECBUTTON_WIDTH + TabPadding * 2, 0) - If(specButtonsList.Count > 1, MarginButton * specButtonsList.Count - 1, 0)


        ' If the earlier content fits, the buttons are right-aligned. With Width 600, two buttons,
        ' padding 6 and margin 5, deltaX is 600-44-6-9 = 541, the buttons land at 546 and 573, and
        ' 601 is returned. Otherwise they start just after sp plus padding.
        If sp <= deltaX Then
            deltaX = Me.Width - TAB_SPECBUTTON_WIDTH * specButtonsList.Count - TabPadding - If(specButtonsList.Count > 1, MarginButton * specButtonsList.Count - 1, 0)
            fl_showSplitter = False
        Else
            deltaX = sp + TabPadding
            fl_showSplitter = True
        End If
        ' Centres the 22-pixel box vertically: with Height 30, y is 15-11 = 4.
        Dim y As Integer = CInt(Me.Height / 2 - TAB_SPECBUTTON_HEIHT / 2)

        For i As Integer = 0 To specButtonsList.Count - 1
            Dim rectBttn As New Rectangle(deltaX, y, TAB_SPECBUTTON_WIDTH, TAB_SPECBUTTON_HEIHT)
            'Расчет смещения
            If specButtonsList.Count > 1 Then
                ' The margin also goes before the first button, so the row is shifted right by one
                ' margin.
                rectBttn.X += MarginButton
            End If
            '#
            deltaX = rectBttn.Right
            rectSpecButtons(i) = rectBttn

            '#Отрисовываем
            If specButtonsList(i).Enabled AndAlso rectBttn.Contains(curMousePos) Then
                Dim sm As SmoothingMode = gr.SmoothingMode
                gr.SmoothingMode = SmoothingMode.AntiAlias

                Dim pth As GraphicsPath = Functions.DrawRoundRect(rectBttn, 2)
                Using br As New SolidBrush(RgManager.GetBaseSelectedColor)
                    gr.FillPath(br, pth)
                End Using
                gr.SmoothingMode = sm
            End If
            ' Shrinks the 22x22 box by (22-16)/2 = 3 on every side, giving a centred 16x16 icon
            ' area.
            rectBttn.Inflate(CInt((rectBttn.Height - 16) / 2 * -1), CInt((rectBttn.Height - 16) / 2 * -1))
            ' An enabled button draws Image and a disabled one draws ImageDisabled; either falls
            ' back to RG_image_16 when it is Nothing.
            gr.DrawImage(If(specButtonsList(i).Enabled, (If(specButtonsList(i).Image Is Nothing, My.Resources.RG_image_16, specButtonsList(i).Image)), (If(specButtonsList(i).ImageDisabled Is Nothing, My.Resources.RG_image_16, specButtonsList(i).ImageDisabled))), rectBttn)

        Next
        Return rects(rects.Count - 1).Right + TabPadding
    End Function

    ''' <summary>
    ''' rectAdd is emptied first, so turning AddButton off also clears its hit area. For example,
    ''' right 437 with padding 6 places the button at 443..465 and returns 471.
    ''' </summary>
    Private Function PaintAddButton(gr As Graphics, right As Integer, ByRef rectAdd As Rectangle) As Integer
        'Esc
        rectAdd = Nothing
        If (AddButton = False) Then
            Return right
        End If

        right += TabPadding
        rectAdd = New Rectangle(right, CInt(Me.Height / 2 - TAB_SPECBUTTON_HEIHT / 2), TAB_SPECBUTTON_WIDTH, TAB_SPECBUTTON_HEIHT)
        right = rectAdd.Right + TabPadding
        gr.FillRectangle(Brushes.Red, rectAdd)
        Return right
    End Function


    ''' <summary>
    ''' Redraws at once, so the hit-test rectangles are current, then invalidates so OnPaint shows
    ''' the new bitmap.
    ''' </summary>
    Public Sub NewBuffer()
        Redraw()
        Invalidate()
    End Sub
#End Region

    ''' <summary>
    ''' Measures every tab, caps the visible strip to the room left by the buttons and the slider,
    ''' then draws the tabs. deltaMove is the x offset of the first tab, and this parameter hides
    ''' the field of the same name.
    ''' </summary>
    Private Function PaintTabs(gr As Graphics, ByRef deltaMove As Integer) As Rectangle
        Dim old_TRH As TextRenderingHint = gr.TextRenderingHint
        gr.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        'Инициализом рект выдимой части кнопок,где собираем размер 
        Dim rectTabs As New Rectangle(0, 0, 0, Height)
        Dim index As Integer

        'Рассчитать длинну вкладок. Распределить размер, в зависимости от видимой части
        For i As Integer = 0 To tabList.Count - 1
            Dim curWidth = TAB_MIN_WIDTH
            Dim tabButton As TabButton = tabList(i)
            If tabButton.Visible = True Then
                ' For example, a caption measuring 80 gives 82, a close button adds 22, and
                ' padding adds 12, so the tab is 116 wide, or MaxWidthTab if that is smaller.
                Dim textWidth As Integer = CInt(gr.MeasureString(tabButton.Caption, Font).Width) + 2
                Dim spcButtonWidth As Integer = 0
                If tabButton.ButtonDelet Then spcButtonWidth += TAB_SPECBUTTON_WIDTH
                If tabButton.ButtonClose Then spcButtonWidth += TAB_SPECBUTTON_WIDTH

                curWidth = Math.Max(curWidth, textWidth + spcButtonWidth + TabPadding * 2)

                'Проверяем на превышение максимальной полины
                If curWidth >= MaxWidthTab Then
                    curWidth = MaxWidthTab
                End If
            Else
                ' Hidden tabs take no width and are skipped when drawing.
                curWidth = 0
            End If

            tabButton.Width = curWidth
            rectTabs.Width += curWidth
        Next
        ' Room left after the slider, padding, icon buttons and add button. With Width 600, Height
        ' 30, padding 6, two icon buttons and an add button, that is 527-56-34 = 437, so tabs
        ' totalling 500 are cut to 437.
        Dim deltaX = Me.Width - TabPadding * 2 - Me.Height * 2 - 1
        If specButtonsList.Count <> 0 Then
            deltaX -= (TAB_SPECBUTTON_WIDTH * specButtonsList.Count + TabPadding * 2)
        End If
        If AddButton Then
            deltaX -= (TAB_SPECBUTTON_WIDTH + TabPadding * 2)
        End If
        If deltaX < rectTabs.Width Then
            rectTabs.Width = deltaX
        End If

        ' Clipping to the visible strip cuts off tabs that run past its right edge.
        gr.Clip = New Region(rectTabs)
        If tabList.Count <> 0 Then
            rectTabsButton = New Rectangle(tabList.Count - 1) {}
        Else
            rectTabsButton = New Rectangle() {}
        End If
        For ix As Integer = 0 To tabList.Count - 1
            Dim _tabButton As TabButton = tabList(ix)
            If _tabButton.Visible = True Then
                ' Each tab starts at the offset plus the summed widths of the earlier visible
                ' tabs.
                Dim rectTabButton As New Rectangle(deltaMove + index, 0, _tabButton.Width, Height)
                index += _tabButton.Width
                'Сохраняем итоговый рект кнопки
                rectTabsButton(ix) = rectTabButton

                'Вкладка
                If _tabButton.IsActive = True Then
                    Using br As New SolidBrush(If(Not ActiveTabColor.IsEmpty, ActiveTabColor, RgManager.GetBasePalette().PanelPalette.GetBackColor(ActiveTabStyle, Enums.State.Normal)))
                        gr.FillRectangle(br, rectTabButton)
                    End Using
                ElseIf Enabled = True AndAlso rectTabsButton(ix) = curRect Then
                    Using br As New SolidBrush(Color.FromArgb(60, RgManager.GetBaseSelectedColor))
                        gr.FillRectangle(br, rectTabButton)
                    End Using

                End If
                ' The text rectangle loses the padding on both sides and one 22-pixel slot for
                ' each delete or close button.
                rectTabButton.X += TabPadding
                rectTabButton.Width -= (TabPadding * 2)
                If _tabButton.ButtonDelet Then rectTabButton.Width -= TAB_SPECBUTTON_WIDTH
                If _tabButton.ButtonClose Then rectTabButton.Width -= TAB_SPECBUTTON_WIDTH


                'Текст
                Dim sz_s As String = Functions.GetSrtingFromRect(gr, _tabButton.Caption, rectTabButton, Font)
                If sz_s <> _tabButton.Caption Then
                    _tabButton.DiasplayCaption = sz_s
                End If

                Dim colorFont As Color = Color.Red
                ' The four branches cover every combination of IsActive and Enabled. Inactive
                ' enabled tabs use the same teal whether hovered or not; disabled tabs take their
                ' colours from the palette.
                If _tabButton.IsActive And Enabled Then
                    colorFont = Color.WhiteSmoke
                ElseIf _tabButton.IsActive AndAlso Not Enabled Then
                    colorFont = RgManager.GetBasePalette().PanelPalette.GetContentColor(ActiveTabStyle, Enums.State.Disabled)
                ElseIf Not _tabButton.IsActive AndAlso Enabled AndAlso rectTabsButton(ix) = curRect Then
                    colorFont = Color.FromArgb(26, 179, 148)
                ElseIf Not _tabButton.IsActive AndAlso Enabled Then
                    colorFont = Color.FromArgb(26, 179, 148)
                ElseIf Not _tabButton.IsActive AndAlso Not Enabled Then
                    colorFont = RgManager.GetBasePalette().ButtonPalette.GetBackColor(HeaderStyle, Enums.State.Disabled)
                End If

                Using sb As New SolidBrush(colorFont)
                    gr.DrawString(sz_s, Font, sb, rectTabButton, sf_lc)
                End Using
            End If
        Next

        ' Clip and text hint are restored, so the add button, icon buttons and slider can draw
        ' over the full area.
        gr.ResetClip()
        gr.TextRenderingHint = old_TRH
        Return rectTabs
    End Function


    ''' <summary>
    ''' Shared handler for global palette changes and for edits to either button list.
    ''' </summary>
    Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs) Handles tabList.ListChange, specButtonsList.ListChange
        NewBuffer()
    End Sub


    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        Me.curMousePos = e.Location
        Dim curentRect As Rectangle
        'Проверяем о приннадлежности курсора к третьей панельки
        Dim toolTipString As String = Nothing
        ' Icon buttons are checked before tabs, so their caption wins when both match.
        For i As Integer = 0 To rectSpecButtons.Count - 1
            If rectSpecButtons(i).Contains(e.Location) Then
                toolTipString = specButtonsList(i).Caption
                Exit For
            End If
        Next

        If toolTipString Is Nothing Then
            For i As Integer = 0 To rectTabsButton.Count - 1
                If rectTabsButton(i).Contains(e.Location) Then
                    toolTipString = tabList(i).Caption
                    Exit For
                End If
            Next
        End If

        curentRect = GetCurrentRectagleFromPosition(e.Location)
        ' Only a change of hovered rectangle resets the tooltip and redraws, so moves inside one
        ' rectangle cost no redraw.
        If curentRect <> curRect Then
            toolTip.Hide(Me) : toolTip.SetToolTip(Me, toolTipString)
            Me.curRect = curentRect : NewBuffer()
        End If
        MyBase.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' Returns the tab rectangle under the point when it lies inside the visible strip, otherwise
    ''' the icon button under it, otherwise an empty rectangle.
    ''' </summary>
    Private Function GetCurrentRectagleFromPosition(location As Point) As Rectangle
        If rectTabs.Contains(location) Then
            For Each r As Rectangle In rectTabsButton
                If r.Contains(location) Then
                    Return r
                End If
            Next
        End If

        For Each r As Rectangle In rectSpecButtons
            If r.Contains(location) Then
                Return r
            End If
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        If Enabled AndAlso e.Button = MouseButtons.Left Then


            ' Tab hits are limited to the visible strip, so clipped-off parts of a tab do not
            ' react. A tab hit returns before the base OnMouseUp runs.
            If rectTabs.Contains(e.Location) Then
                For i = 0 To rectTabsButton.Count - 1
                    If rectTabsButton(i).Contains(e.Location) Then
                        OnTabClick(i, tabList(i)) : Return
                    End If
                Next
            End If

            ' The loop does not stop at the first hit, so every icon button rectangle containing
            ' the point gets the click.
            For i As Integer = 0 To rectSpecButtons.Count - 1
                If rectSpecButtons(i).Contains(e.Location) Then
                    OnSpecButtonClick(i, specButtonsList(i), rectSpecButtons(i))

                End If
            Next

        End If
        MyBase.OnMouseUp(e)
    End Sub

    Private Sub OnSpecButtonClick(index As Integer, specBttn As SpecButton, bounds As Rectangle)
        ' Disabled buttons raise nothing.
        If Not specBttn.Enabled Then Exit Sub
        RaiseEvent SpecButtonClick(Me, New SpecButtonEventArgs(ActiveTabId, index, specBttn, bounds))
    End Sub

    Private Sub OnTabClick(index As Integer, tabBttn As TabButton)
        ' Clicking the tab that is already active changes nothing and raises no event.
        If tabBttn.IsActive Then Exit Sub
        ActiveTabId = index
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        ' Clearing the pointer and hover state removes every highlight before the redraw.
        curMousePos = Nothing : curRect = Nothing
        NewBuffer() : MyBase.OnMouseLeave(e)
    End Sub
End Class
End Namespace
