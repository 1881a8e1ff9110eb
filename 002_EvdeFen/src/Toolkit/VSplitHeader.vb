' A WinForms header strip that paints a background, an optional triangular collapse button with a
' drop shadow, and a caption into an off-screen bitmap, then copies that bitmap to the screen.
' Almost every property setter, and changes to size, padding, Enabled and hover, call
' CreateBuffer, which rebuilds the whole bitmap and invalidates; OnPaint only copies it. A left
' mouse-up on the button area toggles Collapse and raises CollapseChange, and a left mouse-up
' inside the control sets IsSelect and raises Selected when selectable. CreateBuffer records the
' button hit area in buttonRectangle, and the mouse handlers read it, so hit testing follows the
' last rebuild. The = and <> operators compare a GUID string created for each instance.
Namespace Toolkit
''' <summary>
''' Carries the new Collapse value to CollapseChange handlers.
''' </summary>
Public Class BooleanEventArgm
    Inherits EventArgs
    Public Property Value As Boolean
    Public Sub New(ByVal value As Boolean)
        Me.Value = value
    End Sub
End Class

<Drawing.ToolboxBitmap(GetType(RgButton), "CData.VSplitHeader.bmp")>
Public Class VSplitHeader
    Inherits Control
    ''' <summary>
    ''' UserPaint with AllPaintingInWmPaint keeps Windows from erasing the background separately, so
    ''' each repaint is one copy of the buffer. ResizeRedraw repaints the control on every resize.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or
              ControlStyles.ResizeRedraw Or
              ControlStyles.AllPaintingInWmPaint Or
              ControlStyles.OptimizedDoubleBuffer, True)
        Me.DoubleBuffered = True
        ' Every instance gets a fresh GUID, so two headers with identical settings still compare
        ' unequal through the operators below.
        Me.TYPE_CODE = Guid.NewGuid.ToString()
    End Sub
    Public ReadOnly TYPE_CODE As String
    Private buttonRectangle As New Rectangle
    Public Event CollapseChange As EventHandler(Of BooleanEventArgm)
    Public Event [Selected] As EventHandler

    ''' <summary>
    ''' Rebuilds so the button switches between ButtonColor and ButtonColorDisabled.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        CreateBuffer()
    End Sub
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            MyBase.ForeColor = value
            CreateBuffer()
        End Set
    End Property

    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            MyBase.BackColor = value
            CreateBuffer()
        End Set
    End Property

    Private _Text As String = Nothing

    <System.ComponentModel.Browsable(True)>
    Public Overrides Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            ' The value must not be Nothing, because TrimEnd is called on it. Trailing whitespace
            ' is dropped before the caption is stored.
            _Text = value.TrimEnd
            CreateBuffer()
        End Set
    End Property

    Private _TextIndent As Integer = 10                             ' Отступ текста от иконки
    <System.ComponentModel.Browsable(True),
     System.ComponentModel.Description("Отступ текста")>
    Public Property TextIndent As Integer
        Get
            Return _TextIndent
        End Get
        Set(value As Integer)
            ' Negative indents clamp to 0, and CreateBuffer skips the indent step when the value
            ' is 0.
            If value < 0 Then
                value = 0
            End If
            If _TextIndent = value Then Return
            _TextIndent = value

            CreateBuffer()
        End Set
    End Property

    Private _TextAlignment As HorizontalAlignment = HorizontalAlignment.Left
    <System.ComponentModel.Browsable(True),
     System.ComponentModel.Description("Выравнивание текста")>
    Public Property TextAlignment As HorizontalAlignment
        Get
            Return _TextAlignment
        End Get
        Set(value As HorizontalAlignment)
            If _TextAlignment = value Then Return
            _TextAlignment = value
            CreateBuffer()
        End Set
    End Property

    Protected Overrides Sub OnPaddingChanged(e As EventArgs)
        MyBase.OnPaddingChanged(e)
        CreateBuffer()
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        CreateBuffer()
    End Sub


    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        Me.isHover = True
        CreateBuffer()
    End Sub

    ''' <summary>
    ''' OnMouseMove stops firing once the pointer has left, so the hand cursor is reset here.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        Me.isHover = False
        Me.Cursor = Cursors.Default
        CreateBuffer()
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' The hand cursor appears over the inflated hit area, which is larger than the drawn
        ' triangle.
        If ShowButton AndAlso Not buttonRectangle.IsEmpty Then
            If buttonRectangle.Contains(e.Location) Then
                Me.Cursor = Cursors.Hand
            Else
                Me.Cursor = Cursors.Default
            End If
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' After a press inside the control and a drag outside, mouse-up still arrives with an
        ' outside location. This rectangle, from the origin to Size, ignores such releases for
        ' selection.
        Dim ControlRectangle As New Rectangle(New Point, Size)

        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' A single click on the button both toggles Collapse and, through the check below,
            ' selects the header.
            If ShowButton AndAlso Not buttonRectangle.IsEmpty Then
                If buttonRectangle.Contains(e.Location) Then
                    Collapse = Not Collapse
                End If
            End If
            If ControlRectangle.Contains(e.Location) Then
                IsSelect = True
            End If
        End If
    End Sub

    ' Buttons Properties
    Private _ShowButton As Boolean = True
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Показывать кнопку сворачивания")>
    Public Property ShowButton As Boolean
        Get
            Return _ShowButton
        End Get
        Set(value As Boolean)
            If _ShowButton = value Then
                buttonRectangle = New Rectangle
            Else
                ' Hiding the button leaves the old buttonRectangle in place, but every mouse
                ' handler tests ShowButton before using it.
                _ShowButton = value
                CreateBuffer()
            End If
        End Set
    End Property

    Private _ButtonSize As Size = New Size(12, 12)
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Размер кнопки сворачивания")>
    Public Property ButtonSize As Size
        Get
            Return _ButtonSize
        End Get
        Set(value As Size)
            If _ButtonSize <> value Then
                _ButtonSize = value
                If ShowButton Then
                    CreateBuffer()
                End If
            End If
        End Set
    End Property


    Private _ButtonLocation As Enums.Location = Enums.Location.Left
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Расположение кнопки сворачивания")>
    Public Property ButtonLocation As Enums.Location
        Get
            Return _ButtonLocation
        End Get
        Set(value As Enums.Location)
            If _ButtonLocation <> value Then
                _ButtonLocation = value
                If ShowButton Then
                    CreateBuffer()
                End If
            End If
        End Set
    End Property

    Private _ButtonMargin As Integer = 10
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Отступ кнопки сворачивания")>
    Public Property ButtonMargin As Integer
        Get
            Return _ButtonMargin
        End Get
        Set(value As Integer)
            If value < 0 Then
                value = 0
            End If
            If _ButtonMargin <> value Then
                _ButtonMargin = value
                If ShowButton Then
                    CreateBuffer()
                End If
            End If
        End Set
    End Property

    Private _ButtonColor As Color = Color.FromArgb(30, 173, 143)
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Цвет кнопки сворачивания")>
    Public Property ButtonColor As Color
        Get
            Return _ButtonColor
        End Get
        Set(value As Color)
            If _ButtonColor <> value Then
                _ButtonColor = value
                If ShowButton Then
                    CreateBuffer()
                End If
            End If
        End Set
    End Property

    Private _ButtonColorDisabled As Color = Color.Gray
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Цвет кнопки сворачивания в отключённом состоянии")>
    Public Property ButtonColorDisabled As Color
        Get
            Return _ButtonColorDisabled
        End Get
        Set(value As Color)
            If _ButtonColorDisabled <> value Then
                _ButtonColorDisabled = value
                If ShowButton Then
                    CreateBuffer()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changed by code or by a click on the button. The setter raises CollapseChange before the
    ''' rebuild, and raises it even when ShowButton is False; the triangle is redrawn only while the
    ''' button is shown.
    ''' </summary>
    Private _Collapse As Boolean = False
    Public Property Collapse As Boolean
        Get
            Return _Collapse
        End Get
        Set(value As Boolean)
            If _Collapse = value Then Return
            _Collapse = value
            RaiseEvent CollapseChange(Me, New BooleanEventArgm(value))
            If ShowButton Then
                CreateBuffer()
            End If
        End Set
    End Property


    Private _ShowShadowButton As Boolean = True
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Показывать тень кнопки сворачивания")>
    Public Property ShowShadowButton As Boolean
        Get
            Return Me._ShowShadowButton
        End Get
        Set(value As Boolean)
            If _ShowShadowButton <> value Then
                Me._ShowShadowButton = value

                If ShowButton Then
                    CreateBuffer()
                End If
            End If
        End Set
    End Property

    Private _ShadowOffSet As New Point(1, 1)
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Смещение тени")>
    Public Property ShadowOffSet As Point
        Get
            Return Me._ShadowOffSet
        End Get
        Set(value As Point)
            ' The offset only moves the shadow, so the buffer is rebuilt only while a shadow is
            ' actually drawn.
            If _ShadowOffSet <> value Then
                Me._ShadowOffSet = value
                If ShowButton AndAlso ShowShadowButton Then
                    CreateBuffer()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Alpha of the black shadow brush, from 0 (invisible) to 255 (opaque).
    ''' </summary>
    Private _ShadowTransparent As Byte = 150
    <System.ComponentModel.Browsable(True),
     ComponentModel.Description("Прозрачность тени")>
    Public Property ShadowTransparent As Byte
        Get
            Return Me._ShadowTransparent
        End Get
        Set(value As Byte)
            If _ShadowTransparent <> value Then
                Me._ShadowTransparent = value

                If ShowButton AndAlso ShowShadowButton Then
                    CreateBuffer()
                End If
            End If
        End Set
    End Property
    Private _IsSelectable As Boolean = True
    <System.ComponentModel.Browsable(True),
         ComponentModel.Description("Элемент может выбираться")>
    Public Property IsSelectable As Boolean
        Get
            Return Me._IsSelectable
        End Get
        Set(value As Boolean)
            If Me._IsSelectable = value Then
                Return
            End If
            Me._IsSelectable = value
            CreateBuffer()
        End Set
    End Property
    <System.ComponentModel.Browsable(True),
    ComponentModel.Description("Элемент выбран")>
    Public _IsSelect As Boolean = False

    ''' <summary>
    ''' The getter masks the stored field with IsSelectable. While not selectable it reports False,
    ''' and turning IsSelectable back on reveals the stored value again.
    ''' </summary>
    Public Property IsSelect As Boolean
        Get
            Return Me.IsSelectable AndAlso Me._IsSelect
        End Get
        Set(value As Boolean)
            ' Compares the raw field, not the masked getter. Setting True while not selectable
            ' stores the value without raising Selected.
            If _IsSelect = value Then
                Return
            End If
            Me._IsSelect = value
            If Me.IsSelectable AndAlso value Then
                RaiseEvent [Selected](Me, EventArgs.Empty)
            End If
            CreateBuffer()
        End Set
    End Property
    Private buffer As Bitmap = Nothing
    Private isHover As Boolean = False

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' No buffer exists before the first rebuild or while the size is zero, so only the
        ' background is cleared.
        If buffer Is Nothing Then
            DrawBackground(e.Graphics)
        Else
            e.Graphics.DrawImage(buffer, Point.Empty)
        End If
    End Sub
    Private Sub DrawBackground(graphics As Graphics)
        ' The selected colour comes from RgManager; otherwise the background uses BackColor.
        If IsSelectable AndAlso IsSelect Then
            graphics.Clear(RgManager.GetBaseSelectedColor)
        Else
            graphics.Clear(BackColor)
        End If
    End Sub

    ''' <summary>
    ''' Redraws background, button and text into a new bitmap sized to the control, then
    ''' invalidates. It may also grow Height, which re-enters through OnSizeChanged.
    ''' </summary>
    Private Sub CreateBuffer()
        If Me.Width > 0 AndAlso Me.Height > 0 Then
            ' Content area is the client size minus Padding. Example: 200x30 with Padding 5 on
            ' every side gives (5,5,190,20).
            Dim DrawRect As New Rectangle(Padding.Left, Padding.Top, Me.Width - Padding.Horizontal, Me.Height - Padding.Vertical)

            ' When vertical padding exceeds Height, the control grows by the shortfall and stops.
            ' The Height change fires OnSizeChanged, which rebuilds with a valid area. Example:
            ' Height 8 with Padding.Vertical 10 gives -2, so Height becomes 10.
            If DrawRect.Height < 0 Then
                Me.Height += Math.Abs(DrawRect.Height)
                Exit Sub
            End If

            ' The previous bitmap is disposed before it is replaced.
            If buffer IsNot Nothing Then buffer.Dispose()
            buffer = New Bitmap(Me.Width, Me.Height)


            Using grp = Graphics.FromImage(buffer)

                grp.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' ---------------------- Background
                DrawBackground(grp)

                ' ---------------------- Buttons
                If ShowButton Then
                    ' The "/" operator yields Double, which converts back to Integer for the
                    ' rectangle, centring the button vertically. Example: Y 5, height 20, button
                    ' 12 gives 5 + 10 - 6 = 9. The X set here is overwritten below.
                    Dim buttonDrawRect As New Rectangle(DrawRect.X,
                                    DrawRect.Y + DrawRect.Height / 2 - ButtonSize.Height / 2,
                                    ButtonSize.Width, ButtonSize.Height)

                    ' Example with ButtonMargin 10 and Padding 5: a Left button gets X = 15;
                    ' otherwise X = 200 - 10 - 12 - 5 = 173.
                    If ButtonLocation = Enums.Location.Left Then
                        buttonDrawRect.X = ButtonMargin + Padding.Left
                    Else
                        buttonDrawRect.X = Me.Width - ButtonMargin - ButtonSize.Width - Padding.Right
                    End If

                    ' Any exception while building or filling the paths is swallowed, so the hit
                    ' area and the text are still produced.
                    Try

                        ' The shadow is drawn first at the shifted rectangle, so the main triangle
                        ' drawn afterwards covers it except for the offset rim. The triangle
                        ' points down when expanded and right when collapsed; the third argument
                        ' is always 0.
                        If ShowShadowButton AndAlso Not ShadowOffSet.IsEmpty Then
                            Dim shadowShift = Me.ShadowOffSet
                            buttonDrawRect.Offset(shadowShift)

                            Using shadowBrush As New SolidBrush(Color.FromArgb(Me.ShadowTransparent, Color.Black))
                                Using buttonPath = Functions.GetTrianglePath(buttonDrawRect, If(Not Collapse, Enums.Position.Down, Enums.Position.Right), Math.Min(ButtonSize.Width, ButtonSize.Height) * 0)
                                    grp.FillPath(shadowBrush, buttonPath)
                                End Using
                            End Using

                            grp.Transform.Translate(-shadowShift.X, -shadowShift.Y)
                            ' Moves the rectangle back to its unshifted place, so the main
                            ' triangle and the hit area use the original position.
                            buttonDrawRect.Offset(-shadowShift.X, -shadowShift.Y)
                        End If

                        Using buttonPath = Functions.GetTrianglePath(buttonDrawRect, If(Not Collapse, Enums.Position.Down, Enums.Position.Right), Math.Min(ButtonSize.Width, ButtonSize.Height) * 0)
                            ' The button colour depends on Enabled.
                            Using buttonBrush As New SolidBrush(If(Enabled, ButtonColor, ButtonColorDisabled))
                                grp.FillPath(buttonBrush, buttonPath)
                            End Using
                        End Using

                    Catch ex As Exception

                    End Try

                    ' Inflate grows the area by 20 on every side. Example: a 12x12 button at
                    ' (15,9) becomes 52x52 at (-5,-11).
                    Me.buttonRectangle = New Rectangle(buttonDrawRect.Location, buttonDrawRect.Size)
                    Me.buttonRectangle.Inflate(20, 20)
                End If

                ' -------------------- TEXT
                If Text?.Count Then
                    ' Text?.Count is Nothing for a Nothing caption and 0 for an empty one, so text
                    ' is drawn only when the caption has characters.
                    Dim RectContent As New Rectangle(DrawRect.Location, DrawRect.Size)

                    If ShowButton Then
                        ' Reserves the button strip; when the button is on the left, the text also
                        ' starts after it. Example: width 190 becomes 168, and X goes from 5 to
                        ' 27.
                        Dim ButtonAreaWidth = ButtonMargin + ButtonSize.Width
                        RectContent.Width -= ButtonAreaWidth
                        If ButtonLocation = Enums.Location.Left Then
                            RectContent.X += ButtonAreaWidth
                        End If
                    End If


                    If TextIndent Then
                        RectContent.X += TextIndent
                        RectContent.Width -= TextIndent
                    End If


                    ' A fixed 3-pixel inner gap on each side. Continuing the example with
                    ' TextIndent 10: X = 27 + 10 + 3 = 40 and width = 168 - 10 - 6 = 152.
                    RectContent.X += 3
                    RectContent.Width -= 6

                    Dim heightText As Double = Math.Ceiling(grp.MeasureString(Text, Font).Height)

                    ' A taller caption grows Height by the difference, for example 24 against 20
                    ' adds 4. This triggers another rebuild through OnSizeChanged, while this pass
                    ' finishes drawing into the current bitmap.
                    If heightText > RectContent.Height Then
                        Height += (heightText - RectContent.Height)

                    End If

                    grp.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
                    ' The selected fore colour applies only when IsSelect is True, which already
                    ' requires IsSelectable.
                    Using b As New SolidBrush(If(Me.IsSelect, RgManager.GetForeSelectedColor, ForeColor))
                        ' The string actually drawn is whatever Functions.GetSrtingFromRect
                        ' returns for this rectangle and font.
                        Dim TextOutPut As String = Functions.GetSrtingFromRect(grp, Text, RectContent, Font)
                        ' Centres the text vertically and maps Left, Center and Right to Near,
                        ' Center and Far.
                        Using sf = New StringFormat() With {
                                        .LineAlignment = StringAlignment.Center,
                                        .Alignment = If(TextAlignment = HorizontalAlignment.Left, StringAlignment.Near,
                                                        If(TextAlignment = HorizontalAlignment.Center, StringAlignment.Center,
                                                           StringAlignment.Far))
                                         }
                            grp.DrawString(TextOutPut, Font, b, RectContent, sf)
                        End Using
                    End Using
                End If
            End Using
        Else
            ' At zero width or height no bitmap is kept, so OnPaint falls back to clearing the
            ' background.
            Me.buffer = Nothing
        End If
        ' Queues a repaint that copies the new buffer.
        Invalidate()
    End Sub


    ''' <summary>
    ''' Both operands must be non-Nothing, because TYPE_CODE is read from each; use Is to test for
    ''' Nothing.
    ''' </summary>
    Public Shared Operator =(x As VSplitHeader, y As VSplitHeader) As Boolean
        Return x.TYPE_CODE.CompareTo(y.TYPE_CODE) = 0
    End Operator

    Public Shared Operator <>(x As VSplitHeader, y As VSplitHeader) As Boolean
        Return x.TYPE_CODE.CompareTo(y.TYPE_CODE) <> 0
    End Operator

End Class
End Namespace
