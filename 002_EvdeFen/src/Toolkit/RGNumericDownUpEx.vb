' Builds an integer spin box from a designer-made text box, txt_data, and a button panel,
' pn_button. Value is not stored anywhere: the getter parses txt_data.Text, and the setter clamps
' to Minimum..Maximum before writing the text back. Typed text goes through the same setter via
' TextChanged, and fl_Value stops that write from looping. The panel paints hover-coloured
' triangles; left clicks and the Up and Down keys step Value by Increment. WndProc draws the outer
' border through the window DC, and the colour depends on fl_focused, which follows the text box's
' forwarded focus events.
Imports System.Drawing.Drawing2D

Namespace Toolkit
Partial Public Class RGNumericDownUpEx : Inherits UserControl


    Private _borderColor As Color = Color.Gray
    Private _focusBorderColor As Color
    Private bRectagle As Rectangle = Nothing, upRectagle As Rectangle = Nothing, downRectagle As Rectangle = Nothing
    Private upPath As New Drawing2D.GraphicsPath, downPath As New Drawing2D.GraphicsPath
    ''' <summary>
    ''' The defaults give a range of 0..100 with a step of 1; the Minimum and Maximum setters keep
    ''' Minimum &lt;= Maximum.
    ''' </summary>
    Private _Increment As Integer = 1, _Minimum As Integer = 0, _Maximum As Integer = 100
    Private fl_Value As Boolean
    Private flUp As Boolean, flDown As Boolean
    Private mousePos As Point = Nothing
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
            If value.A <> 255 Then value = Color.FromArgb(value.R, value.G, value.B)
            _borderColor = value
            Invalidate()
        End Set
    End Property
    Property Increment As Integer
        Get
            Return _Increment
        End Get
        Set(ByVal b_value As Integer)
            ' Zero or a negative step is ignored and the old step is kept, so UpButton never
            ' lowers the value.
            If b_value <= 0 Then Return
            _Increment = b_value
        End Set
    End Property
    Property Minimum() As Integer
        Get
            Return _Minimum
        End Get
        Set(ByVal newValue As Integer)
            ' With Maximum 100, setting Minimum to 150 stores 100.
            If newValue > Maximum Then newValue = Maximum
            If _Minimum <> newValue Then
                _Minimum = newValue
                ' This assignment goes through the Value setter, which clamps against the new
                ' bounds and rewrites the text.
                If Value < newValue Then Value = newValue
            End If
        End Set
    End Property
    Property Maximum() As Integer
        Get
            Return _Maximum
        End Get
        Set(ByVal newValue As Integer)
            ' This mirrors Minimum: with Minimum 10, setting Maximum to 5 stores 10, and a larger
            ' Value is lowered to it.
            If newValue < Minimum Then newValue = Minimum
            If _Maximum <> newValue Then
                _Maximum = newValue
                If Value > newValue Then Value = newValue
            End If
        End Set
    End Property

    Property Value() As Integer
        Get
            Dim tx_value As Integer
            ' On failure TryParse leaves 0, so empty, non-numeric or out-of-range text reads as 0.
            Integer.TryParse(txt_data.Text, tx_value)
            Return tx_value
        End Get
        Set(ByVal value As Integer)
            Dim tx_value As Integer
            Integer.TryParse(txt_data.Text, tx_value)
            ' With a range of 0..100, 130 becomes 100 and -5 becomes 0.
            If value < Minimum Then
                value = Minimum
            ElseIf value > Maximum Then
                value = Maximum
            End If
            ' Nothing is written when the clamped value equals the parsed text. For example,
            ' assigning 0 while the text is empty leaves it empty.
            If value = tx_value Then Return
            ' fl_Value marks writes made here. txt_data_TextChanged returns early while it is
            ' set.
            fl_Value = True
            ' The integer becomes text through implicit conversion.
            txt_data.Text = value
            fl_Value = False
        End Set
    End Property
