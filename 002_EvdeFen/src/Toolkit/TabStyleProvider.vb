Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Toolkit
    ''' <summary>
    ''' Рисует вкладки RgTabControl: контур вкладки, фон, рамку, текст и кнопку закрытия.
    ''' Наследник меняет только то, что переопределяет.
    ''' </summary>
    <ToolboxItem(False)>
    Public MustInherit Class TabStyleProvider
        Inherits Component

        ''' <summary>
        ''' The control being drawn. Selection, hot index, fonts, closer rectangles and NoClosetTabs
        ''' are all read from it on every paint.
        ''' </summary>
        Protected _TabControl As RgTabControl
        ''' <summary>
        ''' Read only by TabStyleRoundedProvider's path. The base rectangular path does not use it.
        ''' </summary>
        Protected _Radius As Integer = 1
        ''' <summary>
        ''' Set only by derived classes, because ShowTabCloser has no setter. The Padding setter
        ''' reads it, so it must be set before Padding is assigned.
        ''' </summary>
        Protected _ShowTabCloser As Boolean
        Protected _HotTrack As Boolean = True
        Protected _CloserColorActive As Color = Color.Black
        Protected _CloserColor As Color = Color.DarkGray
        Protected _TextColor As Color = SystemColors.ControlText
        Protected _TextColorDisabled As Color = SystemColors.ControlDark
        Protected _BorderColor As Color = SystemColors.ControlDark
        Protected _BorderColorHot As Color = SystemColors.ControlDark
        ''' <summary>
        ''' The private colour fields are reached through overridable properties, so a derived
        ''' provider can replace either the stored value or the getter.
        ''' </summary>
        Private _TextColorSelected As Color = SystemColors.ControlText
        Private _BorderColorSelected As Color = SystemColors.ControlDark
        ''' <summary>
        ''' Holds the text padding exactly as given. The control's own Padding can be wider by the
        ''' closer's space.
        ''' </summary>
        Private _Padding As Point

        ''' <summary>
        ''' Сторона квадрата кнопки закрытия
        ''' </summary>
        Public Const CLOSER_SIZE As Integer = 8

        ''' <summary>
        ''' Only derived providers construct this class, passing the control they draw for.
        ''' </summary>
        Protected Sub New(ByVal tabControl As RgTabControl)
            _TabControl = tabControl
        End Sub

#Region "property"
        ''' <summary>
        ''' Поля текста вкладки; при кнопке закрытия вкладка шире на её место
        ''' </summary>
        Public Property Padding As Point
            Get
                Return _Padding
            End Get
            Set(value As Point)
                _Padding = value
                ' When closers are shown, the control's horizontal padding grows so that tabs get
                ' wider. Example: Padding.X=6 with closers gives the control 6+8\2+2=12.
                _TabControl.Padding = New Point(value.X + If(_ShowTabCloser, CLOSER_SIZE \ 2 + 2, 0), value.Y)
            End Set
        End Property

        Public Property HotTrack As Boolean
            Get
                Return _HotTrack
            End Get
            Set(value As Boolean)
                _HotTrack = value
                ' Repaint so that the border colours of the hovered tab change at once.
                _TabControl.Invalidate()
            End Set
        End Property

        Public ReadOnly Property ShowTabCloser As Boolean
            Get
                Return _ShowTabCloser
            End Get
        End Property

        Public Overridable Property TextColorSelected() As Color
            Get
                Return _TextColorSelected
            End Get
            Set(ByVal value As Color)
                _TextColorSelected = value
            End Set
        End Property

        Public Overridable Property TextColor() As Color
            Get
                Return _TextColor
            End Get
            Set(ByVal value As Color)
                _TextColor = value
            End Set
        End Property

        Public Overridable Property TextColorDisabled() As Color
            Get
                Return _TextColorDisabled
            End Get
            Set(ByVal value As Color)
                _TextColorDisabled = value
            End Set
        End Property

        Public Overridable Property BorderColorSelected() As Color
            Get
                Return _BorderColorSelected
            End Get
            Set(ByVal value As Color)
                _BorderColorSelected = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Forwards to the control so that derived paths work with the same rectangles that
        ''' hit-testing uses.
        ''' </summary>
        Public Function GetTabRect(ByVal index As Integer) As Rectangle
            Return _TabControl.GetTabRect(index)
        End Function

        ''' <summary>
        ''' Крест кнопки закрытия по диагоналям прямоугольника
        ''' </summary>
        Public Shared Function GetCloserPath(ByVal closerRect As Rectangle) As GraphicsPath
            ' Each diagonal is its own figure, so the second line does not connect to the end of
            ' the first. DrawPath then strokes a cross.
            Dim closerPath As New GraphicsPath()
            closerPath.AddLine(closerRect.X, closerRect.Y, closerRect.Right, closerRect.Bottom)
            closerPath.CloseFigure()
            closerPath.AddLine(closerRect.Right, closerRect.Y, closerRect.X, closerRect.Bottom)
            closerPath.CloseFigure()
            Return closerPath
        End Function

        ''' <summary>
        ''' Контур вкладки; прямоугольник, если наследник не задал другой
        ''' </summary>
        Protected Overridable Function GetTabPath(ByVal index As Integer) As GraphicsPath
            ' Default outline: the plain tab rectangle. Derived providers override it for other
            ' shapes.
            Dim tabPath As New GraphicsPath()
            tabPath.AddRectangle(GetTabRect(index))
            Return tabPath
        End Function

        Protected Overridable Function GetTabBackgroundBrush(ByVal index As Integer) As Brush
            ' The caller disposes the returned brush, which is new on every call. PaintTab does
            ' this with Using.
            Return New SolidBrush(If(_TabControl.SelectedIndex = index, SystemColors.Window, SystemColors.Control))
        End Function

        Public Overridable Function GetPageBackgroundBrush(ByVal index As Integer) As Brush
            ' Unselected pages get a transparent brush. RgTabControl.OnPaint calls this only with
            ' SelectedIndex.
            Return New SolidBrush(If(_TabControl.SelectedIndex = index, SystemColors.Window, Color.Transparent))
        End Function

        Protected Overridable Sub DrawTabCloser(ByVal index As Integer, ByVal graphics As Graphics)
            ' Same test as RgTabControl.OnMouseClick, so a closer is drawn exactly where a click
            ' can remove the tab.
            If Not _ShowTabCloser OrElse _TabControl.NoClosetTabs.Contains(index) Then Return
            Dim closerRect = _TabControl.GetTabCloserRect(index)
            Using closerPath = GetCloserPath(closerRect)
                ' The active colour is used while the mouse is over the cross. RgTabControl
                ' repaints on each mouse move, so the colour follows the mouse. The pen is 2 px
                ' wide.
                Using pen As New Pen(If(closerRect.Contains(_TabControl.MousePosition), _CloserColorActive, _CloserColor), 2.0!)
                    graphics.DrawPath(pen, closerPath)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Рисует вкладку: фон по контуру, рамку, текст и кнопку закрытия
        ''' </summary>
        Public Sub PaintTab(ByVal index As Integer, ByVal graphics As Graphics)
            ' Selected takes precedence over hot when the border colour is chosen below. Hot also
            ' needs HotTrack enabled.
            Dim isSelected = _TabControl.SelectedIndex = index
            Dim isHot = _HotTrack AndAlso _TabControl.ActiveIndex = index
            Dim tabRect = GetTabRect(index)

            ' Antialiasing applies only to the outline. It is reset to Default afterwards, so
            ' later drawing on the shared Graphics is unaffected.
            graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using tabPath = GetTabPath(index)
                Using backBrush = GetTabBackgroundBrush(index)
                    graphics.FillPath(backBrush, tabPath)
                End Using
                Using borderPen As New Pen(If(isSelected, BorderColorSelected, If(isHot, _BorderColorHot, _BorderColor)))
                    graphics.DrawPath(borderPen, tabPath)
                End Using
            End Using
            graphics.SmoothingMode = SmoothingMode.Default

            Dim textRect = tabRect
            If _ShowTabCloser AndAlso Not _TabControl.NoClosetTabs.Contains(index) Then
                ' The text area stops where the closer starts, so centred text never runs under
                ' the cross; EndEllipsis shortens longer captions. Example: tab X=0 with closer
                ' X=86 leaves 86 px for text.
                textRect.Width = _TabControl.GetTabCloserRect(index).X - textRect.X
            End If
            ' A disabled page uses the disabled colour even when selected.
            Dim textColor = If(Not _TabControl.TabPages(index).Enabled, TextColorDisabled, If(isSelected, TextColorSelected, Me.TextColor))
            TextRenderer.DrawText(graphics, _TabControl.TabPages(index).Text, _TabControl.Font, textRect, textColor,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)

            ' The closer is drawn last, above both background and text.
            DrawTabCloser(index, graphics)
        End Sub
    End Class
End Namespace
