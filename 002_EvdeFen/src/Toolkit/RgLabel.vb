' A label that paints its own text and, when BorderStyle is not None, a one-pixel border in
' BorderColor drawn over the non-client frame after WM_NCPAINT. Size and colour changes call
' RedrawWindow with the frame flag so the border is repainted, and the label invalidates itself
' whenever RgManager raises its global palette event. Text layout uses a StringFormat built from
' TextAlign, AutoEllipsis, RightToLeft and AutoSize.
Imports System.Runtime.InteropServices

Namespace Toolkit
<ToolboxBitmap(GetType(Label))>
Public Class RgLabel
    Inherits Label
    Private Const WM_NCPAINT As Integer = &H85
    Private Const RDW_INVALIDATE As UInteger = &H1
    Private Const RDW_IUPDATENOW As UInteger = &H100
    Private Const RDW_FRAME As UInteger = &H400  'Flag used to//spercify a non-client RW_FRAMECHANGED 

    <DllImport("user32.dll")>
    Private Shared Function GetWindowDC(hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function ReleaseDC(hWnd As IntPtr, hDC As IntPtr) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Shared Function RedrawWindow(hWnd As IntPtr, lprc As IntPtr, hrgn As IntPtr, flags As UInteger) As Boolean
    End Function

#Region " RG "

    Private _borderColor As Color = Color.Gray
    ''' <summary>
    ''' Gets or sets the border color of control
    ''' </summary>
    ''' <value>The border color.</value>
    Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(value As Color)
            ' An empty colour leaves the border unchanged; any other colour is stored with full
            ' alpha, so the border is opaque.
            If value.IsEmpty Then
                Return
            Else
                If value.A <> 255 Then
                    value = Color.FromArgb(value.R, value.G, value.B)
                End If
                _borderColor = value
                ' The frame flag forces WM_NCPAINT, where WndProc draws the border in the new
                ' colour.
                RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_IUPDATENOW Or RDW_FRAME)
            End If
        End Set
    End Property


#End Region
#Region " Base "
    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        SetRgStyle(Nothing, Nothing)
        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

    ''' <summary>
    ''' The manager's event keeps a delegate to this label until it is removed here.
    ''' </summary>
    Private Sub RgLabel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub
    ''' <summary>
    ''' Called once by the constructor and on every palette change; it only requests a repaint.
    ''' </summary>
    Private Sub SetRgStyle(ByVal sender As Object, ByVal e As System.EventArgs)
        Invalidate()
    End Sub
#End Region
#Region "Render"


    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)

        RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_IUPDATENOW Or RDW_FRAME)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' Any border style other than None gets the same single-colour rectangle over the outer
        ' edge of the window.
        If m.Msg <> WM_NCPAINT OrElse BorderStyle = BorderStyle.None Then
            Return
        End If
        Dim hdc As IntPtr = GetWindowDC(Me.Handle)
        Using g As Graphics = Graphics.FromHdc(hdc)

            Using borderPen = New Pen(_borderColor)
                g.DrawRectangle(borderPen, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
            End Using

        End Using
        ReleaseDC(Me.Handle, hdc)
    End Sub

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
    End Sub

    ''' <summary>
    ''' Paints text only, without the base OnPaint, inside the rectangle that DeflateRect returns
    ''' for the client area and Padding. The StringFormat and brush are made for each paint and
    ''' disposed.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim newSpace = DrawingFunction.DeflateRect(ClientRectangle, Padding)
        Using sf As StringFormat = CreateStringFormat(Me, TextAlign, AutoEllipsis)
            Using textBrush As Brush = New SolidBrush(ForeColor)
                e.Graphics.DrawString(Text, Font, textBrush, newSpace, sf)
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' The caller owns the returned StringFormat and must dispose it. Ellipsis trimming adds
    ''' LineLimit, so only whole lines are laid out; AutoSize adds MeasureTrailingSpaces.
    ''' </summary>
    Friend Function CreateStringFormat(ctl As Control, alignment As ContentAlignment, showEllipsis As Boolean) As StringFormat
        Dim drawingHelper As StringFormat = StringFormatForAlignment(alignment)
        If ctl.RightToLeft = RightToLeft.Yes Then
            drawingHelper.FormatFlags = drawingHelper.FormatFlags Or StringFormatFlags.DirectionRightToLeft
        End If
        If showEllipsis Then
            drawingHelper.Trimming = StringTrimming.EllipsisCharacter
            drawingHelper.FormatFlags = drawingHelper.FormatFlags Or StringFormatFlags.LineLimit
        End If
        If ctl.AutoSize Then
            drawingHelper.FormatFlags = drawingHelper.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
        End If
        Return drawingHelper
    End Function

    ''' <summary>
    ''' BottomRight gives Far in both directions, and MiddleLeft gives Near horizontally and Center
    ''' vertically.
    ''' </summary>
    Friend Shared Function StringFormatForAlignment(align As ContentAlignment) As StringFormat
        Dim format As StringFormat = New StringFormat()
        format.Alignment = TranslateAlignment(align)
        format.LineAlignment = TranslateLineAlignment(align)
        Return format
    End Function


    ''' <summary>
    ''' Vertical placement: the bottom row is Far, the middle row Center, and the top row Near.
    ''' </summary>
    Private Shared Function TranslateLineAlignment(align As ContentAlignment) As StringAlignment
        Select Case align
            Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                Return StringAlignment.Far
            Case ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight
                Return StringAlignment.Center
            Case Else
                Return StringAlignment.Near
        End Select
    End Function

    ''' <summary>
    ''' Horizontal placement: the right column is Far, the centre column Center, and the left column
    ''' Near.
    ''' </summary>
    Friend Shared Function TranslateAlignment(align As ContentAlignment) As StringAlignment
        Select Case align
            Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                Return StringAlignment.Far
            Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                Return StringAlignment.Center
            Case Else
                Return StringAlignment.Near
        End Select
    End Function
#End Region
End Class
End Namespace
