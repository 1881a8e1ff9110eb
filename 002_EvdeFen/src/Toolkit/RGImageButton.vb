' A self-sizing image button for WinForms that draws a 16 or 32 pixel image or a font glyph, one
' or two caption lines and an optional drop-down arrow. Each property setter, mouse event and
' palette change calls DrawMe and then Invalidate. DrawMe renders into the buffImg bitmap, and
' OnPaint only copies that bitmap to the screen. CreateBounds computes the size the content needs
' and pins the control to that size through MinimumSize and MaximumSize. The hover, pressed and
' disabled flags in _state choose the colours and images. Clicks either open the attached menu
' below the button or raise Click and, in checked mode, toggle Checked.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Namespace Toolkit
<DefaultEvent("Click")>
<ToolboxBitmap(GetType(RGImageButton), "EvdeFen.RGImageButton.bmp")>
Public Class RGImageButton
    Inherits UserControl

    ''' <summary>
    ''' Width in pixels reserved on the right for the drop-down arrow of a split button.
    ''' CreateBounds adds it to the width and PaintText takes it off the caption area.
    ''' </summary>
    Private Const SPLITER_SIZE As Int32 = 12

#Region "Properties"
    ''' <summary>
    ''' big gives a 36x36 base with a 32 pixel image and stacked captions. small gives a 20x20 base
    ''' with a 16 pixel image and a single caption line to its right.
    ''' </summary>
    Public Enum ButtonSize_Enums
        big
        small
    End Enum
    <Browsable(False)>
    Private ReadOnly Property RG_State() As State
        Get
            Return _state
        End Get
    End Property

    Private _style As Style = Style.Base

    ''' <summary>
    ''' Bit flags combined with Or and cleared with And Not by the mouse handlers and
    ''' OnEnabledChanged, so hover, pressed and disabled can be set at the same time.
    ''' </summary>
    Private _state As State = State.Normal

    Private _buttonSize As ButtonSize_Enums = ButtonSize_Enums.big

    ''' <summary>
    ''' Empty means PaintBackground uses the panel back colour of the palette. The constructor sets
    ''' it to Transparent.
    ''' </summary>
    Private _backColor As Color = Color.Empty
    Private _isSplitButton As Boolean = False

    Private _horizontalLabel As Boolean = False

    ''' <summary>
    ''' Kept trimmed and never Nothing by the RG_Text and RG_Text1 setters, so GetCaption can test
    ''' Length without a null check.
    ''' </summary>
    Private _text As String = ""
    Private _text1 As String = ""

    Private _image_16px As Image
    Private _image_32px As Image
    Private _image_16_disable As Image
    Private _image_32_disable As Image
    Private _image_16_hover As Image
    Private _image_32_hover As Image

    Private _contextMenu As RgContextMenu = Nothing

    Private _glifFontName As String = "ionicons"
    ''' <summary>
    ''' Upper-case hex code point of the glyph, or empty when no glyph is drawn. PaintImage draws
    ''' the glyph only while this is non-empty.
    ''' </summary>
    Private _glifCharUTF8 As String = ""
    Private _glifSize As Single = 16

