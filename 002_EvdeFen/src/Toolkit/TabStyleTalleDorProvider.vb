' Supplies tab colours, brushes and the close button for an RgTabControl, on top of the rounded
' tab style it inherits. The brush, closer and colour members read the global palette from
' RgManager on every call, so a palette change shows on the next paint without resetting the
' provider. Most members return the base value under the Windows palette and palette colours
' otherwise. The tab fills also depend on the gradient setting and on the control's ActiveStyleRG
' flag. Tab state is read from the control each time: SelectedIndex marks the selected tab, and
' ActiveIndex is treated as hot when HotTrack is on.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Toolkit
    <ToolboxItem(False)>
    Public Class TabStyleTalleDorProvider
        Inherits TabStyleRoundedProvider

#Region " Constructors "
        Public Sub New(ByVal tabControl As RgTabControl)
            MyBase.New(tabControl)
            ' The fields are written directly. Under palettes other than Windows, the text colour
            ' getters below return palette colours instead of reading these values back.
            Me._Radius = 1
            Me._ShowTabCloser = True
            Me._CloserColorActive = Color.Red
            Me._CloserColor = Color.FromArgb(94, 79, 49)
            Me._TextColor = Color.White
            Me._TextColorDisabled = Color.Gray
            Me._BorderColor = Color.Transparent
            Me._BorderColorHot = Color.FromArgb(155, 167, 183)
            Me.Padding = New Point(6, 5)
        End Sub
