' A drop-down list control that keeps a real ComboBox as a sliver at the bottom edge and a
' borderless RgTextBox on top to show the current text. The control draws its own background,
' arrow button and focus border into an off-screen bitmap. Most list and binding properties
' forward to the inner combo. The combo's selection and text changes are copied into the text box
' and raised again from this control. Colours come from RgManager through SetRgStyle, and every
' visual change goes DrawMe first, then Invalidate, because OnPaint only copies the bitmap.
Imports System.Drawing.Drawing2D, System.ComponentModel

Namespace Toolkit
    <DefaultEvent(NameOf(RgComboBox.OnSelectedIndexChanged))>
    <ToolboxBitmap(GetType(RgComboBox), "EvdeFen.RgComboBox.bmp")>
    Public Class RgComboBox
        Inherits UserControl

        ''' <summary>
        ''' Picks which palette entries SetRgStyle reads for the arrow and border colours.
        ''' </summary>
        Private _style As Enums.Style = Enums.Style.Base

        ''' <summary>
        ''' Filled by SetRgStyle; _selectColor1 and _selectColor2 are the two ends of the gradient
        ''' behind a selected list item.
        ''' </summary>
        Private _backColor, _iconColor, _foreSelectedColor, _borderColor, _activeBorder,
        _selectColor1, _selectColor2 As Color

        Private _showCursor As Boolean
        ''' <summary>
        ''' Both are rebuilt in OnResize; _iconButtonRectagle is used for drawing the arrow and for
        ''' mouse hit tests.
        ''' </summary>
        Private _iconButtonRectagle As Rectangle = New Rectangle, _textRectagle As Rectangle = New Rectangle
        ''' <summary>
        ''' Off-screen bitmap sized to the control; this control owns it, and OnResize disposes the
        ''' old one after swapping in a new one.
        ''' </summary>
        Private buffImg As Image

        Private WithEvents combo As ComboBox
        Private WithEvents textBox As RgTextBox
        Private _iconButtonActive As Boolean
        Public Event OnSelectedIndexChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            DoubleBuffered = True

            ' Runs before the child controls exist, which is why DrawBorder checks textBox and
            ' combo for Nothing.
            SetRgStyle(Nothing, Nothing)
            SuspendLayout()

            textBox = New RgTextBox()
            textBox.BorderStyle = BorderStyle.None
            textBox.Padding = New Padding(3, 6, 3, 6)
            textBox.Margin = New Padding(3, 6, 3, 6)

            combo = New ComboBox()
            combo.DrawMode = DrawMode.OwnerDrawFixed
            combo.FlatStyle = FlatStyle.Popup
            ' The combo's own box is cut to zero width, while its drop-down list still opens as
            ' wide as the whole control.
            combo.DropDownWidth = Width
            combo.Width = 0

            Controls.Add(textBox)
            Controls.Add(combo)

            ' The BackColor override and the Size change (through OnResize) each rebuild the
            ' bitmap, so the control paints correctly before it is first shown.
            BackColor = Color.White
            MinimumSize = New Size(100, 23)
            Size = New Size(121, 23)
            DrawMe()
            ResumeLayout()
            ' Each global palette change reruns SetRgStyle, which recolours and repaints this
            ' control.
            AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
        End Sub

        Private Sub RgComboBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        End Sub


        <Category("RG")>
        Public Property RG_Style As Enums.Style
            Get
                Return _style
            End Get
            Set
                ' The equality check skips recolouring and redrawing when the same style is
                ' assigned again.
                If _style = Value Then Return
                _style = Value
                SetRgStyle(Nothing, Nothing)
                DrawMe()
            End Set
        End Property
        <Browsable(True)>
        Public Overrides Property Text() As String
            Get
                Return combo.Text
            End Get
            Set
                ' combo_TextChanged then mirrors the new text into the text box and raises this
                ' control's TextChanged.
                combo.Text = Value
            End Set
        End Property
        Public Property DropDownStyle() As ComboBoxStyle
            Get
                Return combo.DropDownStyle
            End Get
            Set
                ' Simple is dropped without notice, so the previous style stays; for any other
                ' style the text box is resynchronised because switching styles can change the
                ' combo's text.
                If Value <> ComboBoxStyle.Simple Then
                    combo.DropDownStyle = Value
                    textBox.Text = combo.Text
                End If
            End Set
        End Property
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        Editor("System.Windows.Forms.Design.ListControlStringCollectionEditor, System.Design, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(System.Drawing.Design.UITypeEditor)),
        Localizable(True), MergableProperty(False)>
        Public ReadOnly Property Items() As ComboBox.ObjectCollection
            Get
                Return combo.Items
            End Get
        End Property
        <AttributeProvider(GetType(IListSource))>
        Public Property DataSource As Object
            Get
                Return combo.DataSource
            End Get
            Set
                combo.DataSource = Value
            End Set
        End Property
        <Browsable(False),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        Editor("System.Windows.Forms.Design.ListControlStringCollectionEditor, System.Design, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(System.Drawing.Design.UITypeEditor)),
        EditorBrowsable(EditorBrowsableState.Always), Localizable(True)>
        Public Property AutoCompleteCustomSource() As AutoCompleteStringCollection
            Get
                Return combo.AutoCompleteCustomSource
            End Get
            Set
                combo.AutoCompleteCustomSource = Value
            End Set
        End Property
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Always), DefaultValue(AutoCompleteSource.None)>
        Public Property AutoCompleteSource() As AutoCompleteSource
            Get
                Return combo.AutoCompleteSource
            End Get
            Set
                combo.AutoCompleteSource = Value
            End Set
        End Property
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Always), DefaultValue(AutoCompleteMode.None)>
        Public Property AutoCompleteMode() As AutoCompleteMode
            Get
                Return combo.AutoCompleteMode
            End Get
            Set
                combo.AutoCompleteMode = Value
            End Set
        End Property
        <Browsable(False), Bindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property SelectedItem() As Object
            Get
                Return combo.SelectedItem
            End Get
            Set
                combo.SelectedItem = Value
            End Set
        End Property
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property SelectedIndex() As Integer
            Get
                Return combo.SelectedIndex
            End Get
            Set
                combo.SelectedIndex = Value
                ' Copies the text right away, on top of the copy made by the SelectedIndexChanged
                ' handler, so the text box matches the combo as soon as the setter returns.
                textBox.Text = combo.Text
            End Set
        End Property
        <DefaultValue(""),
        Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(System.Drawing.Design.UITypeEditor)),
        TypeConverter("System.Windows.Forms.Design.DataMemberFieldConverter, System.Design, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")>
        Public Property DisplayMember() As String
            Get
                Return combo.DisplayMember
            End Get
            Set
                combo.DisplayMember = Value
            End Set
        End Property
        <DefaultValue(""),
        Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(System.Drawing.Design.UITypeEditor))>
        Public Property ValueMember() As String
            Get
                Return combo.ValueMember
            End Get
            Set
                combo.ValueMember = Value
            End Set
        End Property
        '':::Установка цветов и стилей палитры по умолчанию
        Private Sub SetRgStyle(sender As Object, e As EventArgs)
            ' The Base and Custom palettes take colours from RgManager; any other palette type
            ' falls back to fixed and system highlight colours.
            Dim paleteType = RgManager.GetPaleteType()
            If paleteType = Enums.PaleteType.Base OrElse paleteType = Enums.PaleteType.Custom Then
                _backColor = Color.White
                _iconColor = RgManager.GetBasePalette().ButtonPalette.GetBackColor(_style, Enums.State.Normal)
                _foreSelectedColor = RgManager.GetForeSelectedColor()
                _borderColor = RgManager.GetBasePalette().PanelPalette.GetBackColor(_style, Enums.State.Pressed)
                _activeBorder = RgManager.GetBorderSelectedColor()
                _selectColor1 = RgManager.GetOtherSelectedColor()
                _selectColor2 = RgManager.GetBaseSelectedColor()
                ' With gradients turned off both ends are the same colour, so the
                ' LinearGradientBrush in combo_DrawItem gives a flat fill.
                If RgManager.GetGradientSelected() = False Then _selectColor1 = _selectColor2
            Else
                _backColor = Color.White
                _iconColor = Color.Gray
                _foreSelectedColor = SystemColors.HighlightText
                _borderColor = Color.Gray
                _activeBorder = SystemColors.Highlight
                _selectColor1 = SystemColors.Highlight
                _selectColor2 = SystemColors.Highlight
            End If
            DrawMe()
            Invalidate()
        End Sub
        '::Рисуем
        Private Sub DrawMe()
            ' The bitmap is created here only if it does not exist yet, which happens on the first
            ' call from the constructor; after that OnResize keeps it matched to the size.
            If buffImg Is Nothing Then buffImg = New Bitmap(Width, Height)
            Using graphics As Graphics = Graphics.FromImage(buffImg)
                ' One pixel smaller than the control because DrawRectangle covers width + 1
                ' pixels; at 121x23 the outline spans x 0..120 and y 0..22, which is inside the
                ' bitmap.
                Dim clipRectangle As Rectangle = New Rectangle(New Point, New Size(Width - 1, Height - 1))
                ' Order matters: the background clears the whole bitmap, then the button and the
                ' border are drawn on top of it.
                DrawBackground(graphics, clipRectangle)
                DrawIconButton(graphics, _iconButtonRectagle)
                DrawBorder(graphics, clipRectangle)
            End Using
        End Sub
        '::Обработчики событий
        Private Sub combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles combo.SelectedIndexChanged
            textBox.Text = combo.Text
            ' The combo's own event args are passed on, with this control as sender.
            RaiseEvent OnSelectedIndexChanged(Me, e)
        End Sub
        Private Sub combo_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles combo.TextChanged
            textBox.Text = combo.Text
            ' Since Text reads from the combo, a change there is reported as this control's
            ' TextChanged.
            MyBase.OnTextChanged(e)
        End Sub
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            Dim oldBuffImg = buffImg
            buffImg = New Bitmap(Width, Height)
            ' The old bitmap is disposed only after the field points to the new one, so DrawMe and
            ' OnPaint never see a disposed image.
            If oldBuffImg IsNot Nothing Then oldBuffImg.Dispose()
            ' At 121x23 the button is (106,1,14,20), so its right edge at x 120 stays inside the
            ' border.
            _iconButtonRectagle = New Rectangle(Width - 15, 1, 14, Height - 3)
            ' At 121x23 this is (2,0,103,22), and after the inflate it becomes (3,1,101,20).
            _textRectagle = New Rectangle(New Point(2, 0), New Size(Width - 18, Height - 1))
            _textRectagle.Inflate(-1, -1)
            combo.DropDownWidth = Width
            combo.Width = 0
            ' The combo sits at the bottom edge at x 0, so its list drops just below the control.
            combo.Location = New Point() With {
            .X = 0,
            .Y = Height - combo.Height - 2
            }
            ' Centres the text box vertically; with height 23 and a text box 20 high, CInt(1.5)
            ' rounds to 2.
            textBox.Location = New Point() With {
            .X = 3,
            .Y = CInt((Height - textBox.Height) / 2)
            }
            ' Leaves room on the right for the 15-pixel button column.
            textBox.Width = Width - 23
            DrawMe()
            MyBase.OnResize(e)
        End Sub
        Protected Overrides Sub OnPaddingChanged(ByVal e As EventArgs)
            ' Any padding that is assigned is reset to zero, and the base handler is not called,
            ' so PaddingChanged is not raised.
            MyBase.Padding = New Padding()
        End Sub
        <Browsable(False)>
        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set
                ' Only DrawBackground uses this colour; the button fill uses _backColor from the
                ' palette.
                MyBase.BackColor = Value
                DrawMe()
                Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' Hover state of the arrow button; it is set by the mouse handlers and read by
        ''' DrawIconButton.
        ''' </summary>
        <Browsable(False)>
        Private Property IconButtonActive As Boolean
            Get
                Return _iconButtonActive
            End Get
            Set
                ' Mouse moves fire often, so the bitmap is redrawn only when the state actually
                ' flips.
                If _iconButtonActive = Value Then Return
                _iconButtonActive = Value
                DrawMe()
                Invalidate()
            End Set
        End Property
        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            ' Redraws with the disabled greys, or back to the normal colours.
            DrawMe()
            MyBase.OnEnabledChanged(e)
        End Sub
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' Everything visible comes from buffImg, so a visual change shows only after DrawMe
            ' has run.
            e.Graphics.DrawImage(buffImg, New Point())
            e.Graphics.Flush()
        End Sub
        '::Рисуем фон
        Friend Overridable Sub DrawBackground(graphics As Graphics, clipRectangle As Rectangle)
            ' When disabled, a light grey is used instead of BackColor.
            graphics.Clear(If(Enabled, BackColor, Color.FromArgb(240, 240, 240)))
        End Sub
        '::Рисуем кнопку
        Friend Overridable Sub DrawIconButton(graphics As Graphics, iconButtonRectagle As Rectangle)
            Dim buttonColor As Color = If(Enabled, _backColor, Color.LightGray)
            Using sb = New SolidBrush(buttonColor)
                graphics.FillRectangle(sb, iconButtonRectagle)
                ' On hover the button gets a grey fill and a darker separator line along its left
                ' edge.
                If IconButtonActive Then
                    sb.Color = Color.FromArgb(227, 227, 227)
                    graphics.FillRectangle(sb, iconButtonRectagle)
                    sb.Color = Color.FromArgb(200, 200, 200)
                    Using p = New Pen(sb)
                        graphics.DrawLine(p, iconButtonRectagle.X, iconButtonRectagle.Y, iconButtonRectagle.X, iconButtonRectagle.Bottom)
                    End Using
                End If
            End Using

            ' Antialiasing is turned on only for the arrow and reset afterwards, so the later
            ' border rectangle keeps crisp pixel edges.
            graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using gp As GraphicsPath = GetIconPath(iconButtonRectagle)
                ' The arrow takes the active border colour on hover and the icon colour otherwise;
                ' when the control is disabled it is always grey.
                Using p = New Pen(New SolidBrush(If(IconButtonActive, _activeBorder, _iconColor)), 2.0F)
                    If Not Enabled Then p.Color = Color.Gray
                    graphics.DrawPath(p, gp)
                End Using
            End Using
            graphics.SmoothingMode = SmoothingMode.Default
        End Sub
        '::Рисуем границу
        Friend Overridable Sub DrawBorder(graphics As Graphics, clipRectangle As Rectangle)
            ' No outline is drawn unless this control, the text box or the combo has focus; a
            ' focused combo gets the active colour, and the other two get the normal border
            ' colour.
            Dim isFocused As Boolean = Me.Focused OrElse (textBox IsNot Nothing AndAlso textBox.Focused) OrElse (combo IsNot Nothing AndAlso combo.Focused)
            If isFocused Then
                Dim borderColor As Color = If(combo.Focused, _activeBorder, _borderColor)

                Using p = New Pen(New SolidBrush(borderColor))
                    graphics.DrawRectangle(p, clipRectangle)
                End Using
            End If
        End Sub
        '::Рисуем текст
        Friend Overridable Sub DrawText(graphics As Graphics, textRectagle As Rectangle)
            graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

            ' Fills the text area, then draws the text in one of two ways: a fitted static string
            ' when the combo is not being edited, or an editor view with selection and caret.
            Using sb = New SolidBrush(If(Enabled, _backColor, Color.LightGray))
                graphics.FillRectangle(sb, textRectagle)
                sb.Color = If(Enabled, ForeColor, Color.Gray)
                If combo.Focused = False OrElse combo.DropDownStyle = ComboBoxStyle.DropDownList Then
                    Dim text As String = Functions.GetSrtingFromRect(graphics, Me.Text, textRectagle, MyBase.Font)
                    graphics.DrawString(text, MyBase.Font, sb, textRectagle, New StringFormat() With {
                                    .Alignment = StringAlignment.Near,
                                    .LineAlignment = StringAlignment.Center
                        })
                Else
                    Dim txtSize As SizeF = graphics.MeasureString(combo.Text, MyBase.Font)
                    Dim txtRect As Rectangle = New Rectangle(textRectagle.Location, New Size(CInt(txtSize.Width), CInt(txtSize.Height)))
                    ' String.Count is the LINQ character count; for an empty string the
                    ' MeasureString size is kept as it is.
                    If Not combo.Text.Count = 0 Then
                        txtRect.Width = Functions.MeasureDisplayStringWidth(graphics, combo.Text, MyBase.Font)
                    End If

                    ' The height is capped at two pixels less than the text area.
                    If txtRect.Height > textRectagle.Height - 2 Then txtRect.Height = textRectagle.Height - 2
                    txtRect.Y = CInt(textRectagle.Height / 2 - (txtRect.Height / 2))

                    ' Text wider than the area is moved left so its end stays visible; at width
                    ' 120 in an area 101 wide starting at x 3, the shift is 21, so the text runs
                    ' from -18 to 102, ending 2 px before the right edge at 104.
                    If txtRect.Width >= textRectagle.Width Then
                        txtRect.Offset(0 - (txtRect.Width - textRectagle.Width + 2), 0)
                    End If

                    ' The clip keeps the shifted text out of the button area.
                    graphics.Clip = New Region(textRectagle)
                    graphics.DrawString(combo.Text, MyBase.Font, sb, txtRect.Location)
                    graphics.ResetClip()

                    Dim rect As Rectangle = GetCursorRectagle(graphics, textRectagle, txtRect)
                    If combo.SelectionLength <> 0 Then
                        ' The selected span is filled with the highlight colour, and the same text
                        ' is drawn again clipped to that span, so only the selected characters
                        ' look inverted.
                        Dim r As Rectangle = DrawSelectionText(graphics, rect)
                        If r.Width <> 0 Then
                            graphics.Clip = New Region(r)
                            sb.Color = SystemColors.Highlight
                            graphics.FillRectangle(sb, r)
                            sb.Color = SystemColors.HighlightText
                            graphics.DrawString(combo.Text, MyBase.Font, sb, txtRect.Location)
                            graphics.ResetClip()
                        End If
                    End If
                    ' The brush still holds the last text colour, so the caret is drawn in that
                    ' colour.
                    If _showCursor Then graphics.FillRectangle(sb, rect)
                End If

                ' An editable combo that has focus gets a light grey frame around its editing
                ' area.
                If combo.Focused AndAlso combo.DropDownStyle <> ComboBoxStyle.DropDownList Then
                    sb.Color = Color.LightGray
                    Using p As Pen = New Pen(sb)
                        graphics.DrawRectangle(p, textRectagle)
                    End Using
                End If
            End Using
        End Sub
        '::Рисуем выделенную часть текста
        Private Function DrawSelectionText(ByVal graphics As Graphics, ByVal rectCaret As Rectangle) As Rectangle
            DrawSelectionText = rectCaret
            ' Mid is 1-based, so this is the text up to the end of the selection.
            Dim str As String = Mid(combo.Text, 1, combo.SelectionStart + combo.SelectionLength)

            If Not str.Length = 0 Then
                ' Width = end-of-selection width - caret X + 1; with the caret at x 31 and the
                ' text through the selection end measuring 70, the width is 40. An empty prefix
                ' keeps the caret rectangle as it is.
                DrawSelectionText.Width = Functions.MeasureDisplayStringWidth(graphics, str, MyBase.Font) - rectCaret.X + 1
            End If
        End Function
        '::Рисуем каретку
        Private Function GetCursorRectagle(ByVal graphics As Graphics, ByVal textRectagle As Rectangle, ByVal tr As Rectangle) As Rectangle
            ' The caret is a 1-pixel-wide bar starting at y 2.
            GetCursorRectagle = New Rectangle(tr.X, 2, 1, tr.Height)
            If combo.SelectionStart = 0 Then
                GetCursorRectagle.X += 1
                ' At the start of the text the caret sits one pixel inside the text rectangle and
                ' is nearly as tall as the text area.
                GetCursorRectagle.Height = textRectagle.Height - 2
            Else
                Dim str As String = Mid(combo.Text, 1, combo.SelectionStart)
                ' Otherwise the caret goes one pixel past the measured width of the text before
                ' the selection start.
                GetCursorRectagle.X = Functions.MeasureDisplayStringWidth(graphics, str, MyBase.Font) + 1
            End If
        End Function
        '::Рисуем значек
        Friend Overridable Function GetIconPath(ByVal iconButtonRectagle As Rectangle) As GraphicsPath
            Dim w As Integer = 8, h As Integer = 4
            ' Centres an 8x4 box in the button; for the button (106,1,14,20) the box is at
            ' (109,9).
            Dim r As Rectangle = New Rectangle(CInt(iconButtonRectagle.X + ((iconButtonRectagle.Width - w) / 2)), CInt(iconButtonRectagle.Y + ((iconButtonRectagle.Height - h) / 2)), w, h)
            Dim gp As GraphicsPath = New GraphicsPath()

            ' Two strokes form a downward chevron; with the box above they run (109,9) to (113,13)
            ' to (117,9).
            gp.AddLine(CSng(r.X), CSng(r.Y), CSng(r.X + (w / 2)), CSng(r.Bottom))
            gp.AddLine(CSng(r.X + (w / 2)), CSng(r.Bottom), CSng(r.Right), CSng(r.Y))

            Return gp
        End Function
        Private Sub combo_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles combo.DrawItem
            Dim rect As Rectangle = e.Bounds
            ' Items span the full control width, matching DropDownWidth, and one pixel is taken
            ' off the height so neighbouring items are separated.
            rect.Width = Width
            rect.Height -= 1

            Dim color As Color = _backColor
            Dim color2 As Color = color
            ' An unselected item uses the same colour at both ends, which gives a flat fill; a
            ' selected item gets the palette gradient.
            Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
            If selected Then
                color = _selectColor1
                color2 = _selectColor2
            End If

            Using lgb As LinearGradientBrush = New LinearGradientBrush(rect, color, color2, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(lgb, rect)
            End Using

            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

            ' An index of -1 is a draw call with no item, so only the background is painted.
            If e.Index >= 0 Then
                Dim itemText As String = Functions.GetSrtingFromRect(e.Graphics, combo.GetItemText(combo.Items(e.Index)).Trim, rect, combo.Font)
                color = If(selected, _foreSelectedColor, ForeColor)

                Using br = New SolidBrush(color)
                    e.Graphics.DrawString(itemText, combo.Font, br, rect, New StringFormat() With {
                                    .Alignment = StringAlignment.Near,
                                    .LineAlignment = StringAlignment.Center
                        })
                End Using
            End If
        End Sub
        Private Sub box_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles combo.MouseMove, textBox.MouseMove, Me.MouseMove
            ' While the list is open the hover state is left as it is.
            If combo.DroppedDown Then Return

            ' In DropDownList style the whole control counts as the button; otherwise only the
            ' arrow area does.
            If combo.DropDownStyle = ComboBoxStyle.DropDownList OrElse _iconButtonRectagle.Contains(e.Location) Then
                IconButtonActive = True
            Else
                IconButtonActive = False
            End If
        End Sub
        Private Sub box_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles combo.MouseLeave, textBox.MouseLeave, Me.MouseLeave
            IconButtonActive = False
        End Sub
        Private Sub box_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles textBox.MouseClick, Me.MouseClick
            ' The combo is focused first, so opening the list and the focus border both follow the
            ' combo's focus state.
            If combo.DropDownStyle = ComboBoxStyle.DropDownList OrElse _iconButtonRectagle.Contains(e.Location) Then
                combo.Select()
                combo.DroppedDown = Not combo.DroppedDown
            Else
                combo.Select()
                ' A click outside the button only moves focus, so the bitmap is redrawn to show
                ' the new border.
                DrawMe()
                Invalidate()
            End If
        End Sub
        Private Sub combo_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles combo.LostFocus
            ' The focus frame is drawn into the buffer, so it is redrawn when focus leaves.
            DrawMe()
            Invalidate()
        End Sub
        Private Sub combo_DropDown(sender As Object, e As EventArgs) Handles combo.DropDown

        End Sub
    End Class
End Namespace
