' Draws a custom button: a rounded body, a border, and a centered 16-pixel image and text,
' replacing the default Button look. The palette comes from RgManager when the control is built,
' is fetched again whenever the global palette-changed event fires, and the handler is removed on
' Disposed. The focus, mouse and Enabled handlers set and clear bit flags in _state. Paint
' combines that state with Style to look up radius, colors and border width from the palette, and
' every visible change ends in Invalidate so Paint runs again.
Imports System.ComponentModel, System.Drawing, System.Drawing.Drawing2D, System.Windows.Forms
Imports EvdeFen.Enums


Namespace Toolkit
<ToolboxBitmap(GetType(RgButton), "EvdeFen.RgButton.bmp")>
Public Class RgButton
    Inherits Button

#Region " Variables and Constructor "

    ''' <summary>
    ''' While this or its ButtonPalette is Nothing, Paint returns at once and draws nothing.
    ''' </summary>
    Private basePalette As IBasePalette
    ''' <summary>
    ''' Left Empty, the palette's back color is used; once set, it replaces the palette color in the
    ''' solid fill but not in the hover gradient.
    ''' </summary>
    Private _backColorRg As Color
    Private _style As Style = Style.Base
    Private _state As State = State.Normal
    ''' <summary>
    ''' Empty means the text color comes from the palette's content color for the current style and
    ''' state.
    ''' </summary>
    Private _RG_ForeColor As Color = Color.Empty

    Public Sub New()
        Me.DoubleBuffered = True
        ' The shared event holds a reference to this instance until RgButton_Disposed removes the
        ' handler.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
        basePalette = RgManager.GetBasePalette()
    End Sub


    ''' <summary>
    ''' Centers text vertically and aligns it left in its rectangle; Paint does the horizontal
    ''' centering by moving that rectangle.
    ''' </summary>
    Private ReadOnly sf As New StringFormat With {.LineAlignment = StringAlignment.Center, .Alignment = StringAlignment.Near}
    Private Const LABEL_SPACE As Integer = 6

#End Region

    Private Sub RgButton_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
    End Sub

    Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
        basePalette = RgManager.GetBasePalette()
        Invalidate()
    End Sub

    Private ReadOnly Property State As State
        Get
            Return _state
        End Get
    End Property

    <Browsable(True), Category("RG"), DisplayName("RG_Style")>
    Public Property Style As Style
        Get
            Return _style
        End Get
        Set(value As Style)
            If _style = value Then Return
            _style = value
            Invalidate()
        End Set
    End Property

    <Browsable(True), Category("RG")>
    Public Property RG_BackColor As Color
        Get
            Return _backColorRg
        End Get
        Set(value As Color)
            _backColorRg = value
            Invalidate()
        End Set
    End Property

    <Browsable(True), Category("RG")>
    Public Property RG_ForeColor As Color
        Get
            Return _RG_ForeColor
        End Get
        Set(value As Color)
            If _RG_ForeColor = value Then Return
            _RG_ForeColor = value
            Invalidate()
        End Set
    End Property

    Private Sub RgButton_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        If basePalette Is Nothing OrElse basePalette.ButtonPalette Is Nothing Then Return
        ' Clearing to the parent's color makes the corners outside the rounded path blend into the
        ' background.
        e.Graphics.Clear(Parent.BackColor)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' One pixel less in width and height keeps the right and bottom border strokes inside the
        ' client area.
        Dim r As New Rectangle(0, 0, Width - 1, Height - 1)

        Using rPath As GraphicsPath = Functions.DrawRoundRect(r, basePalette.ButtonPalette.GetBorderRadius(Style, State))
            ' Hovering with the gradient option on fills with RgManager's selection colors, so
            ' RG_BackColor has no effect in that case.
            If ((State And State.Hover) = State.Hover) AndAlso RgManager.GetGradientSelected() Then
                Using selGradient As New LinearGradientBrush(r, RgManager.GetOtherSelectedColor(), RgManager.GetBaseSelectedColor(), LinearGradientMode.Vertical)
                    selGradient.Blend = EvdeFen.Toolkit.Functions.GetGradientBlend()
                    e.Graphics.FillPath(selGradient, rPath)
                End Using
            Else
                Using bgBrush As New SolidBrush(basePalette.ButtonPalette.GetBackColor(Style, State))
                    If Not _backColorRg.IsEmpty Then
                        bgBrush.Color = _backColorRg
                    End If
                    e.Graphics.FillPath(bgBrush, rPath)
                End Using
            End If

            Dim borderWidth As Integer = basePalette.ButtonPalette.GetBorderWidth(Style, State)

            If (borderWidth > 0) Then
                Using pn As New Pen(basePalette.ButtonPalette.GetBorderColor(Style, State), borderWidth)
                    e.Graphics.DrawPath(pn, rPath)
                End Using
            End If

        End Using

        ' Each positive padding side shrinks the content rectangle that the image and text are
        ' laid out in.
        If Padding.Left > 0 Then
            r.X += Padding.Left
            r.Width -= Padding.Left
        End If

        If Padding.Top > 0 Then
            r.Y += Padding.Top
            r.Height -= Padding.Top
        End If

        If Padding.Right > 0 Then
            r.Width -= Padding.Right
        End If

        If Padding.Bottom > 0 Then
            r.Height -= Padding.Bottom
        End If

        ' The image box is 16x16 and vertically centered, e.g. r.Y 0 and r.Height 29 give
        ' CInt(6.5) = 6; with no image its width is 0.
        Dim imgRect As New Rectangle(r.X, CInt(r.Y + (r.Height / 2) - 8), If(Image Is Nothing, 0, 16), 16)
        ' The text starts 6 pixels after the image, or at r.X when there is no image.
        Dim textRect As New Rectangle(imgRect.Right + If(Image Is Nothing, 0, 6), r.Y, r.Width - imgRect.Width - If(Image Is Nothing, 0, 6), r.Height)
        Dim drawString As String = Functions.GetSrtingFromRect(e.Graphics, Text, textRect, Font)
        Dim drawStringWidth As SizeF = e.Graphics.MeasureString(drawString, Font)
        ' Narrowing the text box to the measured width plus 1 leaves the unused space free to
        ' split around the content.
        textRect.Width = CInt(drawStringWidth.Width + 1)
        ' Half of the spare width shifts both boxes, e.g. 99 - 16 - 40 - 6 = 37, giving an offset
        ' of 18; if the content is wider than r, the offset is not positive and the content stays
        ' left-aligned.
        Dim smOffset As Integer = r.Width - imgRect.Width - textRect.Width - If(imgRect.Width = 0, 0, 6)
        smOffset = CInt(smOffset / 2)

        If smOffset > 0 Then
            imgRect.Offset(smOffset, 0)
            textRect.Offset(smOffset, 0)
        End If

        If Image IsNot Nothing Then
            If (State And State.Disabled) = State.Disabled Then
                ' The generated grey bitmap is disposed right after drawing; the Image property
                ' itself is not touched.
                Using img As Bitmap = Functions.GetDisabledImage(Image)
                    e.Graphics.DrawImage(img, imgRect)
                End Using
            Else
                e.Graphics.DrawImage(Image, imgRect)
            End If

        End If

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

        ' Text color priority: hover uses RgManager's selected fore color, then RG_ForeColor if
        ' set, then the palette content color.
        Using tb As New SolidBrush(If((State And State.Hover) = State.Hover, RgManager.GetForeSelectedColor(), If(_RG_ForeColor.IsEmpty, basePalette.ButtonPalette.GetContentColor(Style, State), _RG_ForeColor)))
            e.Graphics.DrawString(drawString, Font, tb, textRect, sf)
        End Using

    End Sub

#Region " Mouse & Key Handlers "

    Private Sub RgButton_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        _state = _state Or State.Focus
        Invalidate()
    End Sub

    Private Sub RgButton_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ' Focus is cleared without Invalidate, so the change appears on the next repaint.
        _state = _state And Not State.Focus
    End Sub

    Private fl_press As Boolean = False

    Private Sub RgButton_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Only the left button counts, and fl_press blocks a second press from being recorded
        ' until MouseUp.
        If e.Button <> System.Windows.Forms.MouseButtons.Left OrElse fl_press Then Return
        fl_press = True
        ' Normal is removed while pressed, so palette lookups see Pressed on its own; MouseUp
        ' restores Normal.
        _state = _state And Not State.Normal
        _state = _state Or State.Pressed
        Invalidate()
    End Sub

    Private Sub RgButton_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        ' A MouseUp with no recorded left press leaves the state unchanged.
        If Not fl_press Then Return
        fl_press = False
        _state = _state And Not State.Pressed
        _state = _state Or State.Normal
        Invalidate()
    End Sub

    Private Sub RgButton_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        _state = _state Or State.Hover
        Invalidate()
    End Sub

    Private Sub RgButton_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        _state = _state And (Not State.Hover)
        Invalidate()
    End Sub

    Private Sub RgButton_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        ' The Disabled flag follows Enabled, and Paint uses it to pick the grey image.
        If Enabled Then
            _state = _state And (Not State.Disabled)
        Else
            _state = _state Or State.Disabled
        End If
        Invalidate()
    End Sub

#End Region

End Class
End Namespace
