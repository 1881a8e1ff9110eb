' Owner-drawn check box and radio button controls that paint their own background, check glyph,
' caption and optional border. The Checked and State setters call each other to stay in step, and
' each change requests a repaint. The hover border color and the check mark color come from
' RgManager. They are loaded once in the constructor and loaded again whenever its palette-changed
' event fires; the handler is removed on Disposed. Paint computes one layout rectangle, then draws
' the glyph and the text inside it, and the radio button subclass replaces only the glyph drawing.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace Toolkit
<ToolboxBitmap(GetType(Rg_CheckBox), "EvdeFen.Rg_CheckBox.bmp")>
Public Class Rg_CheckBox
    Inherits Control

    '*****Events
    Public Event CheckedChange As EventHandler
    Public Event CheckStatusChange As EventHandler

    Private _borderColor As Color = Color.Gray
    Private _borderStyle As BorderStyle = BorderStyle.None
    ''' <summary>
    ''' Gap between the check glyph and the caption; OnDrawText shifts the text by CheckWidth plus
    ''' this value, so with 14 and 6 the text starts 20 pixels into the layout rectangle.
    ''' </summary>
    Private _indent As UShort = 6
    Private _checkWidth As UShort = 14
    ''' <summary>
    ''' Set by mouse enter and leave; DrawCheck in both classes uses it to pick sBorderColor for the
    ''' glyph outline.
    ''' </summary>
    Protected isHover As Boolean = False 'Boolean iye Default False denir. Atamaya Gerek yok.
    ''' <summary>
    ''' This field and checkColor are filled only by SetRgStyle from the RgManager palette.
    ''' </summary>
    Protected sBorderColor As Color
    Protected checkColor As Color
    Private _checked As Boolean = False
    Private _state As CheckState = CheckState.Unchecked
    ''' <summary>
    ''' Built once in the constructor and reused by every caption draw: left-aligned, vertically
    ''' centered, with an ellipsis when the text is too long.
    ''' </summary>
    Private ReadOnly sf_nce As StringFormat

    Sub New()
        sf_nce = New StringFormat With {
            .Alignment = StringAlignment.Near,
            .LineAlignment = StringAlignment.Center,
            .Trimming = StringTrimming.EllipsisCharacter
        }
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        DoubleBuffered = True
        ' Called directly so both palette colors are set before the first paint, not only after a
        ' palette-changed event.
        SetRgStyle(Nothing, Nothing)
        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

    ''' <summary>
    ''' The subscription is on a shared RgManager event, so without this removal the manager would
    ''' keep referencing the disposed control and keep invalidating it.
    ''' </summary>
    Private Sub Rg_CheckBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

    <Category("RG")>
    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set
            If Value.IsEmpty Then Exit Property
            ' Alpha is forced opaque; for example ARGB(128,255,0,0) is stored as
            ' ARGB(255,255,0,0). Empty colors are ignored above.
            If Value.A <> 255 Then Value = Color.FromArgb(Value.R, Value.G, Value.B)
            _borderColor = Value
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property BorderStyle As BorderStyle
        Get
            Return _borderStyle
        End Get
        Set
            ' Fixed3D is silently rejected, and any other non-None style draws the same one-pixel
            ' rectangle in OnPaintBorder.
            If _borderStyle <> Value AndAlso Value <> Windows.Forms.BorderStyle.Fixed3D Then
                _borderStyle = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property Indent As UShort
        Get
            Return _indent
        End Get
        Set
            If _indent <> Value Then
                _indent = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property CheckWidth As UShort
        Get
            Return _checkWidth
        End Get
        Set
            If _checkWidth <> Value Then
                _checkWidth = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property [Checked] As Boolean
        Get
            Return _checked
        End Get
        Set
            If _checked <> Value Then
                ' _checked is assigned before State so that, when the State setter checks Checked,
                ' its condition is already false and it does not call back. For example, Checked =
                ' True sets State to Checked, and CheckedChange is raised once.
                _checked = Value
                If Value Then
                    State = CheckState.Checked
                Else
                    State = CheckState.Unchecked
                End If
                Invalidate()
                RaiseEvent CheckedChange(Me, New EventArgs())
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property State As CheckState
        Get
            Return _state
        End Get
        Set
            ' Setting Indeterminate leaves _checked unchanged, so a checked box set to
            ' Indeterminate still reports Checked = True. Setting Checked here calls the Checked
            ' setter, which finds _state already equal and does not recurse.
            If _state <> Value Then
                _state = Value
                If Value = CheckState.Checked AndAlso Not [Checked] Then
                    [Checked] = True
                ElseIf Value = CheckState.Unchecked AndAlso [Checked] Then
                    [Checked] = False
                ElseIf Value = CheckState.Indeterminate Then
                End If
                Invalidate()
            End If
        End Set
    End Property

    Private Sub SetRgStyle(sender As Object, e As EventArgs)
        sBorderColor = RgManager.GetBorderSelectedColor()
        checkColor = RgManager.GetBasePalette().ButtonPalette.GetBackColor(Enums.Style.Base, Enums.State.Normal)
        Invalidate()
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Hidden from the property grid only; the base behavior is passed through unchanged.
    ''' </summary>
    <Browsable(False)>
    Public Overrides Property MinimumSize As Size
        Get
            Return MyBase.MinimumSize
        End Get
        Set
            MyBase.MinimumSize = Value
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set
            MyBase.MaximumSize = Value
        End Set
    End Property

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        isHover = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        isHover = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnClick(e As EventArgs)
        ' The Checked setter raises CheckedChange.
        Checked = Not [Checked]
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' Clears the whole client area with BackColor, so nothing from the parent shows through.
        e.Graphics.Clear(BackColor)
    End Sub

    Protected Sub OnPaintBorder(e As PaintEventArgs)
        If BorderStyle <> Windows.Forms.BorderStyle.None Then
            Using p = New Pen(BorderColor)
                ' Width - 1 and Height - 1 keep the right and bottom edges of the one-pixel pen
                ' inside the client area.
                e.Graphics.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        OnPaintBackground(e)
        Dim drawRect As Rectangle = GetDrawRectagle(e)
        OnPaintCheck(drawRect, e)
        OnDrawText(drawRect, e)
        ' The border is drawn last, so the glyph or the text cannot paint over it.
        OnPaintBorder(e)
    End Sub

    Private Sub OnDrawText(rect As Rectangle, e As PaintEventArgs)
        Dim checkAndIndent As Integer = CheckWidth + Indent
        rect.Width -= checkAndIndent
        rect.X += checkAndIndent
        Dim textSize As Size = e.Graphics.MeasureString(Text, Font).ToSize()
        ' Centers the text line vertically: with a layout height of 24 and a text height of 16, Y
        ' moves down by 4.
        rect.Y = CInt(rect.Y + (rect.Height / 2 - textSize.Height / 2))
        rect.Height = textSize.Height
        e.Graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        Using b = New SolidBrush(ForeColor)
            e.Graphics.DrawString(Text, Font, b, rect, sf_nce)
        End Using
        ' Restores the hint so that later drawing on the same Graphics is not affected.
        e.Graphics.TextRenderingHint = TextRenderingHint.SystemDefault
    End Sub

    Private Sub OnPaintCheck(rect As Rectangle, e As PaintEventArgs)
        ' The square is centered vertically and raised 1 pixel: with Y 1, height 24 and width 14,
        ' its top is 1 + 12 - 7 - 1 = 5.
        Dim rectCheck = New Rectangle(rect.X, CInt(rect.Y + (CDbl(rect.Height) / 2) - (_checkWidth / 2) - 1), _checkWidth, _checkWidth)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        DrawCheck(rectCheck, e.Graphics)
        e.Graphics.SmoothingMode = SmoothingMode.Default
    End Sub

    ''' <summary>
    ''' Fills the rounded box white, or light gray when disabled. The outline is gray when disabled,
    ''' sBorderColor while hovered, and light gray otherwise. A checked state draws a check stroke
    ''' inset 3 pixels, and Indeterminate fills a gray rounded square inset 2 pixels.
    ''' </summary>
    Protected Overridable Sub DrawCheck(rect As Rectangle, gr As Graphics)
        Using path = Functions.DrawRoundRect(rect, 2.0F)
            Using b = New SolidBrush(If(Enabled, Color.White, Color.LightGray))
                gr.FillPath(b, path)
                b.Color = If(Not Enabled, Color.Gray, If(isHover, sBorderColor, Color.LightGray))

                Using p = New Pen(b)
                    gr.DrawPath(p, path)

                    ' When State is Indeterminate, the filled square is drawn even if Checked is
                    ' True, because the branches below test State rather than Checked.
                    If [Checked] OrElse State = CheckState.Indeterminate Then
                        p.Color = If(Enabled, If(State = CheckState.Indeterminate, Color.Gray, checkColor), Color.Gray)
                        p.Width = 2.0F
                        p.EndCap = LineCap.Round
                        p.StartCap = LineCap.Round

                        If State = CheckState.Checked Then
                            rect.Inflate(-3, -3)
                        Else
                            rect.Inflate(-2, -2)
                        End If

                        Using subpath As GraphicsPath = If(State = CheckState.Checked, DrawingFunction.GetCheckPath(rect), Functions.DrawRoundRect(rect, 2.0F))
                            If State = CheckState.Checked Then
                                gr.DrawPath(p, subpath)
                            Else
                                b.Color = p.Color
                                gr.FillPath(b, subpath)
                            End If
                        End Using
                    End If
                End Using
            End Using
        End Using
    End Sub

    Private Function GetDrawRectagle(e As PaintEventArgs) As Rectangle
        ' The height of a capital letter in the current Font sets the row height, rounded up to an
        ' even number.
        Dim textSize As Size = e.Graphics.MeasureString("U", Font).ToSize()
        Dim cotH As Integer = textSize.Height

        If cotH Mod 2 <> 0 Then
            cotH += 1
        End If

        ' For example, with Width 100, a border and no padding, cotW = 99 - 4 - 2 = 93. A "U"
        ' height of 15 gives cotH = 16 + 4 + 2 = 22.
        Dim cotW As Integer = Width - 1
        cotH += 4
        cotW -= 4

        If _borderStyle <> BorderStyle.None Then
            cotH += 2
            cotW -= 2
        End If

        cotH += (Padding.Top + Padding.Bottom)
        cotW -= (Padding.Left + Padding.Right)
        ' Resizes the control during paint when it is too small; with ResizeRedraw set, this
        ' triggers another paint at the new size.
        If Height < cotH + 2 Then Height = cotH + 2
        If Width < 20 Then Width = 20
        ' Centers the rectangle: with Width 100 and cotW 93, X is CInt(50 - 46.5) = 4. With Height
        ' 24 and cotH 22, Y is 1.
        Dim rect As Rectangle = New Rectangle(CInt((CDbl(Width) / 2) - (CDbl(cotW) / 2)), CInt((CDbl(Height) / 2) - (CDbl(cotH) / 2)), cotW, cotH)
        Return rect
    End Function
End Class

''' <summary>
''' Radio button that keeps the base class's state logic, click toggling and layout, and replaces
''' only the glyph with a circle.
''' </summary>
Public Class RG_RadioButton
    Inherits Rg_CheckBox

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub DrawCheck(rect As Rectangle, gr As Graphics)
        Using b = New SolidBrush(If(Enabled, Color.White, Color.LightGray))
            gr.FillEllipse(b, rect)
            b.Color = If(Not Enabled, Color.Gray, If(isHover, sBorderColor, Color.LightGray))

            Using p = New Pen(b)
                gr.DrawEllipse(p, rect)
            End Using

            ' Checked draws a filled dot inset 3 pixels in checkColor, and Indeterminate draws the
            ' same dot in gray.
            If [Checked] OrElse State = CheckState.Indeterminate Then
                b.Color = If(Enabled, If(State = CheckState.Indeterminate, Color.Gray, checkColor), Color.Gray)
                rect.Inflate(-3, -3)
                gr.FillEllipse(b, rect)
            End If
        End Using
    End Sub
End Class
End Namespace
