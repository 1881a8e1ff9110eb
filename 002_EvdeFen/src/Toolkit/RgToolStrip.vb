' Draws a ToolStrip in the colours of the RgManager palette. RgToolStrip installs a
' ToolBarRenderer and a ToolBarColorTable, and both keep a reference to the strip, so on each
' paint they read its RG_Style and the current global palette. The renderer and colour-table
' members that check the palette type fall back to the stock professional rendering under the
' Windows palette and use palette colours otherwise. The strip listens to the shared
' GlobalPaleteChanged event and repaints, so a palette switch shows on the next paint without a
' new renderer.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing.Text

Namespace Toolkit
    <ToolboxBitmap(GetType(RgToolStrip), "EvdeFen.RgToolStrip.bmp")>
    Public Class RgToolStrip : Inherits ToolStrip

#Region "Properties"

        Private _style As Enums.Style = Enums.Style.Base

        <Category("RG")>
        Public Property RG_Style As Enums.Style
            Get
                Return Me._style
            End Get
            Set(value As Enums.Style)
                ' Returns early on an unchanged value, so setting the same style does not trigger
                ' a repaint.
                If Me._style = value Then Return

                Me._style = value
                ' The renderer and colour table read RG_Style while painting, so invalidating is
                ' all a new style needs to show.
                Invalidate()
            End Set
        End Property

