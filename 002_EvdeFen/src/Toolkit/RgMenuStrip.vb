' A menu strip whose look comes from the global palette through MenuRenderer, which reads this
' strip's basePalette, Style, State and BackColorRg on every paint. The palette is reloaded and
' the strip repainted on each GlobalPaleteChanged until disposal. State follows Enabled, and each
' property setter repaints only when the value actually changes.
Imports System.ComponentModel

Namespace Toolkit
<ToolboxBitmap(GetType(RgMenuStrip), "CData.RgMenuStrip.bmp")>
Public Class RgMenuStrip
	Inherits MenuStrip

	''' <summary>
	''' Read by MenuRenderer; replaced wholesale when the global palette changes.
	''' </summary>
	Friend basePalette As IBasePalette
	''' <summary>
	''' Left empty by default, and MenuRenderer treats empty as "use the palette color".
	''' </summary>
	Private _backColorRg As Color
	Private _foreColorRg As Color
	Private _style As Enums.Style = Enums.Style.Base
	Private _state As Enums.State = Enums.State.Normal

	Public Sub New()
		DoubleBuffered = True

		AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
		basePalette = RgManager.GetBasePalette()

		' The renderer keeps this strip as its source of colors, so it is created per strip.
		Renderer = New MenuRenderer(Me)
	End Sub

	Private Sub RgMenuStrip_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
		RemoveHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
	End Sub

	Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
		basePalette = RgManager.GetBasePalette()
		Invalidate()
	End Sub

	<Browsable(False)>
	Friend Property State As Enums.State
		Get
			Return _state
		End Get
		Set(ByVal value As Enums.State)
			If value = State Then
				Exit Property
			End If
			_state = value

			Invalidate()
		End Set
	End Property

	<Browsable(True)>
	<Category("RG")>
	<DisplayName("RG_Style")>
	Public Property Style As Enums.Style
		Get
			Return _style
		End Get
		Set(ByVal value As Enums.Style)
			If _style = value Then
				Exit Property
			End If
			_style = value

			Invalidate()
		End Set
	End Property

	<Browsable(True)>
	<Category("RG")>
	<DisplayName("RG_BackColor")>
	Public Property BackColorRg As Color
		Get
			Return _backColorRg
		End Get
		Set(ByVal value As Color)
			If value = _backColorRg Then
				Exit Property
			End If
			_backColorRg = value

			Invalidate()
		End Set
	End Property

	<Browsable(True)>
	<Category("RG")>
	<DisplayName("RG_ForeColor")>
	Public Property ForeColorRg As Color
		Get
			Return _foreColorRg
		End Get
		Set(ByVal value As Color)
			If value = Me._foreColorRg Then
				Exit Property
			End If

			_foreColorRg = value

			Invalidate()
		End Set
	End Property

	''' <summary>
	''' Keeps State in step with Enabled, so the strip background picks the palette's Disabled color
	''' while the strip is disabled.
	''' </summary>
	Private Sub RgMenuStrip_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
		If Me.Enabled Then
			State = Enums.State.Normal
		Else
			State = Enums.State.Disabled
		End If
	End Sub
End Class
End Namespace
