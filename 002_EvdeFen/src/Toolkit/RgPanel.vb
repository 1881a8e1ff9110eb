Imports System.ComponentModel

Namespace Toolkit
''' <summary>
''' Panel whose colors follow the shared palette unless RG_BackColor, RG_ForeColor or RG_BorderColor is set.
''' </summary>
<ToolboxBitmap(GetType(RgPanel), "EvdeFen.RgPanel.bmp")>
Public Class RgPanel
    Inherits Panel

    ''' <summary>
    ''' Refreshed from RgManager on every GlobalPaleteChanged; may be Nothing, and SetPalette then
    ''' falls back to system colours.
    ''' </summary>
    Private basePalette As IBasePalette

    ''' <summary>
    ''' Color.Empty, the default, means "take the colour from the palette"; any set colour overrides
    ''' the palette.
    ''' </summary>
    Private _backColorRg As Color
    Private _foreColorRg As Color
    Private _borderColorRg As Color
    ''' <summary>
    ''' Stays 0 unless set; OnPaint draws no border at 0 or below.
    ''' </summary>
    Private _borderWidthRg As Integer
    Private _style As Enums.Style = Enums.Style.Base
    Private _state As Enums.State = Enums.State.Normal

    Public Sub New()
        DoubleBuffered = True
        ResizeRedraw = True
        ' The subscription to RgManager is removed again in the Disposed handler, so a disposed
        ' panel stops reacting to palette changes.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
        basePalette = RgManager.GetBasePalette()
        ' Applies the colours once at construction, before any palette change arrives.
        SetPalette()
    End Sub
    Private Sub RgPanel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
    End Sub
    Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
        basePalette = RgManager.GetBasePalette()
        SetPalette()
    End Sub
    Private Sub SetPalette()
        ' Precedence for each colour: the RG_ colour if set, then the palette's panel colour for
        ' Style and State, then a system colour when there is no palette. A palette without
        ' PanelPalette leaves the colour unchanged.
        If _backColorRg.IsEmpty AndAlso basePalette Is Nothing Then
            BackColor = SystemColors.Control
        ElseIf _backColorRg.IsEmpty Then
            If basePalette.PanelPalette IsNot Nothing Then BackColor = basePalette.PanelPalette.GetBackColor(Style, State)
        Else
            BackColor = _backColorRg
        End If
        If _foreColorRg.IsEmpty AndAlso basePalette Is Nothing Then
            ForeColor = SystemColors.ControlText
        ElseIf _foreColorRg.IsEmpty Then
            If basePalette.PanelPalette IsNot Nothing Then ForeColor = basePalette.PanelPalette.GetContentColor(Style, State)
        Else
            ForeColor = _foreColorRg
        End If
        ' Repaints so the border also picks up the new palette.
        Invalidate()
    End Sub
    ''' <summary>
    ''' Цвет рамки: RG_BorderColor, иначе цвет рамки из палитры панели
    ''' </summary>
    Private Function GetBorderColor() As Color
        ' The border colour is not stored by SetPalette; it is worked out again at each paint,
        ' with the same precedence as the other colours.
        If Not _borderColorRg.IsEmpty Then Return _borderColorRg
        If basePalette IsNot Nothing AndAlso basePalette.PanelPalette IsNot Nothing Then Return basePalette.PanelPalette.GetBorderColor(Style, State)
        Return SystemColors.ControlDark
    End Function
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If _borderWidthRg <= 0 Then Return
        ' Inset alignment keeps thick borders inside the panel; with Width - 1 and Height - 1 a 1
        ' px border lies on the outermost pixels.
        Using p As New Pen(GetBorderColor(), _borderWidthRg) With {.Alignment = Drawing2D.PenAlignment.Inset}
            e.Graphics.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
        End Using
    End Sub
    ''' <summary>
    ''' Private, and set only from EnabledChanged, so the palette sees just Normal or Disabled.
    ''' </summary>
    Private Property State() As Enums.State
        Get
            Return _state
        End Get
        Set(ByVal value As Enums.State)
            ' Setting the current value returns early, which skips a needless palette lookup and
            ' repaint.
            If value = State Then Return
            _state = value
            SetPalette()
        End Set
    End Property
    <Browsable(True), DisplayName("RG_Style"), Category("RG")>
    Public Property Style() As Enums.Style
        Get
            Return _style
        End Get
        Set(ByVal value As Enums.Style)
            If _style = value Then Return
            _style = value
            SetPalette()
        End Set
    End Property
    <Browsable(True), DisplayName("RG_BackColor"), Category("RG")>
    Public Property BackColorRg() As Color
        Get
            Return _backColorRg
        End Get
        Set(ByVal value As Color)
            If value = _backColorRg Then Return
            _backColorRg = value
            SetPalette()
        End Set
    End Property
    <Browsable(True), DisplayName("RG_ForeColor"), Category("RG")>
    Public Property ForeColorRg() As Color
        Get
            Return _foreColorRg
        End Get
        Set(ByVal value As Color)
            If value = _foreColorRg Then Return
            _foreColorRg = value
            SetPalette()
        End Set
    End Property
    <Browsable(True), DisplayName("RG_BorderColor"), Category("RG")>
    Public Property BorderColorRg() As Color
        Get
            Return _borderColorRg
        End Get
        Set(ByVal value As Color)
            If value = _borderColorRg Then Return
            _borderColorRg = value
            ' Only a repaint is needed, because GetBorderColor reads this field at paint time.
            Invalidate()
        End Set
    End Property
    <Browsable(True), DisplayName("RG_BorderWidth"), Category("RG")>
    Public Property BorderWidthRg() As Integer
        Get
            Return _borderWidthRg
        End Get
        Set(ByVal value As Integer)
            If value = _borderWidthRg Then Return
            _borderWidthRg = value
            Invalidate()
        End Set
    End Property
    Private Sub RgPanel_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If Enabled Then
            ' Enabled maps to Normal and disabled to Disabled, replacing any other state flag.
            State = Enums.State.Normal
        Else
            State = Enums.State.Disabled
        End If
    End Sub
End Class
End Namespace
