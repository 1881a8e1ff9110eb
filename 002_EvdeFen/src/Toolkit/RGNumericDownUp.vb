' Turns a NumericUpDown into a themed spin box: the built-in spin-button child is hidden, and two
' triangles are painted where it was. SetButtons builds the hit rectangles and triangle paths from
' that child's bounds, once in the constructor and again on every resize. Mouse handlers keep the
' flUp/flDown hover flags; OnPaint reads them to colour the triangles, and OnMouseDown reads them
' to choose UpButton or DownButton. The focus border colour comes from RgManager and is refreshed
' whenever the global palette changes, until Disposed unsubscribes.
Namespace Toolkit
Public Class RGNumericDownUp : Inherits NumericUpDown
    Private _borderColor As Color = Color.Gray
    Private _focusBorderColor As Color
    ''' <summary>
    ''' bRectagle is the hidden child's whole area; upRectagle and downRectagle are its halves, used
    ''' for hit testing.
    ''' </summary>
    Private bRectagle As Rectangle = Nothing, upRectagle As Rectangle = Nothing, downRectagle As Rectangle = Nothing
    Private upPath As New Drawing2D.GraphicsPath, downPath As New Drawing2D.GraphicsPath
    Private mousePos As Point = Nothing
    ''' <summary>
    ''' Hover flags: MouseMove sets one and clears the other, so at most one is true.
    ''' </summary>
    Private flUp As Boolean, flDown As Boolean

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the color of the control's border .
    ''' </summary>
    Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            If value.IsEmpty = True Then Exit Property
            ' Transparency is dropped, so ARGB (128,255,0,0) is stored as (255,255,0,0).
            If value.A <> 255 Then value = Color.FromArgb(value.R, value.G, value.B)
            _borderColor = value
            Invalidate()
        End Set
    End Property
#End Region
    Public Sub New()
        DoubleBuffered = True
        SetRgStyle(Nothing, Nothing)
        ' The constructor takes Controls(0) as the spin-button child. Hiding it leaves its
        ' location and size in place, so they still define where the painted buttons go.
        Dim buttons = Controls(0)
        buttons.Visible = False
        SetButtons(buttons)
        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

    Private Sub RGNumericDownUp_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub
    Private Sub SetRgStyle(sender As Object, e As EventArgs)
        _focusBorderColor = RgManager.GetBorderSelectedColor()
        Invalidate()
    End Sub
    Private Sub SetButtons(cntrl As Control)


        bRectagle = New Rectangle(cntrl.Location, cntrl.Size)
        ' A child at (100,1) sized 16x20 gives up = (100,1,16,10) and down = (100,12,16,10).
        ' Math.Round rounds halves to even, so a height of 21 also gives halves of 10.
        upRectagle = New Rectangle(cntrl.Location, New Size(cntrl.Width, Math.Round(cntrl.Height / 2)))
        downRectagle = New Rectangle(upRectagle.X, upRectagle.Bottom + 1, upRectagle.Width, upRectagle.Height)

        ' With X 100 and width 16, CX is 108. The up triangle is (102,10),(114,10),(108,4),
        ' pointing up. The down triangle is (113,13),(103,13),(108,18), pointing down.
        Dim CX As Double = bRectagle.X + bRectagle.Width / 2
        upPath = New Drawing2D.GraphicsPath
        upPath.AddLines(New Point() {New Point(CX - 6, upRectagle.Bottom - 1), New Point(CX + 6, upRectagle.Bottom - 1), New Point(CX, upRectagle.Bottom - 7)})
        upPath.CloseFigure()

        downPath = New Drawing2D.GraphicsPath
        downPath.AddLines(New Point() {New Point(CX + 5, downRectagle.Top + 1), New Point(CX - 5, downRectagle.Top + 1), New Point(CX, downRectagle.Top + 6)})
        downPath.CloseFigure()
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        Dim buttons = Controls(0)
        SetButtons(buttons)
        mousePos = Nothing
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        Using b As New SolidBrush(BackColor)
            ' The child's area is covered with BackColor before the triangles are drawn on it.
            e.Graphics.FillRectangle(b, bRectagle)

            ' A hovered triangle uses the selected colour; otherwise it uses the palette's normal
            ' base button colour.
            b.Color = If(flUp, RgManager.GetBaseSelectedColor(), RgManager.GetBasePalette.ButtonPalette.GetBackColor(Enums.Style.Base, Enums.State.Normal))
            e.Graphics.FillPath(b, upPath)

            b.Color = If(flDown, RgManager.GetBaseSelectedColor(), RgManager.GetBasePalette.ButtonPalette.GetBackColor(Enums.Style.Base, Enums.State.Normal))
            e.Graphics.FillPath(b, downPath)
        End Using

        ' The border is drawn only while the control is focused and has a border style.
        If BorderStyle = BorderStyle.None OrElse Not Focused Then Return
        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, _focusBorderColor, ButtonBorderStyle.Solid)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        If BorderStyle <> BorderStyle.None Then Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        mousePos = Nothing
        MyBase.OnLostFocus(e)
        If BorderStyle <> BorderStyle.None Then Invalidate()
    End Sub
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        mousePos = e.Location
        ' Contains excludes the bottom row, and downRectagle starts one pixel lower. The row
        ' between the halves therefore matches neither, and both flags are cleared.
        If upRectagle.Contains(e.Location) Then
            ' The control repaints only when the hover state changes, not on every move.
            If flUp = False Then
                flUp = True
                flDown = False
                Invalidate()
            End If
        ElseIf downRectagle.Contains(e.Location) Then
            If flDown = False Then
                flDown = True
                flUp = False
                Invalidate()
            End If
        Else
            If flDown Or flUp Then
                flDown = False
                flUp = False
                Invalidate()
            End If

        End If
        MyBase.OnMouseMove(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        mousePos = Nothing
        If flDown OrElse flUp Then
            flDown = False
            flUp = False
            Invalidate()
        End If
        MyBase.OnMouseLeave(e)
    End Sub
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' A press acts only while a half is hovered and the left button is used. The hovered half
        ' steps Value through NumericUpDown's UpButton or DownButton, and then the base handler
        ' runs.
        If (flDown OrElse flUp) AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            If flUp Then
                UpButton()
            ElseIf flDown Then
                DownButton()
            End If
        End If
        MyBase.OnMouseDown(e)
    End Sub


End Class
End Namespace
