' Colours a StatusStrip from the shared RgManager palette, with optional explicit back and fore
' colours that take precedence. The constructor, the palette-change handler and every property
' setter all lead into SetPalette. SetPalette resolves each colour in order: the explicit value
' first, then the panel palette for the current style and state, then system colours when no
' palette exists. Enabled changes switch the private State between Normal and Disabled, and that
' switch reselects the palette colours.
Imports System.ComponentModel

Namespace Toolkit
<ToolboxBitmap(GetType(RgPanel), "EvdeFen.RgStatusStrip.bmp")>
Public Class RgStatusStrip
    Inherits StatusStrip

    ''' <summary>
    ''' Read from RgManager at construction and again on each global palette change; when it is
    ''' Nothing, SetPalette falls back to system colours.
    ''' </summary>
    Private basePalette As IBasePalette

    ''' <summary>
    ''' Color.Empty, the default for both colour fields, means the palette decides; any other value
    ''' is applied as it is.
    ''' </summary>
    Private _backColorRg As Color
    Private _foreColorRg As Color
    Private _style As Enums.Style = Enums.Style.Base
    Private _state As Enums.State = Enums.State.Normal

    Public Sub New()
        DoubleBuffered = True
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
        basePalette = RgManager.GetBasePalette()
        SetPalette()
    End Sub
    Private Sub RgStatusStrip_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
    End Sub
    Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
        basePalette = RgManager.GetBasePalette()
        SetPalette()
    End Sub
    Private Sub SetPalette()
        ' Example: with no override and a palette present, style Base in the Disabled state gets
        ' GetBackColor(Base, Disabled). If PanelPalette is Nothing, BackColor keeps whatever value
        ' it had before.
        If (_backColorRg.IsEmpty AndAlso basePalette Is Nothing) Then
            BackColor = SystemColors.Control
        ElseIf _backColorRg.IsEmpty Then
            If basePalette IsNot Nothing Then
                If basePalette.PanelPalette IsNot Nothing Then BackColor = basePalette.PanelPalette.GetBackColor(Style, State)
            End If
        Else
            BackColor = _backColorRg
        End If
        If (_foreColorRg.IsEmpty AndAlso basePalette Is Nothing) Then
            ForeColor = SystemColors.ControlText
        ElseIf _foreColorRg.IsEmpty Then
            If basePalette IsNot Nothing Then
                If basePalette.PanelPalette IsNot Nothing Then ForeColor = basePalette.PanelPalette.GetContentColor(Style, State)
            End If
        Else
            ForeColor = _foreColorRg
        End If
        Invalidate()
    End Sub
    Private Property State() As Enums.State
        Get
            Return _state
        End Get
        Set(ByVal value As Enums.State)
            ' Returning on an equal value avoids recomputing the colours and an extra Invalidate
            ' when EnabledChanged repeats a state.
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
    ''' <summary>
    ''' This is the only place State is assigned, so the palette colours follow Enabled.
    ''' </summary>
    Private Sub RgStatusStrip_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If Enabled Then
            State = Enums.State.Normal
        Else
            State = Enums.State.Disabled
        End If
    End Sub
End Class
End Namespace
