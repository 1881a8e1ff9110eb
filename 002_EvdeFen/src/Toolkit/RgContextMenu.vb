' A context menu strip that reloads the global base palette and repaints whenever RgManager raises
' GlobalPaleteChanged, unsubscribes when disposed, and leaves all drawing to ContextMenuRenderer.
Namespace Toolkit
<ToolboxBitmap(GetType(RgContextMenu), "CData.RgContextMenu.bmp")>
Public Class RgContextMenu
	Inherits ContextMenuStrip

	Friend basePalette As IBasePalette


	Public Sub New()
		DoubleBuffered = True

		AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
		basePalette = RgManager.GetBasePalette()

		Renderer = New ContextMenuRenderer()
	End Sub

	Private Sub RgContextMenu_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
		RemoveHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
	End Sub

	Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
		basePalette = RgManager.GetBasePalette()
		Invalidate()
	End Sub

End Class
End Namespace
