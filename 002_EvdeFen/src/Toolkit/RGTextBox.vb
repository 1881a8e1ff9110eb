Namespace Toolkit
<ToolboxBitmap(GetType(RgNumericTextBox), "CData.RgNumericTextBox.bmp")>
Public Class RgNumericTextBox : Inherits RgTextBox
    ''' <summary>
    ''' The separator is read once from the current culture when the control is constructed.
    ''' </summary>
    Public ReadOnly decimalSeparator As String
    Private _decimalPlaces As UInt16 = 0

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        decimalSeparator = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' Empty text starts as "0".
        If Me.Text = "" Then Me.Text = "0"
    End Sub
    ''' <summary>
    ''' Gets or sets the number of decimal places to display in the control.
    ''' </summary>
    Property DecimalPlaces() As UInt16
        Get
            Return _decimalPlaces
        End Get
        Set(value As UInt16)
            If _decimalPlaces = value Then Return
            _decimalPlaces = value
            ' Assigning Text to itself re-runs the formatting in OnTextChanged. With a "."
            ' separator, "3.14159" at 2 places becomes "3.14".
            Text = Text
        End Set
    End Property
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        'Permette di inserire solo numeri, backspac, delete (KeyChar non rileva i tati ctrl+x, ctrl+c, ctrl+v, ctrl+z):
        If CStr(e.KeyChar) = decimalSeparator AndAlso Me.Text.Contains(decimalSeparator) Then
            e.Handled = True
        ElseIf Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso CStr(e.KeyChar) <> decimalSeparator Then
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' Raises the TextChanged event.
    ''' </summary>
    ''' <param name="e">An EventArgs object that contains the event data.</param>
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        ' Unparsable text becomes 0. The format uses a leading zero, no parentheses and no digit
        ' grouping: 0.5 at 2 places gives "0.50". The Text assignment re-enters this method once,
        ' finds equal text and stops. It moves the caret, which goes back after the character just
        ' typed.
        Dim tmp = 0R
        Double.TryParse(Text, tmp)
        Dim newText = FormatNumber(tmp, Me.DecimalPlaces, TriState.True, TriState.False, TriState.False)
        Dim caret = SelectionStart
        If Text <> newText Then Text = newText : SelectionStart = caret
        MyBase.OnTextChanged(e)
    End Sub
End Class

<ToolboxBitmap(GetType(RgTextBox), "CData.RgTextBox.bmp")>
Public Class RgTextBox : Inherits TextBox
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
    Private Const RDW_INVALIDATE As UInteger = &H1
    Private Const RDW_IUPDATENOW As UInteger = &H100
    Private Const RDW_FRAME As UInteger = &H400

    Private _borderColor As Color = Color.Gray
    Private _focusBorderColor As Color
    Private _placeholder As String

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetRgStyle(Nothing, Nothing)
        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle

    End Sub

    Private Sub RgTextBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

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
            ' RDW_FRAME with immediate update repaints the non-client frame now, so the new border
            ' colour shows at once.
            RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_IUPDATENOW Or RDW_FRAME)
        End Set
    End Property

    ''' <summary>
    '''       Gets or sets a placeholder that appears when no text typed in.
    ''' </summary>
    Public Property Placeholder() As String
        Get
            Return _placeholder
        End Get
        Set(ByVal value As String)
            _placeholder = value
            Invalidate()
        End Set
    End Property
    Private Sub SetRgStyle(sender As Object, e As EventArgs)

        _focusBorderColor = RgManager.GetBorderSelectedColor()
        Invalidate()
    End Sub
    Protected Overrides Sub OnSizeChanged(e As EventArgs)

        MyBase.OnSizeChanged(e)
        RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_IUPDATENOW Or RDW_FRAME)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' The border is painted after the default non-client painting, through the window DC, so
        ' it covers the standard frame. Mono has no non-client area for a TextBox and draws its
        ' own frame on WM_PAINT (&HF), so the border is painted after that message too.
        If (m.Msg = WM_NCPAINT OrElse m.Msg = &HF) AndAlso BorderStyle <> BorderStyle.None Then

            Dim pen_border As Color
            If Focused Then
                pen_border = _focusBorderColor
            Else
                pen_border = _borderColor
            End If

            Dim DevC As IntPtr = GetWindowDC(Handle)

            Using g = Graphics.FromHdc(DevC)
                Using P_Border As New Pen(pen_border)
                    g.DrawRectangle(P_Border, New Rectangle(0, 0, Width - 1, Height - 1))
                End Using

            End Using

            ReleaseDC(Handle, DevC)
        End If

        ' &HF is WM_PAINT. The italic grey placeholder is drawn after the default painting, only
        ' when unfocused, with empty text and a non-empty placeholder.
        If m.Msg = &HF AndAlso Not Focused AndAlso String.IsNullOrEmpty(Text) AndAlso Not String.IsNullOrEmpty(Placeholder) Then
            Using g As Graphics = CreateGraphics(), italic As New Font(Font, FontStyle.Italic)
                TextRenderer.DrawText(g, Placeholder, italic, ClientRectangle, SystemColors.GrayText, BackColor, TextFormatFlags.[Default])
            End Using
        End If
    End Sub

End Class
End Namespace
