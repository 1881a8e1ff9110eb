' Draws a ListBox in the shared theme colours. Selected items get a gradient or solid fill with an
' outline and themed text, and the window frame gets a one-pixel border that switches to the focus
' colour. SetRgStyle reads colours from RgManager at construction and again on each
' GlobalPaleteChanged. The frame border is drawn in WndProc after WM_NCPAINT, so resize, focus and
' BorderColor changes call RedrawWindow on the frame to trigger it. DrawMode is pinned to
' OwnerDrawFixed so OnDrawItem does the item painting.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Namespace Toolkit
''' <summary>
''' 支持不同主题色控件，需配合CD_ThemeControl.vb使用
''' </summary>
<ToolboxBitmap(GetType(RGListBox), "EvdeFen.RGListBox.bmp")>
Public Class RGListBox : Inherits ListBox

#Region "NativeMethods"

    ''' <summary>
    ''' Win32 calls used to draw on the whole window, including its non-client frame, and to force
    ''' that frame to repaint.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowDC")>
    Private Shared Function GetWindowDC(hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="ReleaseDC")>
    Private Shared Function ReleaseDC(hWnd As IntPtr, hDC As IntPtr) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="RedrawWindow")>
    Private Shared Function RedrawWindow(hWnd As IntPtr, lprc As IntPtr, hrgn As IntPtr, flags As UInteger) As Boolean
    End Function

    Private Const WM_NCPAINT As Integer = &H85
    Private Const RDW_INVALIDATE As UInteger = &H1
    Private Const RDW_IUPDATENOW As UInteger = &H100
    Private Const RDW_FRAME As UInteger = &H400

#End Region '--> NativeMethods

#Region "初始化"
    ''' <summary>
    ''' SetRgStyle runs before the handler is attached so colours exist before the first paint.
    ''' RgManager then holds a reference to this control until the Disposed handler removes it.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        DoubleBuffered = True
        SetRgStyle(Nothing, Nothing)
        DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        AddHandler RgManager.GlobalPaleteChanged, AddressOf Me.SetRgStyle
    End Sub

    Private Sub RGListBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

    Private _borderColor As Color = Color.Gray
    Public Property BorderColor() As Color
        Get
            Return Me._borderColor
        End Get
        Set(ByVal value As Color)
            ' Empty colours are ignored and any alpha is dropped; ARGB(128, 200, 0, 0) is stored
            ' as (255, 200, 0, 0). Reading Handle here creates the window if it does not exist
            ' yet.
            If value.IsEmpty Then Exit Property
            If Not value.A = 255 Then
                value = Color.FromArgb(value.R, value.G, value.B)
            End If
            Me._borderColor = value
            RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_FRAME Or RDW_IUPDATENOW)
        End Set
    End Property

    ''' <summary>
    ''' _focusBorderColor and selectBorderColor both come from GetBorderSelectedColor; the first
    ''' colours the frame while focused, and the second outlines a selected item.
    ''' </summary>
    Private _focusBorderColor As Color
    ''' <summary>
    ''' 选中文本颜色
    ''' </summary>
    Private selectForeColor As Color
    ''' <summary>
    ''' 选中时边框颜色
    ''' </summary>
    Private selectBorderColor As Color
    ''' <summary>
    ''' 选中时颜色1
    ''' </summary>
    Private selectColor1 As Color
    ''' <summary>
    ''' 选中时颜色2
    ''' </summary>
    Private selectColor2 As Color
    Private isGradientSelect As Boolean

    Private Sub SetRgStyle(sender As Object, e As EventArgs)
        Me._focusBorderColor = RgManager.GetBorderSelectedColor()
        Me.selectForeColor = RgManager.GetForeSelectedColor()
        Me.selectBorderColor = RgManager.GetBorderSelectedColor()
        Me.selectColor1 = RgManager.GetOtherSelectedColor()
        Me.selectColor2 = RgManager.GetBaseSelectedColor()
        Me.isGradientSelect = RgManager.GetGradientSelected()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The frame rectangle depends on Width and Height, so it is repainted after every resize.
    ''' </summary>
    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_FRAME Or RDW_IUPDATENOW)
    End Sub

    Private Sub RGListBox_FocusChanged(sender As Object, e As EventArgs) Handles Me.GotFocus, Me.LostFocus
        ' The frame takes the focus border colour, so it is repainted.
        RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_FRAME Or RDW_IUPDATENOW)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base call paints the standard frame first. The rectangle drawn afterwards covers its
        ' outermost pixels in window coordinates, where (0, 0) is the frame's top-left corner.
        MyBase.WndProc(m)
        If m.Msg = WM_NCPAINT Then
            If Not BorderStyle = System.Windows.Forms.BorderStyle.None Then
                Dim c As Color = Me._borderColor
                If Me.Focused Then c = Me._focusBorderColor
                Dim vDC As IntPtr = GetWindowDC(Me.Handle)
                Using g As Graphics = Graphics.FromHdc(vDC)
                    Using p As New Pen(c)
                        g.DrawRectangle(p, New Rectangle(0, 0, Width - 1, Height - 1))
                    End Using
                End Using
                ' The DC is released only after the Graphics built on it has been disposed.
                ReleaseDC(Me.Handle, vDC)
            End If
        End If
    End Sub