#End Region
#Region "Map Siz"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' The control paints itself, and all painting goes through WM_PAINT.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)

        ' Add any initialization after the InitializeComponent() call.
        DoubleBuffered = True
        SetRgStyle(Nothing, Nothing)
        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub
    Private Sub SetRgStyle(sender As Object, e As EventArgs)
        _focusBorderColor = RgManager.GetBorderSelectedColor()
        Invalidate()
    End Sub
    Private Sub SetButtons()
        ' The rectangle is in panel coordinates and shrunk by one pixel on each side, so an 18x22
        ' panel gives (1,1,16,20).
        bRectagle = New Rectangle(New Point(0, 0), pn_button.Size)
        bRectagle.Inflate(-1, -1)
        ' For that panel, up is (1,1,16,10) and down is (1,12,16,10). Row 11 between them lies in
        ' neither half.
        upRectagle = New Rectangle(bRectagle.Location, New Size(bRectagle.Width, Math.Round(bRectagle.Height / 2)))
        downRectagle = New Rectangle(upRectagle.X, upRectagle.Bottom + 1, upRectagle.Width, upRectagle.Height)


        ' CX is 9. The up triangle spans x 3..15 at y 10 with its tip at (9,4); the down triangle
        ' is (14,13),(4,13),(9,18).
        Dim CX As Double = bRectagle.X + bRectagle.Width / 2
        upPath = New Drawing2D.GraphicsPath
        upPath.AddLines(New Point() {New Point(CX - 6, upRectagle.Bottom - 1), New Point(CX + 6, upRectagle.Bottom - 1), New Point(CX, upRectagle.Bottom - 7)})
        upPath.CloseFigure()

        downPath = New Drawing2D.GraphicsPath
        downPath.AddLines(New Point() {New Point(CX + 5, downRectagle.Top + 1), New Point(CX - 5, downRectagle.Top + 1), New Point(CX, downRectagle.Top + 6)})
        downPath.CloseFigure()
    End Sub
    Private Sub DownButton()
        ' Stepping goes through the Value setter, so it stops at the bounds: at Minimum 0, a down
        ' step leaves 0 and the text is unchanged.
        Me.Value -= Me.Increment
    End Sub

    Private Sub UpButton()
        Me.Value += Me.Increment
    End Sub