#End Region

        ''' <summary>
        ''' Returns a new brush on each call, so the caller owns it and must dispose it.
        ''' </summary>
        Protected Overrides Function GetTabBackgroundBrush(ByVal index As Integer) As Brush
            ' The gradient path runs only when gradient selection is on and the control is not in
            ' RG style; otherwise the else branch paints a solid colour.
            If RgManager.GetGradientSelected AndAlso Not _TabControl.ActiveStyleRG Then
                Dim result As LinearGradientBrush = Nothing

                ' Both ends start at the same base colour, so any tab that no branch below changes
                ' is filled flat.
                Dim fillColor As Color = If(RgManager.GetPaleteType = Enums.PaleteType.Windows, _TabControl.Parent.BackColor, RgManager.GetBasePalette.PanelPalette.GetBackColor(_TabControl.RgStyle, Enums.State.Normal))
                Dim fillColor2 As Color = If(RgManager.GetPaleteType = Enums.PaleteType.Windows, _TabControl.Parent.BackColor, RgManager.GetBasePalette.PanelPalette.GetBackColor(_TabControl.RgStyle, Enums.State.Normal))

                If _TabControl.SelectedIndex = index Then
                    fillColor = RgManager.GetBaseSelectedColor
                    fillColor2 = RgManager.GetOtherSelectedColor
                ElseIf Not _TabControl.TabPages(index).Enabled Then
                    fillColor2 = fillColor
                Else
                    ' The hot tab gets a fixed grey on both ends, so hot tracking never shows a
                    ' gradient.
                    If Me.HotTrack AndAlso index = _TabControl.ActiveIndex Then
                        fillColor = Color.FromArgb(108, 116, 118)
                        fillColor2 = fillColor
                    End If
                End If

                Dim r As Rectangle = Me.GetTabRect(index)
                ' Example: tab rect (10, 0, 80, 20) inflates to (7, -3, 86, 26) and then shifts to
                ' (6, -4, 86, 26), so the brush area reaches past the tab on every side.
                r.Inflate(3, 3)
                r.X -= 1
                r.Y -= 1
                ' The colour order swaps with the alignment so fillColor2 always sits at the tab's
                ' outer edge, away from the page: top for Top, bottom for Bottom, left for Left,
                ' right for Right.
                Select Case _TabControl.Alignment
                    Case TabAlignment.Top
                        result = New LinearGradientBrush(r, fillColor2, fillColor, LinearGradientMode.Vertical)
                    Case TabAlignment.Bottom
                        result = New LinearGradientBrush(r, fillColor, fillColor2, LinearGradientMode.Vertical)
                    Case TabAlignment.Left
                        result = New LinearGradientBrush(r, fillColor2, fillColor, LinearGradientMode.Horizontal)
                    Case TabAlignment.Right
                        result = New LinearGradientBrush(r, fillColor, fillColor2, LinearGradientMode.Horizontal)
                End Select

                ' The blend from Functions.GetGradientBlend sets where along the brush the two
                ' colours mix, in place of an even linear transition.
                result.Blend = TabStyleTalleDorProvider.GetBackgroundBlend()
                Return result
            Else
                Dim result As LinearGradientBrush = Nothing
                ' On the solid path both gradient ends get the same colour, so the brush paints
                ' one flat colour.
                Dim fillColor As Color = If(RgManager.GetPaleteType = Enums.PaleteType.Windows, _TabControl.Parent.BackColor, RgManager.GetBasePalette.PanelPalette.GetBackColor(_TabControl.RgStyle, Enums.State.Normal))
                If _TabControl.SelectedIndex = index Then
                    ' In RG style the selected tab takes the control's own selected colour rather
                    ' than the global one.
                    If _TabControl.ActiveStyleRG Then
                        fillColor = _TabControl.GetSelectedTabColor
                    Else
                        fillColor = RgManager.GetBaseSelectedColor
                    End If
                ElseIf Not _TabControl.TabPages(index).Enabled Then
                    ' Disabled tabs get light grey here, while the gradient path keeps them at the
                    ' base colour.
                    fillColor = Color.LightGray
                Else
                    If Me.HotTrack AndAlso index = _TabControl.ActiveIndex Then
                        fillColor = Color.FromArgb(108, 116, 118)
                    End If
                End If

                Dim r As Rectangle = Me.GetTabRect(index)
                r.Inflate(3, 3)
                r.X -= 1
                r.Y -= 1
                Select Case _TabControl.Alignment
                    Case TabAlignment.Top
                        result = New LinearGradientBrush(r, fillColor, fillColor, LinearGradientMode.Vertical)
                    Case TabAlignment.Bottom
                        result = New LinearGradientBrush(r, fillColor, fillColor, LinearGradientMode.Vertical)
                    Case TabAlignment.Left
                        result = New LinearGradientBrush(r, fillColor, fillColor, LinearGradientMode.Horizontal)
                    Case TabAlignment.Right
                        result = New LinearGradientBrush(r, fillColor, fillColor, LinearGradientMode.Horizontal)
                End Select

                result.Blend = TabStyleTalleDorProvider.GetBackgroundBlend()
                Return result
            End If
        End Function
        ''' <summary>
        ''' Both brush paths use this, so gradient and solid brushes get the same blend.
        ''' </summary>
        Private Shared Function GetBackgroundBlend() As Blend
            Return Functions.GetGradientBlend()
        End Function


        ''' <summary>
        ''' Get brush to draw a given background tab
        ''' </summary>
        ''' <param name="index">An index of a tab</param>
        ''' <returns>A brush to be used drawing background of a given tab</returns>
        Public Overrides Function GetPageBackgroundBrush(ByVal index As Integer) As Brush
            ' Only the selected tab gets a visible page colour; every other path leaves
            ' Transparent. Each call returns a new SolidBrush that the caller owns.
            Dim pageBackColor As Color = Color.Transparent
            If _TabControl.SelectedIndex = index Then
                ' The menu-strip content colour is used only for the TalleDor palette combined with
                ' the RG style. Every other combination uses the global selected border colour.
                If RgManager.GetPaleteType <> Enums.PaleteType.TalleDor OrElse Not _TabControl.ActiveStyleRG Then
                    pageBackColor = RgManager.GetBorderSelectedColor
                Else
                    pageBackColor = RgManager.GetBasePalette.MenuStripPalette.GetContentColor(_TabControl.RgStyle, Enums.State.Normal)
                End If
            ElseIf Not _TabControl.TabPages(index).Enabled Then
                pageBackColor = Color.Transparent
            Else
                If Me._HotTrack AndAlso index = Me._TabControl.ActiveIndex Then
                    pageBackColor = Color.Transparent
                End If
            End If
            Return New SolidBrush(pageBackColor)
        End Function

#Region " Tab Button Overrides "

        ''' <summary>
        ''' Draw tab Closer
        ''' </summary>
        ''' <param name="index">The tab index to draw closer</param>
        ''' <param name="graphics">The graphics object that draws the closer</param>
        Protected Overrides Sub DrawTabCloser(ByVal index As Integer, ByVal graphics As Graphics)
            ' NoClosetTabs lists the indices of tabs that never show a closer.
            If Not Me._ShowTabCloser OrElse Me._TabControl.NoClosetTabs.Contains(index) Then
                Return
            End If
            Dim closerRect As Rectangle = Me._TabControl.GetTabCloserRect(index)

            graphics.SmoothingMode = SmoothingMode.AntiAlias
            ' When the mouse is over the closer, a white button with a gold-toned outline is drawn
            ' first, and then the X in the active closer colour on top of it.
            If closerRect.Contains(Me._TabControl.MousePosition) Then
                Using graphPath As GraphicsPath = TabStyleTalleDorProvider.GetCloserButtonPath(closerRect)
                    graphics.FillPath(Brushes.White, graphPath)
                    Using pen = New Pen(Color.FromArgb(229, 195, 101))
                        graphics.DrawPath(pen, graphPath)
                    End Using
                End Using
                Using graphPath = TabStyleProvider.GetCloserPath(closerRect)
                    Using pen = New Pen(Me._CloserColorActive)
                        pen.Width = 2.0!
                        graphics.DrawPath(pen, graphPath)
                    End Using
                End Using
            Else
                ' The selected tab's X follows the palette under TalleDor. Other palettes use
                ' _CloserColor.
                If index = Me._TabControl.SelectedIndex Then
                    Using graphPath = TabStyleProvider.GetCloserPath(closerRect)
                        Using pen = New Pen(If(RgManager.GetPaleteType = Enums.PaleteType.TalleDor, RgManager.GetBasePalette.MenuStripPalette.GetContentColor(_TabControl.RgStyle, Enums.State.Normal), Me._CloserColor))
                            pen.Width = 2.0!
                            graphics.DrawPath(pen, graphPath)
                        End Using
                    End Using
                ElseIf index = Me._TabControl.ActiveIndex Then
                    Using graphPath = TabStyleProvider.GetCloserPath(closerRect)
                        Using pen = New Pen(Color.FromArgb(155, 167, 183))
                            pen.Width = 2.0!
                            graphics.DrawPath(pen, graphPath)
                        End Using
                    End Using
                End If
            End If
        End Sub
        ''' <summary>
        ''' Example: closerRect (100, 10, 8, 8) gives a top edge at y 8 from x 99 to 109, a right
        ''' edge at x 110 from y 9 to 19, a bottom edge at y 20 from x 109 to 99 and a left edge at
        ''' x 98 from y 19 to 9. AddLine joins each segment to the end of the previous one, so the
        ''' corners become one-pixel diagonals and the button sits two pixels outside closerRect.
        ''' </summary>
        Private Shared Function GetCloserButtonPath(ByVal closerRect As Rectangle) As GraphicsPath
            Dim graphPath As GraphicsPath = New GraphicsPath()
            graphPath.AddLine(closerRect.X - 1, closerRect.Y - 2, closerRect.Right + 1, closerRect.Y - 2)
            graphPath.AddLine(closerRect.Right + 2, closerRect.Y - 1, closerRect.Right + 2, closerRect.Bottom + 1)
            graphPath.AddLine(closerRect.Right + 1, closerRect.Bottom + 2, closerRect.X - 1, closerRect.Bottom + 2)
            graphPath.AddLine(closerRect.X - 2, closerRect.Bottom + 1, closerRect.X - 2, closerRect.Y - 1)
            graphPath.CloseFigure()
            Return graphPath
        End Function