#End Region

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
            DoubleBuffered = True

            ' The event is shared, so the manager holds a reference to this strip until Dispose
            ' removes the handler; each palette change only repaints.
            AddHandler RgManager.GlobalPaleteChanged, AddressOf GlobalPaleteChanged

            RenderMode = ToolStripRenderMode.Professional
            ' Both objects receive this strip so they can read RG_Style on every paint instead of
            ' caching a colour at construction.
            Me.Renderer = New ToolBarRenderer(Me, New ToolBarColorTable(Me))
        End Sub

        ''' <summary>
        ''' The handler is removed here, not on Disposed: Mono's strip drops its event handlers
        ''' before it raises Disposed.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            RemoveHandler RgManager.GlobalPaleteChanged, AddressOf GlobalPaleteChanged
            MyBase.Dispose(disposing)
        End Sub

        Private Sub GlobalPaleteChanged(ByVal sender As Object, ByVal e As EventArgs)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            ' Layout requests raised while the base handles the resize are deferred and run once
            ' when ResumeLayout performs the pending layout.
            SuspendLayout()
            MyBase.OnResize(e)
            ResumeLayout()
        End Sub

    End Class

    ''' <summary>
    ''' Supplies colours to the professional renderer. In each member here that checks the palette,
    ''' the empty Windows case falls through to the base colour and any other palette returns early.
    ''' </summary>
    Public Class ToolBarColorTable : Inherits ProfessionalColorTable

        Private ReadOnly _toolBar As RgToolStrip

        Public Sub New(toolBar As RgToolStrip)
            _toolBar = toolBar
        End Sub

        Public Overrides ReadOnly Property ToolStripBorder As Color
            Get
                Select Case RgManager.GetPaleteType
                    Case Enums.PaleteType.Windows

                    Case Else
                        ' The border uses the same panel back colour as the background fill, so
                        ' under a custom palette it does not stand out from the strip.
                        Return RgManager.GetBasePalette.PanelPalette.GetBackColor(_toolBar.RG_Style, Enums.State.Normal)
                End Select

                Return MyBase.ToolStripBorder
            End Get
        End Property

        Public Overrides ReadOnly Property GripLight As Color
            Get
                ' Black at alpha 70 of 255 darkens whatever background lies beneath, so grips and
                ' separators stay visible under every palette, the Windows one included.
                Return Color.FromArgb(70, Color.Black)
            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorLight As Color
            Get
                Return Color.FromArgb(70, Color.Black)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedBorder As Color
            Get
                Select Case RgManager.GetPaleteType
                    Case Enums.PaleteType.Windows

                    Case Else
                        Return RgManager.GetBorderSelectedColor
                End Select

                Return MyBase.ButtonSelectedBorder
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedGradientEnd As Color
            Get
                Select Case RgManager.GetPaleteType
                    Case Enums.PaleteType.Windows

                    Case Else
                        Return RgManager.GetBaseSelectedColor
                End Select

                Return MyBase.ButtonSelectedGradientEnd
            End Get
        End Property

        ''' <summary>
        ''' With gradient selection on, the hover gradient runs from the other selected colour to
        ''' the base selected colour. With it off, begin and end are both the base selected colour,
        ''' which gives a flat fill.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedGradientBegin As Color
            Get
                Select Case RgManager.GetPaleteType
                    Case Enums.PaleteType.Windows

                    Case Else
                        If RgManager.GetGradientSelected Then
                            Return RgManager.GetOtherSelectedColor
                        End If

                        Return RgManager.GetBaseSelectedColor
                End Select

                Return MyBase.ButtonSelectedGradientBegin
            End Get
        End Property

    End Class

    Public Class ToolBarRenderer : Inherits ToolStripProfessionalRenderer

        Private ReadOnly _toolBar As RgToolStrip

        Public Sub New(toolBar As RgToolStrip, colorTable As ProfessionalColorTable)
            MyBase.New(colorTable)
            _toolBar = toolBar

            ' Turns off the rounded corners that the professional renderer draws by default.
            RoundedEdges = False
        End Sub

        Protected Overrides Sub OnRenderToolStripBackground(e As ToolStripRenderEventArgs)
            Select Case RgManager.GetPaleteType
                Case Enums.PaleteType.Windows

                Case Else
                    Dim fill = RgManager.GetBasePalette.PanelPalette.GetBackColor(_toolBar.RG_Style, Enums.State.Normal)
                    Using brush = New SolidBrush(fill)
                        ' AffectedBounds is filled with one solid colour and the method returns,
                        ' so the base gradient background is never drawn under a custom palette.
                        e.Graphics.FillRectangle(brush, e.AffectedBounds)
                    End Using
                    Return
            End Select

            MyBase.OnRenderToolStripBackground(e)
        End Sub

        Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
            Select Case RgManager.GetPaleteType()
                Case Enums.PaleteType.Windows

                Case Else
                    ' Disabled items are drawn by the base renderer alone.
                    If Not e.Item.Enabled Then
                        MyBase.OnRenderItemText(e)
                        Return
                    End If
                    ' Gray is only a starting value: disabled items have already returned, so one
                    ' of the two branches below replaces it.
                    Dim textColor = Color.Gray

                    ' Selected outranks the item's own colour.
                    If e.Item.Selected Then
                        textColor = RgManager.GetForeSelectedColor()
                    ElseIf e.Item.Enabled Then
                        textColor = e.Item.ForeColor
                    End If

                    e.Graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
                    Using brush = New SolidBrush(textColor)
                        If e.TextDirection = ToolStripTextDirection.Horizontal Then
                            e.Graphics.DrawString(e.Text, e.Item.Font, brush, e.TextRectangle.Location)
                        ElseIf e.TextDirection = ToolStripTextDirection.Vertical270 Then
                            ' Example: with TextRectangle Left 4, Top 10 and Height 50 the point
                            ' is (-60, 4). After the -90 degree rotation it lands at (4, 60), the
                            ' bottom-left corner of the rectangle, so the text runs upward from
                            ' there.
                            e.Graphics.RotateTransform(-90.0F)
                            Dim point = New Point(-e.TextRectangle.Top - e.TextRectangle.Height, e.TextRectangle.Left)
                            e.Graphics.DrawString(e.Text, e.Item.Font, brush, point)
                            ' Rotating back by 90 degrees restores the transform, so later drawing
                            ' on this Graphics is not turned.
                            e.Graphics.RotateTransform(90.0F)
                        ElseIf e.TextDirection = ToolStripTextDirection.Vertical90 Then
                            ' DirectionVertical draws the string top to bottom from the
                            ' rectangle's location without touching the transform.
                            Dim format As New StringFormat() With {
                            .FormatFlags = StringFormatFlags.DirectionVertical
                        }
                            e.Graphics.DrawString(e.Text, e.Item.Font, brush, e.TextRectangle.Location, format)
                        End If
                    End Using
                    Return
            End Select

            MyBase.OnRenderItemText(e)
        End Sub

    End Class

    ''' <summary>
    ''' Holds two points in public mutable fields; the constructor copies both arguments.
    ''' </summary>
    Public Class Line
        Public p1 As Point
        Public p2 As Point
        Public Sub New(ByVal p1 As Point, ByVal p2 As Point)
            Me.p1 = p1
            Me.p2 = p2
        End Sub
    End Class
End Namespace