#Enable Warning IDE0032

    ''' <summary>
    ''' Off-screen bitmap holding the last rendering. DrawMe replaces it whenever the computed
    ''' bounds differ from its size.
    ''' </summary>
    Private buffImg As Image

    Private _checked As Boolean = False
    Private _checkedMode As Boolean = False
    Private _checkedBorderColor As Color = Color.Gray
    Private _chekedLightColor As Color = Color.FromArgb(26, 179, 148)

    Private _showText As Boolean = True

    Private _RG_ForeColor As Color = Color.Empty

    ''' <summary>
    ''' Centred format used only to draw the glyph in PaintImage.
    ''' </summary>
    Private csf As StringFormat = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character}
#End Region


    ''' <summary>
    ''' Raised by the Checked setter only when the value actually changes, whether the change comes
    ''' from code or from a click in checked mode.
    ''' </summary>
    Event CheckedChange As EventHandler


    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.UserPaint Or
                 ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.ResizeRedraw Or
                 ControlStyles.SupportsTransparentBackColor Or
                 ControlStyles.OptimizedDoubleBuffer, True)
        DoubleBuffered = True

        ' Changes the colour from Empty, so the setter runs DrawMe once before any palette or
        ' images are assigned.
        RG_BackColor = Color.Transparent

        _image_16px = My.Resources.RG_image_16
        _image_32px = My.Resources.RG_image_32

        ' The handler is called at once so that the first rendering already uses the current
        ' global palette.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange
        OnGlobalPaletteChange(Nothing, Nothing)
    End Sub


    <Category("RG")>
    Public Property [Checked] As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            ' Redraw and event happen only on a real change, so assigning the same value never
            ' raises CheckedChange.
            If Not _checked = value Then
                _checked = value
                DrawMe()
                Invalidate()
                RaiseEvent CheckedChange(Me, New EventArgs())
            End If
        End Set
    End Property

    ''' <summary>
    ''' When true, each accepted click flips Checked. A checked button then draws with hover colours
    ''' and a coloured line at the bottom, and an unchecked one draws a border.
    ''' </summary>
    Public Property [CheckedMode] As Boolean
        Get
            Return _checkedMode
        End Get
        Set(ByVal value As Boolean)
            If Not _checkedMode = value Then
                _checkedMode = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property


    <Category("RG")>
    Public Property CheckedBorderColor As Color
        Get
            Return _checkedBorderColor
        End Get
        Set(ByVal value As Color)
            If (_checkedBorderColor <> value) Then
                _checkedBorderColor = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property CheckedLightColor As Color
        Get
            Return _chekedLightColor
        End Get
        Set(ByVal value As Color)
            If (_chekedLightColor <> value) Then
                _chekedLightColor = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_ShowText As Boolean
        Get
            Return _showText
        End Get
        Set(ByVal value As Boolean)
            If Not _showText = value Then
                _showText = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Style As Style
        Get
            Return _style
        End Get
        Set(value As Style)
            If Not _style = value Then
                _style = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property
    <Category("RG")>
    Public Property RG_ButtonSize() As ButtonSize_Enums
        Get
            Return _buttonSize
        End Get
        Set(value As ButtonSize_Enums)
            If Not _buttonSize = value Then
                _buttonSize = value
                DrawMe()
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
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_IsSplitButton As Boolean
        Get
            Return _isSplitButton
        End Get
        Set(value As Boolean)
            If Not _isSplitButton = value Then
                _isSplitButton = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Text() As String
        Get
            Return _text
        End Get
        Set(value As String)
            ' Nothing becomes an empty string and other values are trimmed. Unlike most setters,
            ' this one redraws even when the value is unchanged.
            _text = If(value Is Nothing, "", value.Trim())
            DrawMe()
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Text1() As String
        Get
            Return _text1
        End Get
        Set(value As String)
            If value Is Nothing Then
                value = ""
            Else
                value = value.Trim()
            End If
            ' The comparison happens after trimming, so "  a " assigned over "a" causes no redraw.
            If _text1 <> value Then
                _text1 = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_HorizontalLabelOnly As Boolean
        Get
            Return _horizontalLabel
        End Get
        Set(value As Boolean)
            ' Only matters for the big size. The captions are then drawn to the right of the 36
            ' pixel image area instead of below it.
            _horizontalLabel = value
            DrawMe()
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Image_16 As Image
        Get
            Return _image_16px
        End Get
        Set(value As Image)
            _image_16px = value
            DrawMe()
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Image_16_Disable As Image
        Get
            Return _image_16_disable
        End Get
        Set(value As Image)
            _image_16_disable = value
            DrawMe()
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Image_16_Hover As Image
        Get
            Return _image_16_hover
        End Get
        Set(value As Image)
            _image_16_hover = value
            DrawMe()
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Image_32_Disable As Image
        Get
            Return _image_32_disable
        End Get
        Set(value As Image)
            _image_32_disable = value
            DrawMe()
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Image_32 As Image
        Get
            Return _image_32px
        End Get
        Set(value As Image)
            _image_32px = value
            DrawMe()
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_Image_32_Hover As Image
        Get
            Return _image_32_hover
        End Get
        Set(value As Image)
            _image_32_hover = value
            DrawMe()
            Invalidate()
        End Set
    End Property

    <Category("RG")>
    Public Property RG_ContextMenu As RgContextMenu
        Get
            Return _contextMenu
        End Get
        Set(value As RgContextMenu)
            ' Only stored. OnClick reads it to decide whether a split-button click opens this
            ' menu.
            _contextMenu = value
        End Set
    End Property

    <Category("RG")>
    Public Property RG_GlifFontName As String
        Get
            Return _glifFontName
        End Get
        Set(value As String)
            If Not _glifFontName = value Then
                _glifFontName = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property

    <Category("RG")>
    Public Property RG_GlifCharUtf8 As String
        Get
            Return _glifCharUTF8
        End Get
        Set(value As String)
            ' The text is read as a hexadecimal code point. For example " f101 " is stored as
            ' "F101". Text that does not parse, and the value 0, both clear the glyph.
            If value Is Nothing OrElse value = "" Then
                _glifCharUTF8 = ""
            Else
                value = value.Trim().ToUpper()
                Try
                    Dim chr = Convert.ToInt32(value, 16)
                    If chr = 0 Then
                        _glifCharUTF8 = ""
                    Else
                        _glifCharUTF8 = value
                    End If
                Catch ex As Exception
                    _glifCharUTF8 = ""
                End Try
            End If
            DrawMe()
            Invalidate()

        End Set
    End Property

    <Category("RG")>
    Public Property RG_GlifSize As Single
        Get
            Return _glifSize
        End Get
        Set(value As Single)
            ' Zero or negative sizes are ignored and keep the previous size.
            If value > 0 AndAlso Not _glifSize = value Then
                _glifSize = value
                DrawMe()
                Invalidate()
            End If
        End Set
    End Property

    Public Property RG_ForeColor As Color
        Get
            Return _RG_ForeColor
        End Get
        Set(Value As Color)
            ' Empty leaves the caption in the palette colour. PaintText applies this colour only
            ' when the button is enabled, and for the small size only when it is not hovered.
            _RG_ForeColor = Value
            DrawMe()
            Invalidate()
        End Set
    End Property

#Region "Draw Procedure"

    Private Sub OnGlobalPaletteChange(sender As Object, e As EventArgs)
        DrawMe()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Builds the control size from the base square, the widest and tallest caption, the arrow
    ''' strip and Padding.Right. For example, big with two stacked captions measuring 40x15 gives
    ''' height 36+2*15+2=68 and width max(36,40)+2+2+Padding.Right=44+Padding.Right. Small with one
    ''' 50x15 caption gives 22 by 72+Padding.Right. Only Padding.Right of the padding affects the
    ''' size.
    ''' </summary>
    Private Function CreateBounds(graphics As Graphics) As Rectangle
        Dim bounds As Rectangle = New Rectangle(New Point(), New Size(20, 20))
        If _buttonSize = ButtonSize_Enums.big Then
            bounds.Width = 36
            bounds.Height = 36
        End If

        Dim texts As List(Of String) = GetCaption()
        Dim textHeight As Size = New Size()
        If RG_ShowText Then
            For Each itm In texts
                Dim s = GetCaptionSize(graphics, itm)
                If s.Width > textHeight.Width Then
                    textHeight.Width = s.Width
                End If
                If s.Height > textHeight.Height Then
                    textHeight.Height = s.Height
                End If
            Next
        End If
        If _buttonSize = ButtonSize_Enums.big Then

            If _horizontalLabel Then
                If textHeight.Height > bounds.Height Then
                    bounds.Height = textHeight.Height
                End If
                bounds.Width += textHeight.Width
                bounds.Width += 4
            Else
                ' Each stacked caption line adds the tallest measured line height below the image.
                bounds.Height += textHeight.Height * texts.Count
                If textHeight.Width > bounds.Width Then
                    bounds.Width = textHeight.Width
                End If
                bounds.Width += 2
            End If

        Else
            If textHeight.Height > bounds.Height Then
                bounds.Height = textHeight.Height
            End If
            bounds.Width += textHeight.Width
        End If


        ' Extra room for the image when there is no caption at all. Small size with text shown
        ' always has one entry, so this applies to small only when text is hidden.
        If texts.Count = 0 OrElse Not RG_ShowText Then
            bounds.Width += 1
            bounds.Height += 3
        End If

        If _isSplitButton Then
            bounds.Width += SPLITER_SIZE
        End If

        bounds.Height += 2
        bounds.Width += (2 + Padding.Right)

        ' Minimum and maximum are set equal to the computed size, so layout and the designer
        ' cannot resize the control away from what DrawMe rendered.
        If (MaximumSize <> bounds.Size) Then
            MaximumSize = bounds.Size
        End If
        If (MinimumSize <> bounds.Size) Then
            MinimumSize = bounds.Size
        End If

        Return bounds
    End Function

    ''' <summary>
    ''' Measures with the control Font and rounds each dimension up to whole pixels, so text is
    ''' never clipped by truncation.
    ''' </summary>
    Private Function GetCaptionSize(graphics As Graphics, caption As String) As Size
        Dim textsize = graphics.MeasureString(caption, Font)
        Return New Size(CType(Math.Ceiling(textsize.Width), Integer), CType(Math.Ceiling(textsize.Height), Integer))
    End Function

    ''' <summary>
    ''' Returns an empty list when text is hidden. Big size returns up to two non-empty lines. Small
    ''' size always returns exactly one entry, joining both texts with a space, and this entry may
    ''' be empty.
    ''' </summary>
    Private Function GetCaption() As List(Of String)
        Dim texts As List(Of String) = New List(Of String)()
        If Not _showText Then
            Return texts
        End If

        If _buttonSize = ButtonSize_Enums.big Then
            If _text.Length <> 0 Then texts.Add(_text)
            If _text1.Length <> 0 Then texts.Add(_text1)
        Else
            texts.Add((_text + " " + _text1).Trim())
        End If


        Return texts
    End Function

    ''' <summary>
    ''' Big captions are centred horizontally and aligned to the top. Small captions are
    ''' left-aligned and vertically centred.
    ''' </summary>
    Private Function GetStringFotmat() As StringFormat
        Dim sf As StringFormat = New StringFormat With {.LineAlignment = StringAlignment.Center}


        If _buttonSize = ButtonSize_Enums.big Then
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Near
        Else
            sf.Alignment = StringAlignment.Near
        End If

        Return sf
    End Function

    Private Function GetForeColor() As Color
        ' With the Windows palette the standard ForeColor is used, and checked or hover states do
        ' not change the text colour.
        If RgManager.GetPaleteType() = PaleteType.Windows Then
            Return ForeColor
        End If
        ' A checked button in checked mode uses the hover content colour, so it looks hovered
        ' while checked.
        If CheckedMode AndAlso Checked Then
            Return RgManager.GetBasePalette().PanelPalette.GetContentColor(_style, State.Hover)
        End If
        Return RgManager.GetBasePalette().PanelPalette.GetContentColor(_style, _state)
    End Function

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        If (Enabled) Then
            ' Only the Disabled bit changes, so hover and pressed flags survive an enable or
            ' disable cycle.
            _state = _state And (Not State.Disabled)
        Else
            _state = _state Or State.Disabled
        End If
        DrawMe()
        MyBase.OnEnabledChanged(e)
    End Sub

    <Browsable(False)>
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            ' The buffer is redrawn so the change is included in the next OnPaint.
            MyBase.BackColor = value
            DrawMe()
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal value As Size)
            MyBase.MaximumSize = Value
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property MinimumSize As Size
        Get
            Return MyBase.MinimumSize
        End Get
        Set(ByVal Value As Size)
            MyBase.MinimumSize = Value
        End Set
    End Property

    Protected Overrides Sub OnPaddingChanged(e As EventArgs)
        MyBase.OnPaddingChanged(e)
        DrawMe()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Redraws before the base handler runs, so the buffer is brought back to the computed bounds
    ''' when a resize is attempted.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        DrawMe()
        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' Draws background, then image, then text into buffImg, in that order because PaintBackground
    ''' clears the whole surface. If the computed bounds differ from the buffer, it resizes the
    ''' control, allocates a matching buffer and draws again. The second pass computes the same
    ''' bounds and stops.
    ''' </summary>
    Private Sub DrawMe()
        ' The first call uses the current control size. A zero width or height here is not
        ' checked.
        If buffImg Is Nothing Then buffImg = New Bitmap(Width, Height)
        Dim bound As Rectangle
        Using g As Graphics = Graphics.FromImage(buffImg)
            g.Clear(Color.Transparent)
            g.SmoothingMode = SmoothingMode.AntiAlias

            bound = CreateBounds(g)

            PaintBackground(g, bound)
            PaintImage(g, bound)
            PaintText(g, bound)

        End Using

        If (bound.Size <> buffImg.Size) Then
            Size = bound.Size
            buffImg = New Bitmap(bound.Width, bound.Height)
            DrawMe()
        End If
    End Sub

    ''' <summary>
    ''' When no buffer exists yet, it is only created here and nothing is painted in this pass.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If buffImg Is Nothing Then
            DrawMe()
            Return
        End If
        e.Graphics.DrawImage(buffImg, New Point())
        e.Graphics.Flush()
    End Sub

    ''' <summary>
    ''' Draws the captions and, for split buttons, the drop-down triangle. Big horizontal layout
    ''' places the text right of a 36 pixel strip. Big vertical layout stacks lines from Y=35. Small
    ''' layout starts the text at X=21, right after the 16 pixel image.
    ''' </summary>
    Friend Sub PaintText(graphics As Graphics, bounds As Rectangle)
        graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

        Dim captionBounds As Rectangle = New Rectangle(New Point(), New Size())


        Dim texts As List(Of String) = GetCaption()
        Dim textsize As Size
        If texts.Count <> 0 Then
            textsize = GetCaptionSize(graphics, texts(0))

            Using foreBrush As SolidBrush = New SolidBrush(GetForeColor())
                If _buttonSize = ButtonSize_Enums.big Then
                    captionBounds.Width = bounds.Width
                    If _horizontalLabel Then
                        Dim dx = 36
                        captionBounds.Width -= dx
                        captionBounds.Height = bounds.Height
                        captionBounds.Offset(dx, 0)
                    Else
                        ' Each vertical line box is one Font.Height tall, starting just below the
                        ' 36 pixel image area.
                        captionBounds.Height = Font.Height
                        captionBounds.Y = 35
                    End If


                    If _isSplitButton Then
                        captionBounds.Width -= SPLITER_SIZE
                    End If

                    ' Disabled colour wins over RG_ForeColor, and RG_ForeColor wins over
                    ' GetForeColor.
                    If (Not Enabled) Then
                        foreBrush.Color = RgManager.GetBasePalette().PanelPalette.GetContentColor(_style, State.Disabled)
                    ElseIf Not RG_ForeColor.IsEmpty Then
                        foreBrush.Color = RG_ForeColor
                    End If

                    If _horizontalLabel Then
                        Dim txt As String = ""
                        For Each itm In texts
                            If txt.Count <> 0 Then
                                txt += vbNewLine
                            End If
                            txt += itm
                        Next

                        graphics.DrawString(txt, Font, foreBrush, captionBounds, New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center})
                    Else
                        For y = 0 To texts.Count - 1
                            captionBounds.Y += y * Font.Height
                            If y <> 0 Then captionBounds.Y -= 3

                            graphics.DrawString(texts(y), Font, foreBrush, captionBounds, New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                        Next
                    End If

                    If _isSplitButton Then
                        ' Because the caption width was reduced by SPLITER_SIZE, the 8 pixel arrow
                        ' starts 2 pixels into the reserved strip.
                        captionBounds.X = captionBounds.Right + 2
                        If _horizontalLabel Then
                            captionBounds.Width = 8
                            captionBounds.Height = 8
                            captionBounds.Y = CType((bounds.Top + (bounds.Height / 2)) - (captionBounds.Height / 2), Integer)
                        Else
                            captionBounds.Width = 8
                            captionBounds.Height = 8

                            If texts.Count <> 0 Then
                                ' Moves Y back to the top of the first line and then centres the
                                ' arrow over all lines. With two lines and Font.Height 15 this
                                ' gives 47-15+(15-4)=43.
                                captionBounds.Y -= CType(((texts.Count - 1) * Font.Height), Integer)
                            End If

                            captionBounds.Y = CType(captionBounds.Y + (texts.Count * Font.Height / 2 - captionBounds.Height / 2), Integer)
                            captionBounds.Height = 8
                        End If


                        graphics.SmoothingMode = SmoothingMode.AntiAlias
                        Using gpt As GraphicsPath = Functions.GetTrianglePath(captionBounds, Position.Bottom)

                            ' The arrow starts in the disabled colour. When enabled it uses the
                            ' selected fore colour on hover and the button back colour otherwise.
                            foreBrush.Color = RgManager.GetBasePalette().PanelPalette.GetContentColor(_style, State.Disabled)
                            If (Enabled) Then
                                If (_state And State.Hover) = State.Hover Then
                                    foreBrush.Color = RgManager.GetForeSelectedColor()
                                Else
                                    foreBrush.Color = RgManager.GetBasePalette().ButtonPalette.GetBackColor(_style, State.Normal)
                                End If
                            End If

                            graphics.FillPath(foreBrush, gpt)
                        End Using

                    End If
                Else
                    captionBounds.X = 21
                    captionBounds.Y = 0
                    captionBounds.Height = bounds.Height
                    captionBounds.Width = textsize.Width


                    ' Not binds tighter than And, so this holds only while the Hover bit is clear.
                    ' On hover the palette colour from GetForeColor stays in place.
                    If ((Not _state And State.Hover) = State.Hover) AndAlso Not RG_ForeColor.IsEmpty Then
                        foreBrush.Color = RG_ForeColor
                    End If
                    graphics.DrawString(texts(0), Font, foreBrush, captionBounds, GetStringFotmat())

                    If _isSplitButton Then
                        captionBounds.Width = 8
                        captionBounds.Height = 8

                        ' The small arrow is right-aligned 2 pixels from the edge, inside the
                        ' SPLITER_SIZE strip, and vertically centred.
                        captionBounds.X = bounds.Width - 2 - captionBounds.Width
                        captionBounds.Y = CType((bounds.Top + (bounds.Height / 2)) - (captionBounds.Height / 2), Integer)

                        graphics.SmoothingMode = SmoothingMode.AntiAlias
                        Using gpt As GraphicsPath = Functions.GetTrianglePath(captionBounds, Position.Bottom)

                            foreBrush.Color = RgManager.GetBasePalette().PanelPalette.GetContentColor(_style, State.Disabled)
                            If (Enabled) Then
                                If (_state And State.Hover) = State.Hover Then
                                    foreBrush.Color = RgManager.GetForeSelectedColor()
                                Else
                                    foreBrush.Color = RgManager.GetBasePalette().ButtonPalette.GetBackColor(_style, State.Normal)
                                End If
                            End If

                            graphics.FillPath(foreBrush, gpt)
                        End Using

                    End If
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Draws the glyph when one is set and the palette is not Windows. Otherwise, or if drawing the
    ''' glyph throws, it draws the 16 or 32 pixel bitmap chosen from the size, hover, checked and
    ''' disabled state.
    ''' </summary>
    Friend Sub PaintImage(graphics As Graphics, bounds As Rectangle)
        Dim imageBounds As Rectangle = New Rectangle(2, 2, 16, 16)
        Dim img As Image

        If _buttonSize = ButtonSize_Enums.big Then
            imageBounds.Width = 32
            imageBounds.Height = 32
        End If

        ' Big without text shifts the 32 pixel image to (5,4). Big with stacked text centres it:
        ' for width 44 it gets X=44/2-16+1=7.
        If _buttonSize = ButtonSize_Enums.big AndAlso Not RG_ShowText Then
            imageBounds.Offset(3, 2)
        ElseIf _buttonSize = ButtonSize_Enums.big AndAlso Not _horizontalLabel Then
            imageBounds.X = CType(bounds.Width / 2 - imageBounds.Width / 2 + 1, Integer)
        End If


        If _glifCharUTF8.Count <> 0 AndAlso RgManager.GetPaleteType <> PaleteType.Windows Then


            Try
                Dim glifFont = RgManager.GetFont(_glifFontName, _glifSize)

                ' The glyph uses the Base style back colour when enabled and the current style's
                ' disabled back colour when disabled. It is centred in the full bounds shifted by
                ' Padding.Left and Padding.Top.
                Using foreBrush As SolidBrush = New SolidBrush(RgManager.GetBasePalette().ButtonPalette.GetBackColor(Style.Base, State.Normal))
                    If (_state And State.Disabled) = State.Disabled Then
                        foreBrush.Color = RgManager.GetBasePalette().ButtonPalette.GetBackColor(_style, State.Disabled)
                    End If
                    graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                    Dim char1 As String = ChrW(Convert.ToInt32(_glifCharUTF8, 16))

                    Dim bnd = New Rectangle(bounds.X + Padding.Left, bounds.Y + Padding.Top, bounds.Width, bounds.Height)
                    graphics.DrawString(char1, glifFont, foreBrush, bnd, csf)
                    graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                End Using

                Return
            Catch ex As Exception
                'In Case of error - draw old image
            End Try
        End If

        If (_buttonSize = ButtonSize_Enums.big) Then
            ' The hover image is used while hovered, or while checked in checked mode and not
            ' disabled, but only when one is assigned. Otherwise the normal image is used.
            If ((_state And State.Hover) = State.Hover AndAlso _image_32_hover IsNot Nothing) OrElse (CheckedMode AndAlso Checked AndAlso _image_32_hover IsNot Nothing AndAlso (_state And State.Disabled) <> State.Disabled) Then
                img = _image_32_hover
            Else
                img = _image_32px
            End If
        Else
            If ((_state And State.Hover) = State.Hover AndAlso _image_16_hover IsNot Nothing) OrElse (CheckedMode AndAlso Checked AndAlso _image_16_hover IsNot Nothing AndAlso (_state And State.Disabled) <> State.Disabled) Then
                img = _image_16_hover
            Else
                img = _image_16px
            End If
        End If

        ' Falls back to the built-in 32 pixel resource even for the small size. It is then scaled
        ' into the 16 pixel rectangle.
        If img Is Nothing Then
            img = My.Resources.RG_image_32
        End If

        ' A dedicated disabled image is preferred. Otherwise a disabled copy is produced from the
        ' chosen image and disposed after drawing.
        If (_state And State.Disabled) = State.Disabled Then
            If (_buttonSize = ButtonSize_Enums.big AndAlso _image_32_disable IsNot Nothing) Then
                imageBounds.Offset(1, 1)
                graphics.DrawImage(_image_32_disable, imageBounds)
            ElseIf (_buttonSize = ButtonSize_Enums.small AndAlso _image_16_disable IsNot Nothing) Then
                imageBounds.Offset(1, 1)
                graphics.DrawImage(_image_16_disable, imageBounds)

            Else
                imageBounds.Offset(1, 1)

                Using DisabledImg = Functions.GetDisabledImage(img)
                    graphics.DrawImage(DisabledImg, imageBounds)
                End Using
            End If
        Else
            If (_buttonSize = ButtonSize_Enums.small) Then imageBounds.Offset(1, 1)
            ' Shrinking by one pixel on each side draws the enabled 32 pixel image at 30x30.
            If (_buttonSize = ButtonSize_Enums.big) Then imageBounds.Inflate(-1, -1)
            graphics.DrawImage(img, imageBounds)
        End If
    End Sub

    ''' <summary>
    ''' Fills the whole surface with RG_BackColor or the palette panel colour. It then adds a
    ''' rounded gradient with a border on hover or when checked, or only a border when in checked
    ''' mode but unchecked. A checked button also gets a line along the bottom.
    ''' </summary>
    Friend Sub PaintBackground(graphics As Graphics, bounds As Rectangle)

        Dim backColor1 As Color = RG_BackColor
        If backColor1.IsEmpty Then backColor1 = RgManager.GetBasePalette().PanelPalette.GetBackColor(_style, State.Normal)
        graphics.Clear(backColor1)
        graphics.SmoothingMode = SmoothingMode.AntiAlias

        ' One pixel smaller than the bounds, so the right and bottom edges of the outline stay
        ' inside the bitmap.
        Dim rectBounds As Rectangle = New Rectangle(bounds.Location, New Size(bounds.Width - 1, bounds.Height - 1))

        If (_state And State.Hover) = State.Hover OrElse
        (CheckedMode AndAlso Checked) Then
            Using backY As GraphicsPath = Functions.DrawRoundRect(rectBounds, 2)
                Using backBrush As LinearGradientBrush = New LinearGradientBrush(rectBounds, If(RgManager.GetGradientSelected(), RgManager.GetOtherSelectedColor(), RgManager.GetBaseSelectedColor()), RgManager.GetBaseSelectedColor(), LinearGradientMode.Vertical)
                    backBrush.Blend = Functions.GetGradientBlend()
                    graphics.FillPath(backBrush, backY)
                End Using

                Using borderPen As Pen = New Pen(New SolidBrush(RgManager.GetBorderSelectedColor()))
                    If (_state And State.Pressed) = State.Pressed Then
                        ' A thicker border marks the pressed state, which is only drawn together
                        ' with the hover or checked fill.
                        borderPen.Width = 2
                    End If
                    graphics.DrawPath(borderPen, backY)
                End Using
            End Using
        ElseIf (CheckedMode AndAlso Not Checked) Then
            Using backY As GraphicsPath = Functions.DrawRoundRect(rectBounds, 2)
                Using borderPen As Pen = New Pen(CheckedBorderColor, 2)
                    graphics.DrawPath(borderPen, backY)
                End Using
            End Using
        End If

        If CheckedMode AndAlso Checked Then
            Using borderPen As Pen = New Pen(CheckedLightColor, 2)
                borderPen.StartCap = LineCap.Round
                borderPen.EndCap = LineCap.Round
                graphics.DrawLine(borderPen, bounds.X + 1, bounds.Bottom - 2, bounds.Right - 2, bounds.Bottom - 2)
            End Using
        End If
    End Sub

#End Region


#Region "Mouse and Key"

    ''' <summary>
    ''' Set by a left-button press and consumed by OnClick, so clicks not started by a left press on
    ''' this control are ignored.
    ''' </summary>
    Private fl_Down As Boolean

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        If (e.Button = MouseButtons.Left) Then
            fl_Down = True
            _state = _state Or State.Pressed
            DrawMe()
            Invalidate()
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        ' Any button release clears Pressed, not only the left button.
        _state = _state And Not State.Pressed
        DrawMe()
        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        _state = _state Or State.Hover
        DrawMe()
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        _state = _state And Not State.Hover
        DrawMe()
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    ''' <summary>
    ''' With a split button and an attached menu, a click opens the menu under the control's
    ''' bottom-left corner and neither Click nor the checked toggle happens. Otherwise Click is
    ''' raised first and Checked is toggled afterwards.
    ''' </summary>
    Protected Overrides Sub OnClick(e As EventArgs)
        If (fl_Down = False) Then Return
        fl_Down = False
        If (_isSplitButton AndAlso _contextMenu IsNot Nothing) Then
            Dim p As Point = New Point(0, Height)
            _contextMenu.Show(Me, p)
        Else
            MyBase.OnClick(e)
            If CheckedMode Then Checked = Not Checked
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Draws again at load only when the caption is non-empty, so the text is measured with the
    ''' Font the control has at that point.
    ''' </summary>
    Private Sub RGImageButton_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If RG_Text.Trim().Count <> 0 Then
            DrawMe()
            Invalidate()
        End If
    End Sub


End Class
End Namespace