#End Region

#Region "property"

        Public Overrides Property TextColorSelected() As Color

            Get

                ' Under the Windows palette the stored base value is returned; other palettes
                ' ignore it.
                If RgManager.GetPaleteType = Enums.PaleteType.Windows Then
                    Return MyBase.TextColorSelected
                End If

                ' When ActiveStyleRG is off, the first and last branches both return the global
                ' selected fore colour, so in effect RG style alone selects the pressed content
                ' colour.
                If RgManager.GetGradientSelected AndAlso Not _TabControl.ActiveStyleRG Then
                    Return RgManager.GetForeSelectedColor
                ElseIf _TabControl.ActiveStyleRG Then
                    Return RgManager.GetBasePalette.MenuStripPalette.GetContentColor(_TabControl.RgStyle, Enums.State.Pressed)
                Else
                    Return RgManager.GetForeSelectedColor
                End If

            End Get
            Set(ByVal value As Color)
                ' The stored value is read back only through MyBase, under the Windows palette.
                MyBase.TextColorSelected = value
            End Set
        End Property

        Public Overrides Property TextColor() As Color
            Get
                If RgManager.GetPaleteType = Enums.PaleteType.Windows Then
                    Return MyBase.TextColor
                End If
                ' Taken from the menu-strip palette, not from the panel palette that fills the
                ' tabs.
                Return RgManager.GetBasePalette.MenuStripPalette.GetContentColor(_TabControl.RgStyle, Enums.State.Normal)

            End Get
            Set(ByVal value As Color)
                MyBase.TextColor = value
            End Set
        End Property

        Public Overrides Property TextColorDisabled() As Color
            Get
                If RgManager.GetPaleteType = Enums.PaleteType.Windows Then
                    Return MyBase.TextColorDisabled
                End If

                ' Under every palette other than Windows, the disabled-state content colour
                ' replaces the constructor's grey.
                Return RgManager.GetBasePalette.MenuStripPalette.GetContentColor(_TabControl.RgStyle, Enums.State.Disabled)
            End Get
            Set(ByVal value As Color)
                MyBase.TextColorDisabled = value
            End Set
        End Property

        Public Overrides Property BorderColorSelected() As Color
            Get
                If RgManager.GetPaleteType = Enums.PaleteType.Windows Then
                    Return MyBase.BorderColorSelected
                End If

                ' The pressed-state back colour of the menu-strip palette becomes the selected
                ' tab's border.
                Return RgManager.GetBasePalette.MenuStripPalette.GetBackColor(_TabControl.RgStyle, Enums.State.Pressed)
            End Get
            Set(ByVal value As Color)
                MyBase.BorderColorSelected = value
            End Set
        End Property

#End Region

    End Class
End Namespace
