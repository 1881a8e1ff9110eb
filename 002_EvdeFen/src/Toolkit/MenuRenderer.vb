' Paints an RgMenuStrip, and other strips drawn with this renderer, from the RgManager palette.
' For any palette type other than StandartColor and FormColor, it falls back to the professional
' renderer's drawing. Every override asks RgManager.GetPaleteType again, so a palette switch shows
' on the next repaint without building a new renderer. Colors come from the owning strip's
' basePalette, Style, State and BackColorRg, and hover highlights come from RgManager's selected
' colors and gradient flag. Item backgrounds split into bar and drop-down paths, and the drop-down
' item and separator paths paint the same 28-pixel pressed-to-normal gradient band at the left
' edge.
Imports System.Drawing.Drawing2D

Namespace Toolkit
Public Class MenuRenderer
	Inherits ToolStripProfessionalRenderer

	Private ReadOnly rgMenu As RgMenuStrip
	''' <summary>
	''' Built once and reused for every item label: text starts at the left edge and is centred
	''' vertically in the text rectangle.
	''' </summary>
	Private ReadOnly sf As StringFormat

	Public Sub New(sender As RgMenuStrip)
		sf = New StringFormat() With {
			.Alignment = StringAlignment.Near,
			.LineAlignment = StringAlignment.Center}

		' The strip is the only source of palette, Style, State and BackColorRg for every override
		' below.
		rgMenu = sender
	End Sub

	Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
		' Only these two palette types get custom drawing; any other value hands the whole call to
		' the base renderer and returns.
		Dim palette As Enums.PaleteType = RgManager.GetPaleteType()

		Select Case palette
			Case Enums.PaleteType.StandartColor, Enums.PaleteType.FormColor
				Exit Select
			Case Else
				MyBase.OnRenderToolStripBackground(e)
				Exit Sub
		End Select

		Dim rect As New Rectangle(Point.Empty, e.ToolStrip.Size)
		' An empty BackColorRg means no override, so the panel palette color for the strip's
		' current Style and State fills the whole strip.
		Dim mCustomBackColor As Color = If(rgMenu.BackColorRg.IsEmpty, rgMenu.basePalette.PanelPalette.GetBackColor(rgMenu.Style, rgMenu.State), rgMenu.BackColorRg)

		Using b As New SolidBrush(mCustomBackColor)
			e.Graphics.FillRectangle(b, rect)
		End Using
	End Sub

	Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
		Dim palette As Enums.PaleteType = RgManager.GetPaleteType()

		Select Case palette
			Case Enums.PaleteType.StandartColor, Enums.PaleteType.FormColor
				Exit Select
			Case Else
				MyBase.OnRenderMenuItemBackground(e)
				Exit Sub
		End Select

		If e.Item.IsOnDropDown Then
			DrawMenuDropDownItemBackground(e)
		Else
			DrawMenuBarItemBackground(e)
		End If
	End Sub

	Private Sub DrawMenuDropDownItemBackground(ByVal e As ToolStripItemRenderEventArgs)
		' Without a menu palette nothing is painted for the item, not even the base renderer's
		' background.
		If rgMenu.basePalette Is Nothing OrElse rgMenu.basePalette.MenuStripPalette Is Nothing Then
			Exit Sub
		End If

		Dim rect As New Rectangle(Point.Empty, e.Item.Size)

		If (e.Item.Selected OrElse e.Item.Pressed) AndAlso e.Item.Enabled Then
			' Shrinks the highlight by one pixel on each side, so a 100x22 item is filled from x=1
			' with width 98.
			rect.Inflate(-1, 0)

			If RgManager.GetGradientSelected() Then
				Using b As New LinearGradientBrush(rect, RgManager.GetOtherSelectedColor(), RgManager.GetBaseSelectedColor(), LinearGradientMode.Vertical)
					b.Blend = Functions.GetGradientBlend()
					e.Graphics.FillRectangle(b, rect)
				End Using
			Else
				Using b As New SolidBrush(RgManager.GetBaseSelectedColor())
					e.Graphics.FillRectangle(b, rect)
				End Using
			End If

			' DrawRectangle paints one pixel past Width and Height, so the outline is pulled in
			' further: for a 100x22 item it becomes x=2, width 96, height 21, ending at x=98 and
			' y=21, inside the item.
			rect.X += 1
			rect.Width -= 2
			rect.Height -= 1

			Using p As New Pen(RgManager.GetBorderSelectedColor())
				e.Graphics.DrawRectangle(p, rect)
			End Using
		Else
			' Idle drop-down items use the pressed menu color unless BackColorRg overrides it, and
			' then get the margin band drawn over their left side.
			Dim mBackColor = If(rgMenu.BackColorRg.IsEmpty, rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Pressed), rgMenu.BackColorRg)
			Using b = New SolidBrush(mBackColor)
				e.Graphics.FillRectangle(b, rect)
			End Using

			DrawMenuDropDownItemBitmapBar(e)
		End If
	End Sub

	Private Sub DrawMenuDropDownItemBitmapBar(ByVal e As ToolStripItemRenderEventArgs)
		' Horizontal band 28 pixels wide whose gradient runs left to right from the pressed to the
		' normal back color, the same colors the separator uses.
		Dim rect As New Rectangle(0, 0, 28, e.ToolStrip.Height)

		Using bb As New LinearGradientBrush(rect, rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Pressed), rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Normal), 0.0F, True)
			e.Graphics.FillRectangle(bb, rect)
		End Using
	End Sub

	Private Sub DrawMenuBarItemBackground(ByVal e As ToolStripItemRenderEventArgs)
		If rgMenu.basePalette Is Nothing OrElse rgMenu.basePalette.MenuStripPalette Is Nothing Then
			Exit Sub
		End If

		Dim rect As New Rectangle(Point.Empty, e.Item.Size)

		If (e.Item.Selected OrElse e.Item.Pressed) AndAlso e.Item.Enabled Then
			' Hover gets the selected highlight without a border; a pressed but not hovered bar
			' item gets the palette's pressed fill plus a border.
			If e.Item.Selected Then
				If RgManager.GetGradientSelected() Then
					Using b = New LinearGradientBrush(rect, RgManager.GetOtherSelectedColor(), RgManager.GetBaseSelectedColor(), LinearGradientMode.Vertical)
						b.Blend = Functions.GetGradientBlend()
						e.Graphics.FillRectangle(b, rect)
					End Using
				Else
					Using b = New SolidBrush(RgManager.GetBaseSelectedColor())
						e.Graphics.FillRectangle(b, rect)
					End Using
				End If
			Else
				Dim g_BackColor = rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Pressed)

				Using b = New SolidBrush(g_BackColor)
					e.Graphics.FillRectangle(b, rect)

					' The border width comes from the palette per style; the same brush object is
					' reused afterwards only to carry the border color into the pen.
					Dim g_BorderSize As Integer = rgMenu.basePalette.MenuStripPalette.GetBorderWidth(rgMenu.Style, Enums.State.Pressed)

					If g_BorderSize >= 0 Then
						' Keeps the right edge of the outline inside the item: with width 60 and
						' border 2 the rectangle becomes 58 wide.
						rect.Width -= g_BorderSize
						b.Color = rgMenu.basePalette.MenuStripPalette.GetBorderColor(rgMenu.Style, Enums.State.Pressed)

						Using p = New Pen(b.Color, g_BorderSize)
							e.Graphics.DrawRectangle(p, rect)
						End Using
					End If
				End Using
			End If
		Else
			' Idle bar items use the same panel color as the strip background, but always for the
			' Normal state rather than the strip's State.
			Dim mBackColor As Color = If(rgMenu.BackColorRg.IsEmpty, rgMenu.basePalette.PanelPalette.GetBackColor(rgMenu.Style, Enums.State.Normal), rgMenu.BackColorRg)

			Using b As New SolidBrush(mBackColor)
				e.Graphics.FillRectangle(b, rect)
			End Using
		End If
	End Sub

	Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
		Dim palette As Enums.PaleteType = RgManager.GetPaleteType()

		Select Case palette
			Case Enums.PaleteType.StandartColor, Enums.PaleteType.FormColor
				Exit Select
			Case Else
				MyBase.OnRenderItemText(e)
				Exit Sub
		End Select

		Dim rect = e.TextRectangle

		Dim mTColor As Color

		' Priority is disabled first, then hover, then pressed, then normal, so a disabled item
		' never shows a hover color.
		If Not e.Item.Enabled Then
			mTColor = rgMenu.basePalette.MenuStripPalette.GetContentColor(rgMenu.Style, Enums.State.Disabled)
		ElseIf e.Item.Selected OrElse e.Item.Pressed Then
			If e.Item.Selected Then
				mTColor = rgMenu.basePalette.MenuStripPalette.GetContentColor(rgMenu.Style, Enums.State.Hover)
			Else
				mTColor = rgMenu.basePalette.MenuStripPalette.GetContentColor(rgMenu.Style, Enums.State.Pressed)
			End If
		Else
			mTColor = rgMenu.basePalette.MenuStripPalette.GetContentColor(rgMenu.Style, Enums.State.Normal)
		End If

		Using b As New SolidBrush(mTColor)
			' The Graphics is shared with the rest of the paint pass, so the previous hint is
			' saved and restored after drawing with ClearType.
			Dim f = e.Graphics.TextRenderingHint

			e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
			e.Graphics.DrawString(Functions.GetSrtingFromRect(e.Graphics, e.Item.Text, rect, e.Item.Font), e.Item.Font, b, rect, sf)
			e.Graphics.TextRenderingHint = f
		End Using
	End Sub

	Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
		' The menu strip itself keeps the base border; the custom frame below applies only to
		' other strips using this renderer.
		If TypeOf e.ToolStrip Is RgMenuStrip Then
			MyBase.OnRenderToolStripBorder(e)
			Exit Sub
		End If

		Dim palette As Enums.PaleteType = RgManager.GetPaleteType()

		Select Case palette
			Case Enums.PaleteType.StandartColor, Enums.PaleteType.FormColor
				Exit Select
			Case Else
				MyBase.OnRenderToolStripBorder(e)
				Exit Sub
		End Select

		' A 2-pixel gradient band down the left edge, matching the colors of the item margin band.
		Dim mRect As New Rectangle(0, 0, 2, e.AffectedBounds.Height)
		Dim mColor As Color

		Using b As New LinearGradientBrush(mRect, rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Pressed), rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Normal), 0.0F, True)
			e.Graphics.FillRectangle(b, mRect)
		End Using

		mColor = rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Normal)
		' The same 2-pixel rectangle is moved to the right edge and filled with the normal back
		' color.
		mRect.X = e.AffectedBounds.Right - 2

		Using b As New SolidBrush(mColor)
			e.Graphics.FillRectangle(b, mRect)
		End Using

		mColor = rgMenu.basePalette.MenuStripPalette.GetBorderColor(rgMenu.Style, Enums.State.Pressed)

		Using p As New Pen(mColor, 2)
			' The 2-pixel border is drawn after both bands so it sits on top of them.
			e.Graphics.DrawRectangle(p, e.AffectedBounds)
		End Using

		' Filled last so the active color covers the border where the drop-down meets its owner
		' item, leaving that edge open.
		mRect = e.ConnectedArea
		mColor = rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Active)

		Using b As New SolidBrush(mColor)
			e.Graphics.FillRectangle(b, mRect)
		End Using
	End Sub

	Protected Overrides Sub OnRenderSeparator(ByVal e As ToolStripSeparatorRenderEventArgs)
		Dim palette As Enums.PaleteType = RgManager.GetPaleteType()

		Select Case palette
			Case Enums.PaleteType.StandartColor, Enums.PaleteType.FormColor
				Exit Select
			Case Else
				MyBase.OnRenderSeparator(e)
				Exit Sub
		End Select

		' Starting at -1 and 28 wide, this covers the same margin columns as the item band, so the
		' band has no gap at separators.
		Dim rect As New Rectangle(-1, 0, 28, e.ToolStrip.DisplayRectangle.Height)

		Using b As New LinearGradientBrush(rect, rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Pressed), rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Normal), 0.0F, True)
			e.Graphics.FillRectangle(b, rect)
		End Using

		' Everything right of the band gets the pressed menu color, as idle drop-down items do.
		rect.X = 26
		rect.Width = e.ToolStrip.DisplayRectangle.Right

		Dim back As Color = rgMenu.basePalette.MenuStripPalette.GetBackColor(rgMenu.Style, Enums.State.Pressed)

		Using b As New SolidBrush(back)
			e.Graphics.FillRectangle(b, rect)
		End Using

		' A wide faint white line with a thinner dark gray line over it, inset one pixel at each
		' end: with DisplayRectangle.Right 150 the wide line runs 6 to 140 and the gray one 7 to
		' 139, both at y=2.
		Dim from As New Point(6, 2)
		Dim [to] As New Point(e.ToolStrip.DisplayRectangle.Right - 10, 2)

		Using p As New Pen(Color.FromArgb(40, Color.White), 2)
			p.EndCap = LineCap.Round
			p.StartCap = LineCap.Round
			e.Graphics.DrawLine(p, from, [to])

			p.Color = Color.DarkGray
			p.Width = 1
			from.X += 1
			[to].X -= 1

			e.Graphics.DrawLine(p, from, [to])
		End Using
	End Sub

End Class
End Namespace
