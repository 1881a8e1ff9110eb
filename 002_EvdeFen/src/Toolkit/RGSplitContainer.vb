' Fills the splitter bar of a SplitContainer with a colour taken either from an explicit override
' or from the shared RgManager palette. The constructor subscribes to
' RgManager.GlobalPaleteChanged and the Disposed handler removes that subscription, so a palette
' switch repaints each live instance. Style, colour and resize changes only call Invalidate, which
' leaves OnPaint to choose the colour again on every paint.
Imports System.ComponentModel
Namespace Toolkit
<ToolboxBitmap(GetType(RGSplitContainer), "EvdeFen.RgPanel.bmp")>
Public Class RGSplitContainer
    Inherits SplitContainer
    Private _style As Enums.Style = Enums.Style.Base
    ''' <summary>
    ''' Color.Empty means no override, and OnPaint then takes the panel palette's back colour for
    ''' the current style in the Normal state.
    ''' </summary>
    Private _backColor As Color = Color.Empty
    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        DoubleBuffered = True
        ' The event on RgManager keeps a reference to this control until the Disposed handler
        ' removes it again.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
        AddHandler Panel1.SizeChanged, AddressOf PanelSizeChange
        Invalidate()
    End Sub

    Private Sub RGSplitContainer_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
        RemoveHandler Panel1.SizeChanged, AddressOf PanelSizeChange
    End Sub

    Private Sub PanelSizeChange(sender As Object, ByVal e As System.EventArgs)
    End Sub

    <Category("RG")>
    Public Property RG_Style() As Enums.Style
        Get
            Return _style
        End Get
        Set(Value As Enums.Style)
            If _style <> Value Then
                _style = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_BackColor As Color
        Get
            Return _backColor
        End Get
        Set(value As Color)
            If _backColor <> value Then
                _backColor = value
                Invalidate()
            End If
        End Set
    End Property
    Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
        Invalidate()
    End Sub
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' With the Windows palette type only the base painting runs, so the splitter keeps the
        ' system look.
        If RgManager.GetPaleteType() = Enums.PaleteType.Windows Then
            MyBase.OnPaint(e)
            Return
        End If
        MyBase.OnPaint(e)
        ' When either panel is collapsed the splitter is not shown, so no fill is drawn.
        If Panel1Collapsed OrElse Panel2Collapsed Then Return
        Dim useColor As Color = _backColor
        If (useColor.IsEmpty) Then useColor = RgManager.GetBasePalette().PanelPalette.GetBackColor(_style, Enums.State.Normal)
        Using sb As New SolidBrush(useColor)
            e.Graphics.FillRectangle(sb, SplitterRectangle)
        End Using
    End Sub
    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Invalidate()
    End Sub
    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        MyBase.OnControlAdded(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Const WM_WINDOWPOSCHANGING As Integer = &H46
        Const WM_WINDOWPOSCHANGED As Integer = &H47
        Const WM_ERASEBKGND As Integer = &H14
        Const WM_SIZE As Integer = &H5

        Select Case msg.Msg
            Case WM_WINDOWPOSCHANGING

            Case WM_WINDOWPOSCHANGED

            Case WM_ERASEBKGND

            Case WM_SIZE

        End Select
        ' Every message, including the four matched above, reaches the base handler unchanged.
        MyBase.WndProc(msg)
    End Sub
End Class
End Namespace