#End Region

#Region "重绘"

    Private strFormat As StringFormat = New StringFormat() With {
        .LineAlignment = StringAlignment.Center,
        .Alignment = StringAlignment.Near,
        .Trimming = StringTrimming.EllipsisCharacter
    }

    <System.ComponentModel.Browsable(False)>
    Public Overrides Property DrawMode() As System.Windows.Forms.DrawMode
        Get
            Return MyBase.DrawMode
        End Get
        Set(ByVal value As System.Windows.Forms.DrawMode)
            ' Any assigned value is replaced by OwnerDrawFixed, which keeps OnDrawItem responsible
            ' for item painting.
            MyBase.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        End Set
    End Property


    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)

        ' Width and height shrink by one so DrawRectangle's outline stays inside e.Bounds; for a
        ' 100 by 16 item, the outline spans x offsets 0 to 99.
        Dim rect As New Rectangle(e.Bounds.Location, New Size(e.Bounds.Width - 1, e.Bounds.Height - 1))

        Using selectedBorderPen As Pen = New Pen(selectBorderColor),
            selectedForeBrush As SolidBrush = New SolidBrush(ForeColor)

            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                'Items处于选中状态
                'SmoothingMode设置的是图形的边缘消除模式。
                '    消除锯齿  SmoothingMode.AntiAlias
                '    表示消除模式设置为默认。  SmoothingMode.Default
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

                ' With isGradientSelect False both ends are selectColor2, giving a solid fill;
                ' otherwise the fill runs from selectColor1 at the top to selectColor2 at the
                ' bottom.
                Using gradientBrush As New LinearGradientBrush(rect,
                                                               If(isGradientSelect, selectColor1, selectColor2),
                                                               selectColor2,
                                                               LinearGradientMode.Vertical)
                    gradientBrush.Blend = Functions.GetGradientBlend()
                    e.Graphics.FillRectangle(gradientBrush, rect)
                End Using

                ' Anti-aliasing is turned off before the outline so the one-pixel border is drawn
                ' without smoothing.
                e.Graphics.SmoothingMode = SmoothingMode.Default
                e.Graphics.DrawRectangle(selectedBorderPen, rect)
                selectedForeBrush.Color = selectForeColor

            Else '没选中
                e.DrawBackground()
                selectedForeBrush.Color = ForeColor
            End If

            'TextRenderingHint设置的是文字的抗锯齿消除模式。
            ' 默认消除抗锯齿。  TextRenderingHint.SystemDefault
            ' 消除抗锯齿。  TextRenderingHint.AntiAlias
            ' 强制最小显示。  TextRenderingHint.AntiAliasGridFit
            '不支持抗锯齿。  TextRenderingHint.SingleBitPerPixel
            '支持抗锯齿的消除。  TextRenderingHint.ClearTypeGridFit
            If e.Index >= 0 AndAlso Items.Count <> 0 Then
                '* Make text look better in edit mode
                e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                ' Index is -1 when there is no item to draw, hence the guard above. strFormat
                ' centres the text vertically and trims it with an ellipsis inside rect.
                e.Graphics.DrawString(GetItemText(Items(e.Index)), Font, selectedForeBrush, rect, strFormat)
                e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
            End If

        End Using '-选中颜色-

    End Sub

#End Region '--> 重绘

End Class

End Namespace
