' A link label that keeps the standard link painting and adds a one-pixel border in BorderColor
' over its non-client frame whenever BorderStyle is not None. Colour and size changes force the
' frame to repaint through RedrawWindow, and palette changes from RgManager invalidate the
' control.
Imports System.Runtime.InteropServices

Namespace Toolkit
<ToolboxBitmap(GetType(LinkLabel))>
Public Class RgLinkLabel
    Inherits LinkLabel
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
            If value.IsEmpty Then
                Return
            Else
                ' A translucent colour is made opaque before it is stored, and an empty colour is
                ' ignored.
                If value.A <> 255 Then
                    value = Color.FromArgb(value.R, value.G, value.B)
                End If
                _borderColor = value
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
    ''' Removes the delegate that the constructor added to the manager's event.
    ''' </summary>
    Private Sub RgLinkLabel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub
    Private Sub SetRgStyle(ByVal sender As Object, ByVal e As System.EventArgs)
        Invalidate()
    End Sub
#End Region
#Region "Render"


    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)

        ' The border is drawn in the non-client area, so the frame is repainted at the new size.
        RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_IUPDATENOW Or RDW_FRAME)
    End Sub

    ''' <summary>
    ''' After the default non-client painting, the outer edge is covered with a rectangle in
    ''' _borderColor through the window DC, which is released afterwards.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg <> WM_NCPAINT OrElse Me.BorderStyle = BorderStyle.None Then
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

#End Region
End Class
End Namespace
