' Turns a TabControl into a fixed-size, left-aligned tab strip that paints its own tabs in colours
' taken from RgManager's palette. SetRgStyle copies those colours into fields when the control is
' built, when RG_Style changes and whenever the global palette changes, and OnPaint only reads the
' fields. The mouse handlers keep hoverId, the index of the tab under the pointer or -1 for none,
' and repaint only when it changes.
Imports System.ComponentModel

Namespace Toolkit
<ToolboxBitmap(GetType(RgHTabControl), "CData.RgHTabControl.bmp")>
Public Class RgHTabControl
    Inherits TabControl

    ''' <summary>
    ''' ItemSize is given as for top tabs, so with left alignment each tab is 136 pixels wide and 27
    ''' tall. The palette subscription made here is removed in the Disposed handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
           ControlStyles.ResizeRedraw Or
           ControlStyles.UserPaint Or
           ControlStyles.OptimizedDoubleBuffer, True)
        Me.DoubleBuffered = True
        'МЕНЯЕМ РАСПОЛОЖЕНИЕ
        Me.SizeMode = TabSizeMode.Fixed
        Me.ItemSize = New Size(27, 136)
        Me.Alignment = TabAlignment.Left

        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
        SetRgStyle(Nothing, Nothing)
    End Sub

    Private Sub RgHTabControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

    Dim _style As Style = Style.Base
    <Category("RD")>
    Public Property RG_Style As Style
        Get
            Return _style
        End Get
        Set(value As Style)
            If _style = value Then Exit Property
            _style = value
            SetRgStyle(Nothing, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' The setter ignores the value and always forces Fixed, and the property is hidden from the
    ''' designer, so the layout set in the constructor stays as it is.
    ''' </summary>
    <Browsable(False)>
    Public Shadows Property SizeMode As TabSizeMode
        Get
            Return MyBase.SizeMode
        End Get
        Set(ByVal value As TabSizeMode)
            MyBase.SizeMode = TabSizeMode.Fixed
        End Set
    End Property

    ''' <summary>
    ''' Likewise forces Left whatever is assigned.
    ''' </summary>
    <Browsable(False)>
    Public Shadows Property Alignment As TabAlignment
        Get
            Return MyBase.Alignment
        End Get
        Set(ByVal value As TabAlignment)
            MyBase.Alignment = TabAlignment.Left
        End Set
    End Property

    Dim _backColor As Color
    Dim _foreColor As Color
    Dim _sForeColor As Color
    Dim _borderColor As Color
    Dim _activeColor As Color
    Dim _sColor1 As Color
    Dim _sColor2 As Color
    Dim _isGradient As Boolean
    Dim hoverId As Integer = -1
    ReadOnly sf_nce As New StringFormat() With {.Alignment = StringAlignment.Near,
                                           .LineAlignment = StringAlignment.Center,
                                           .Trimming = StringTrimming.Character}
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        If hoverId <> -1 Then
            hoverId = -1
            Invalidate()
        End If
        MyBase.OnMouseLeave(e)
    End Sub

    ''' <summary>
    ''' The base handler runs first, and the first tab whose rectangle contains the pointer becomes
    ''' hoverId.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim newHoverId As Integer = -1
        For i As Integer = 0 To TabCount - 1
            If GetTabRect(i).Contains(e.Location) Then
                newHoverId = i
                Exit For
            End If
        Next
        If hoverId <> newHoverId Then
            hoverId = newHoverId
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The signature matches the palette event so it can serve as that event's handler; direct
    ''' callers pass Nothing.
    ''' </summary>
    Private Sub SetRgStyle(ByVal sender As Object, ByVal e As EventArgs)
        _backColor = RgManager.GetBasePalette.PanelPalette.GetBackColor(_style, State.Normal)
        _foreColor = RgManager.GetBasePalette.MenuStripPalette.GetContentColor(_style, State.Normal)
        _sForeColor = RgManager.GetBasePalette.MenuStripPalette.GetContentColor(_style, State.Pressed)
        _borderColor = RgManager.GetBorderSelectedColor
        _activeColor = RgManager.GetBasePalette.MenuStripPalette.GetBackColor(_style, State.Pressed)
        _sColor1 = RgManager.GetOtherSelectedColor
        _sColor2 = RgManager.GetBaseSelectedColor
        _isGradient = RgManager.GetGradientSelected
        Invalidate()
    End Sub

    ''' <summary>
    ''' Clears the whole control to the panel colour, then paints each tab over it.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(_backColor)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        For i As Integer = 0 To TabCount - 1
            PaintItem(i, e)
        Next
    End Sub

    ''' <summary>
    ''' Example: a tab rectangle (2, 2, 136, 27) becomes (0, 4, 139, 26) after the adjustments
    ''' below. The selected tab is filled with the active colour and a hovered tab gets a border
    ''' outline. The text is drawn inset 2 pixels in the selected or normal fore colour, reusing the
    ''' same brush.
    ''' </summary>
    Private Sub PaintItem(ByVal index As Integer, ByVal e As PaintEventArgs)
        Dim rect As Rectangle = GetTabRect(index)
        Using br As New SolidBrush(_backColor)
            rect.X = rect.X - 2
            rect.Y = rect.Y + 2
            rect.Height = rect.Height - 1
            rect.Width = rect.Width + 3
            If SelectedIndex = index Then
                br.Color = _activeColor
            End If

            'Дополнительно
            e.Graphics.FillRectangle(br, rect)
            If index = hoverId Then
                Using ptn As New Pen(_borderColor)
                    e.Graphics.DrawRectangle(ptn, rect)
                End Using
            End If

            rect.Inflate(-2, -2)
            br.Color = If(index = Me.SelectedIndex, _sForeColor, _foreColor)
            e.Graphics.DrawString(TabPages(index).Text, Me.Font, br, rect, sf_nce)
        End Using
    End Sub
End Class

End Namespace
