Imports System.ComponentModel

Namespace Toolkit
''' <summary>
''' Tab control whose tabs are drawn by TabStyleTalleDorProvider; a click on a tab's closer removes the tab.
''' </summary>
<ToolboxBitmap(GetType(RgTabControl), "CData.RgTabControl.bmp")>
Public Class RgTabControl
    Inherits TabControl

    ''' <summary>
    ''' Created once in the constructor and used for all tab drawing. GetTabCloserRect reads its
    ''' Padding.X, so the closer sits inside the tab's right padding.
    ''' </summary>
    Private ReadOnly _styleProvider As TabStyleProvider
    ''' <summary>
    ''' -1 means no tab is under the mouse. OnMouseMove sets it, and mouse leave or closing a tab
    ''' resets it; the provider reads it through ActiveIndex to choose the hot border colour.
    ''' </summary>
    Private _activeIndex As Integer = -1
    Private _activeStyleRG As Boolean
    Private _rgStyle As Style = Style.Base

    Public Sub New()
        MyBase.New()
        ' OnPaint draws the whole control itself, including the background. Double buffering
        ' avoids flicker on the frequent repaints, and ResizeRedraw repaints after every size
        ' change.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
           ControlStyles.ResizeRedraw Or
           ControlStyles.UserPaint Or
           ControlStyles.OptimizedDoubleBuffer, True)
        _styleProvider = New TabStyleTalleDorProvider(Me)
        ' The handler is on a shared event, so it is removed again in the Disposed handler;
        ' otherwise palette changes would keep reaching a disposed control.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
    End Sub

    Private Sub RgTabControl_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
    End Sub

    Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
        Invalidate()
    End Sub

    <Browsable(False)>
    Public ReadOnly Property DisplayStyleProvider As TabStyleProvider
        Get
            Return _styleProvider
        End Get
    End Property

    ''' <summary>
    ''' Выбранная вкладка в цвете стиля RgStyle, а не в общем цвете выделения
    ''' </summary>
    <Category("RG")>
    Public Property ActiveStyleRG As Boolean
        Get
            Return _activeStyleRG
        End Get
        Set(value As Boolean)
            _activeStyleRG = value
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RgStyle As Style
        Get
            Return _rgStyle
        End Get
        Set(value As Style)
            _rgStyle = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Вкладка под мышью; -1, если мыши нет над вкладками
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property ActiveIndex As Integer
        Get
            Return _activeIndex
        End Get
    End Property

    ''' <summary>
    ''' Индексы вкладок без кнопки закрытия
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property NoClosetTabs As New List(Of Integer)

    ''' <summary>
    ''' Положение мыши в координатах элемента
    ''' </summary>
    <Browsable(False)>
    Public Shadows ReadOnly Property MousePosition As Point
        Get
            Return PointToClient(Control.MousePosition)
        End Get
    End Property

    ''' <summary>
    ''' An 8×8 square at the tab's right edge, inset by the provider's horizontal padding and
    ''' centred vertically. Example: a tab at X=0, Y=0, W=100, H=20 with Padding.X=6 gives
    ''' X=100-6-8=86, Y=(20-8)\2=6.
    ''' </summary>
    Public Function GetTabCloserRect(ByVal index As Integer) As Rectangle
        Dim r = GetTabRect(index)
        Return New Rectangle(r.Right - _styleProvider.Padding.X - TabStyleProvider.CLOSER_SIZE,
                             r.Y + (r.Height - TabStyleProvider.CLOSER_SIZE) \ 2,
                             TabStyleProvider.CLOSER_SIZE, TabStyleProvider.CLOSER_SIZE)
    End Function

    ''' <summary>
    ''' Without a base palette the system window colour is returned. Otherwise the result is the
    ''' menu strip's pressed colour for this control's RgStyle.
    ''' </summary>
    Public Function GetSelectedTabColor() As Color
        Dim basePalette = RgManager.GetBasePalette()
        If basePalette Is Nothing Then Return SystemColors.Window
        Return basePalette.MenuStripPalette.GetBackColor(_rgStyle, Enums.State.Pressed)
    End Function

    ''' <summary>
    ''' Linear scan over the tab rectangles. Returns the first tab containing the point, or -1 when
    ''' the point is over the page or the empty part of the strip.
    ''' </summary>
    Private Function GetTabIndexAt(ByVal location As Point) As Integer
        For index = 0 To TabCount - 1
            If GetTabRect(index).Contains(location) Then Return index
        Next
        Return -1
    End Function

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Repainted on every move: the closer under the mouse is highlighted.
        _activeIndex = GetTabIndexAt(e.Location)
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        _activeIndex = -1
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        ' A closer is handled only on a left click, only when the provider shows closers, and only
        ' for tabs not listed in NoClosetTabs. Any other click falls through to the base handler.
        If e.Button = MouseButtons.Left AndAlso _styleProvider.ShowTabCloser Then
            Dim index = GetTabIndexAt(e.Location)
            If index >= 0 AndAlso Not NoClosetTabs.Contains(index) AndAlso GetTabCloserRect(index).Contains(e.Location) Then
                ' NoClosetTabs holds plain indices and is not changed here. After a removal, each
                ' listed index applies to whichever tab now has that position.
                TabPages.RemoveAt(index)
                ' The tab under the mouse is gone, so the hot index is cleared until the next
                ' mouse move. Returning early keeps the base click handling from running for a
                ' removed tab.
                _activeIndex = -1
                Invalidate()
                Return
            End If
        End If
        MyBase.OnMouseClick(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' The parent's colour under the Windows palette or without one, the palette's panel colour otherwise.
        Dim basePalette = RgManager.GetBasePalette()
        Dim back = If(Parent Is Nothing, SystemColors.Control, Parent.BackColor)
        ' The palette's panel colour replaces the parent's colour only when there is a parent, a
        ' base palette exists and the palette type is not Windows.
        If Parent IsNot Nothing AndAlso basePalette IsNot Nothing AndAlso RgManager.GetPaleteType <> Enums.PaleteType.Windows Then
            back = basePalette.PanelPalette.GetBackColor(_rgStyle, Enums.State.Normal)
        End If
        e.Graphics.Clear(back)
        ' With no tabs there is nothing to draw, and the control shows only the cleared
        ' background.
        If TabCount = 0 Then Return

        ' The selected tab is painted last, over its neighbours, and marks the page's edge.
        For index = 0 To TabCount - 1
            If index <> SelectedIndex Then _styleProvider.PaintTab(index, e.Graphics)
        Next
        ' SelectedIndex is -1 when no tab is selected. In that case the page edge strip is not
        ' drawn either.
        If SelectedIndex >= 0 Then
            _styleProvider.PaintTab(SelectedIndex, e.Graphics)
            ' A 2-pixel strip in the page brush is drawn on the side of the page that faces the
            ' tabs. It covers the selected tab's border where the tab meets the page. Example for
            ' top tabs: X-2, 4 px above the page top, width+4.
            Dim page = DisplayRectangle
            Using pageBrush = _styleProvider.GetPageBackgroundBrush(SelectedIndex)
                Select Case Alignment
                    Case TabAlignment.Bottom : e.Graphics.FillRectangle(pageBrush, page.X - 2, page.Bottom, page.Width + 4, 2)
                    Case TabAlignment.Left : e.Graphics.FillRectangle(pageBrush, page.X - 4, page.Y - 2, 2, page.Height + 4)
                    Case TabAlignment.Right : e.Graphics.FillRectangle(pageBrush, page.Right, page.Y - 2, 2, page.Height + 4)
                    Case Else : e.Graphics.FillRectangle(pageBrush, page.X - 2, page.Y - 4, page.Width + 4, 2)
                End Select
            End Using
        End If
    End Sub
End Class
End Namespace