#End Region
#Region "Events"
    Private Sub pn_button_Paint(sender As Object, e As PaintEventArgs) Handles pn_button.Paint


        Using b As New SolidBrush(BackColor)
            e.Graphics.FillRectangle(b, bRectagle)

            ' While the control is disabled, both triangles are light gray regardless of hover.
            b.Color = If(Enabled, If(flUp, RgManager.GetBaseSelectedColor(), RgManager.GetBasePalette.ButtonPalette.GetBackColor(Enums.Style.Base, Enums.State.Normal)), Color.LightGray)
            e.Graphics.FillPath(b, upPath)

            b.Color = If(Enabled, If(flDown, RgManager.GetBaseSelectedColor(), RgManager.GetBasePalette.ButtonPalette.GetBackColor(Enums.Style.Base, Enums.State.Normal)), Color.LightGray)
            e.Graphics.FillPath(b, downPath)
        End Using
    End Sub

    Private Sub pn_button_Resize(sender As Object, e As EventArgs) Handles pn_button.Resize
        ' The rectangles and paths are rebuilt from the panel's new size.
        SetButtons()
        mousePos = Nothing
    End Sub

    Private Sub pn_button_MouseMove(sender As Object, e As MouseEventArgs) Handles pn_button.MouseMove

        mousePos = e.Location
        ' Hit testing matches RGNumericDownUp and uses the same gap row.
        If upRectagle.Contains(e.Location) Then
            If flUp = False Then
                flUp = True
                flDown = False
                pn_button.Invalidate()
            End If
        ElseIf downRectagle.Contains(e.Location) Then
            If flDown = False Then
                flDown = True
                flUp = False

                pn_button.Invalidate()
            End If
        Else
            If flDown Or flUp Then
                flDown = False
                flUp = False
                pn_button.Invalidate()
            End If

        End If
    End Sub

    Private Sub pn_button_MouseLeave(sender As Object, e As EventArgs) Handles pn_button.MouseLeave

        mousePos = Nothing
        If flDown OrElse flUp Then
            flDown = False
            flUp = False
            pn_button.Invalidate()
        End If
    End Sub

    Private Sub pn_button_MouseDown(sender As Object, e As MouseEventArgs) Handles pn_button.MouseDown
        ' The text box takes focus first, so the border switches colour and later key presses
        ' reach txt_data.
        txt_data.Focus()
        If (flDown OrElse flUp) AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            If flUp Then
                UpButton()
            ElseIf flDown Then
                DownButton()
            End If
        End If
    End Sub

    Private Sub RGNumericDownUpEx_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        ' Clicks on the control's own surface send focus to the text box.
        txt_data.Focus()
    End Sub

    Private Sub txt_data_TextChanged(sender As Object, e As EventArgs) Handles txt_data.TextChanged
        If fl_Value Then Return
        Dim tx As Integer
        Integer.TryParse(txt_data.Text, tx)

        ' User edits are clamped as they are typed: with Maximum 100, typing 1, 5, 0 shows "1",
        ' then "15", then "100".
        Value = tx
    End Sub

    Private Sub txt_data_GotFocus(sender As Object, e As EventArgs) Handles txt_data.GotFocus
        ' Focus sits on the child text box, so its focus events are forwarded to set fl_focused
        ' and repaint the border.
        OnGotFocus(e)
    End Sub

    Private Sub txt_data_LostFocus(sender As Object, e As EventArgs) Handles txt_data.LostFocus
        OnLostFocus(e)
    End Sub
    <Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function GetWindowDC(hWnd As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function ReleaseDC(hWnd As IntPtr, hDC As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function RedrawWindow(hWnd As IntPtr, lprc As IntPtr, hrgn As IntPtr, flags As UInteger) As Boolean
    End Function

    Private Const WM_NCPAINT As Integer = &H85
    Private Const WM_PAINT As Integer = &HF
    Private Const RDW_INVALIDATE As UInteger = &H1
    Private Const RDW_IUPDATENOW As UInteger = &H100
    Private Const RDW_FRAME As UInteger = &H400
    Private fl_focused As Boolean
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' Mono paints its own frame in the non-client area on WM_NCPAINT, after WM_PAINT, so the
        ' border is drawn after that message too.
        If (m.Msg = WM_PAINT OrElse m.Msg = WM_NCPAINT) AndAlso BorderStyle <> BorderStyle.None Then


            Dim pen_border As Color
            ' fl_focused is used because Focused stays false while focus is on txt_data.
            If fl_focused Then
                pen_border = _focusBorderColor
            Else
                pen_border = _borderColor
            End If

            ' The window DC includes the non-client area, so the rectangle (0,0,Width-1,Height-1)
            ' traces the outermost pixels. The DC is released after the Graphics is disposed.
            Dim DevC As IntPtr = GetWindowDC(Handle)

            Using g = Graphics.FromHdc(DevC)
                Using P_Border As New Pen(pen_border)
                    g.DrawRectangle(P_Border, New Rectangle(0, 0, Width - 1, Height - 1))
                End Using
            End Using

            ReleaseDC(Handle, DevC)
        End If
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        fl_focused = True
        ' The repaint makes WndProc redraw the border in the focus colour.
        If BorderStyle <> BorderStyle.None AndAlso fl_focused Then Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        mousePos = Nothing
        ' The flag is cleared before the base handler runs, so any repaint already uses the normal
        ' border colour.
        fl_focused = False
        MyBase.OnLostFocus(e)
        If BorderStyle <> BorderStyle.None Then Invalidate()
    End Sub
    Private Sub txt_data_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_data.KeyPress

    End Sub

    Private Sub txt_data_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_data.KeyDown
        ' KeyData must equal the bare key, so Shift+Up and similar combinations are ignored.
        ' Handled keeps the text box from moving the caret.
        If e.KeyData = Keys.Up Then

            UpButton()
            e.Handled = True
        ElseIf e.KeyData = Keys.Down Then

            DownButton()
            e.Handled = True
        End If
    End Sub
#End Region

End Class
End Namespace
