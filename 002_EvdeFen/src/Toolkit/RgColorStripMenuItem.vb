' Draws a menu item as a row of clickable color circles and raises SelectColor with the chosen
' color and its index. OnPaint lays out one circle per entry in ColorItems and records each
' circle's hit rectangle in mRectagles. OnMouseMove and OnMouseDown test the cursor only against
' those recorded rectangles, so hit testing depends on a paint having happened first. The hover
' and outline color comes from RgManager's selected border color and is refreshed whenever the
' global palette changes.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Toolkit
<ToolboxBitmap(GetType(RgColorStripMenuItem), "CData.RgColorStripMenuItem.bmp")>
Public Class RgColorStripMenuItem
	Inherits ToolStripMenuItem

	Public Event SelectColor As EventHandler(Of SelectColor_EventArgs)

	Public Class SelectColor_EventArgs
		Inherits EventArgs

		Public ReadOnly Color As Color
		Public ReadOnly Index As Integer

		Public Sub New(ByVal color As Color, ByVal index As Integer)
			Me.Color = color
			Me.Index = index
		End Sub

	End Class

	Private _interval As Integer = 4
	Private _colorWidth As Integer = 16
	Private _colorItems As Color() = {Color.White, Color.FromArgb(44, 187, 159), Color.FromArgb(248, 172, 89), Color.FromArgb(237, 85, 102)}
	''' <summary>
	''' Hit rectangles cached by OnPaint, one per color; sized for the four default colors and
	''' resized when ColorItems is set.
	''' </summary>
	Private mRectagles(3) As Rectangle
	Private mMousePosition As New Point
	''' <summary>
	''' Index of the hovered circle, or -1 when the cursor is over none.
	''' </summary>
	Private mSelectIndex As Integer = -1
	Private mSelectColor As Color

	Public Sub New()
		' The handler is removed on Disposed; otherwise the global event would keep this item
		' referenced.
		AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
		SetRgStyle(Nothing, Nothing)

	End Sub

	Private Sub RgColorStripMenuItem_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
		RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
	End Sub

	<Category("RG")>
	<Description("Расстояние между элементами")>
	Public Property Interval As Integer
		Get
			Return Me._interval
		End Get
		Set(ByVal value As Integer)
			' Clamped to 2..20 pixels of gap between circles, and only a real change repaints.
			If value < 2 Then
				value = 2
			End If
			If value > 20 Then
				value = 20
			End If

			If Me._interval <> value Then
				Me._interval = value
				Me.Invalidate()
			End If
		End Set
	End Property

	<Category("RG")>
	<Description("Ширина элемента")>
	Public Property ColorWidth As Integer
		Get
			Return _colorWidth
		End Get
		Set(value As Integer)
			' Clamped to 6..28 pixels of circle diameter.
			If value < 6 Then
				value = 6
			End If
			If value > 28 Then
				value = 28
			End If

			If _colorWidth <> value Then
				_colorWidth = value
				Invalidate()
			End If
		End Set
	End Property

	<Category("RG")>
	<Description("Список элементов")>
	Public Property ColorItems As Color()
		Get
			Return _colorItems
		End Get
		Set(value As Color())
			' An empty list is replaced by a single white entry so there is always at least one
			' circle.
			If value.Count = 0 Then
				value = {Color.White}
			End If

			_colorItems = value
			' ReDim without Preserve resets every hit rectangle to empty, so no circle can be hit
			' until the next paint fills them in.
			ReDim mRectagles(_colorItems.Count - 1)
			Invalidate()
		End Set
	End Property

	Protected Overrides Sub OnMouseLeave(e As EventArgs)
		MyBase.OnMouseLeave(e)

		mMousePosition = Point.Empty

		Invalidate()
	End Sub

	Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
		MyBase.OnMouseMove(e)
		' In the item's coordinates: Mono's ToolStrip gives e.Location in the strip's.
		mMousePosition = Owner.PointToClient(Control.MousePosition) - New Size(Bounds.Location)

		' The first cached rectangle containing the cursor wins; hovering the same circle again
		' returns without repainting.
		For n As Integer = 0 To mRectagles.Count - 1
			If mRectagles(n).Contains(mMousePosition) Then
				If mSelectIndex = n Then
					Return
				End If

				mSelectIndex = n
				Invalidate()
				Return
			End If
		Next

		' Leaving all circles repaints only if a circle was highlighted before.
		If mSelectIndex <> -1 Then
			mSelectIndex = -1
			Invalidate()
		End If
	End Sub

	Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
		MyBase.OnMouseDown(e)

		If Not Me.Enabled Then
			Exit Sub
		End If

		For n As Integer = 0 To mRectagles.Count - 1
			' The cursor position is recomputed here instead of reusing mMousePosition, so a click
			' is tested at its own point.
			If mRectagles(n).Contains(Owner.PointToClient(Control.MousePosition) - New Size(Bounds.Location)) Then
				RaiseEvent SelectColor(Me, New SelectColor_EventArgs(Me._colorItems(n), n))
				Exit For
			End If
		Next
	End Sub

	<Browsable(False)>
	Public Overrides Property DisplayStyle As ToolStripItemDisplayStyle
		Get
			' Always None, so the base menu item draws neither text nor image and only the circles
			' show.
			Return ToolStripItemDisplayStyle.None
		End Get
		Set(ByVal value As ToolStripItemDisplayStyle)
			MyBase.DisplayStyle = ToolStripItemDisplayStyle.None
		End Set
	End Property

	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		MyBase.OnPaint(e)
		e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
		' The item's own rectangle: Mono hands every item the strip's clip, in the strip's coordinates.
		Dim itemRect As New Rectangle(Point.Empty, Me.Size)

		' The menu highlight is white with a one-pixel outline in the selected color, inset like
		' the renderer's drop-down border.
		If Me.Selected Then
			Using b As New SolidBrush(Color.White)
				e.Graphics.FillRectangle(b, itemRect)
				b.Color = Me.mSelectColor

				Using p As New Pen(b)
					e.Graphics.DrawRectangle(p, New Rectangle(itemRect.X + 1, itemRect.Y, itemRect.Width - 2, itemRect.Height - 1))
				End Using
			End Using
		End If

		' The first circle starts 36 pixels in, right of the 28-pixel margin band.
		Dim offsetLeft As Integer = 30
		Dim mRectagle As New Rectangle(itemRect.X + offsetLeft, itemRect.Y, itemRect.Width - offsetLeft - 1, itemRect.Height)

		mRectagle.X = mRectagle.X + 6
		mRectagle.Width = Me._colorWidth
		mRectagle.Inflate(-1, -1)

		' With item height 22 and ColorWidth 16, the rectangle after Inflate is at y=1 with height
		' 20, so Y becomes 1 + (10 - 8) = 3 and the circle is 14x14 at x=37.
		mRectagle.Y = mRectagle.Y + (mRectagle.Height / 2 - Me._colorWidth / 2)
		mRectagle.Height = Me._colorWidth - 2

		For n As Integer = 0 To Me._colorItems.Count - 1
			Using b As New SolidBrush(Color.FromArgb(180, Color.White))
				Dim r As Rectangle = New Rectangle(mRectagle.Location, mRectagle.Size)
				' The hit and halo rectangle is 2 pixels larger on each side, so clicks on the
				' halo count: 18x18 at (35,1) in the example above.
				r.Inflate(2, 2)

				If Me.mRectagles(n) <> r Then
					Me.mRectagles(n) = r
				End If

				e.Graphics.FillEllipse(b, r)

				r.Inflate(-2, -2)

				If Me.Enabled Then
					b.Color = Me._colorItems(n)
					e.Graphics.FillEllipse(b, r)
					b.Color = If(n = mSelectIndex, mSelectColor, Color.LightGray)

					' The hovered circle gets a 2-pixel outline in the selected color; the others
					' get a 1-pixel light gray one.
					Using p As New Pen(b, If(n = mSelectIndex, 2, 1))
						e.Graphics.DrawEllipse(p, r)
					End Using
				Else
					b.Color = Color.LightGray
					e.Graphics.FillEllipse(b, r)
					b.Color = Color.Gray

					Using p As New Pen(b)
						e.Graphics.DrawEllipse(p, r)
					End Using
				End If
			End Using

			' Each following circle moves right by Interval plus ColorWidth, 20 pixels with the
			' defaults.
			mRectagle.Offset(Me._interval + Me._colorWidth, 0)
		Next
	End Sub

	Private Sub SetRgStyle(sender As Object, e As System.EventArgs)
		mSelectColor = RgManager.GetBorderSelectedColor()
	End Sub

	Public Overloads Function GetImage(ByVal index As Integer, ByVal backColor As Color) As Image
		' An out-of-range index yields Nothing instead of an image.
		If index < 0 OrElse index > Me._colorItems.Count - 1 Then
			Return Nothing
		End If

		' A ColorWidth-square bitmap with the color as an anti-aliased circle on a transparent
		' background; the caller owns and disposes it.
		Dim mImage As New Bitmap(Me._colorWidth, Me._colorWidth)

		Using g As Graphics = Graphics.FromImage(mImage)
			g.Clear(Color.Transparent)
			g.SmoothingMode = SmoothingMode.AntiAlias

			Using b As New SolidBrush(Me._colorItems(index))
				g.FillEllipse(b, New Rectangle(0, 0, Me._colorWidth - 1, Me._colorWidth - 1))

				b.Color = Color.LightGray
			End Using
		End Using

		Return mImage
	End Function
End Class
End Namespace
