' Draws a header strip with a caption on the left and up to three image buttons (add, edit, close)
' packed against the right edge, all rendered into an off-screen bitmap. Setters, palette changes,
' resizes and button changes call NewBuffer, which rebuilds that bitmap through Redraw and
' invalidates, so OnPaint only copies it to the screen. The mouse handlers hit-test the same
' rectangles Redraw laid out to track the hovered button, switch its tooltip and raise
' ButtonSpec_Click with the button's index.
Imports System.ComponentModel

Namespace Toolkit
Public Class RgEditHeader
    Inherits UserControl

    Private WithEvents toolTip As New ToolTip
    Private WithEvents btnEdit As New SpecButton
    Private WithEvents btnAdd As New SpecButton
    Private WithEvents btnClose As New SpecButton

    ''' <summary>
    ''' The palette handler rebuilds the bitmap whenever the shared palette changes, since
    ''' PaintBackground and the hover fill take colours from RgManager.
    ''' </summary>
    Public Sub New()
        Me.DoubleBuffered = True
        AddHandler RgManager.GlobalPaleteChanged, AddressOf OnGlobalPaletteChange

        Me.BorderStyle = BorderStyle.None
        toolTip = New ToolTip
        toolTip.SetToolTip(Me, Nothing)
    End Sub

    Private Sub RgEditHeader_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Show()
        NewBuffer()
    End Sub


#Region "Свойства кнопок"

    Public Event ButtonSpec_Click As EventHandler(Of ButtonSpec_EventArgs)

    ''' <summary>
    ''' buttonIndex follows the layout order used throughout: 0 is the add button, 1 edit, 2 close;
    ''' button says which mouse button was released.
    ''' </summary>
    Public Class ButtonSpec_EventArgs : Inherits EventArgs
        Public ReadOnly buttonIndex As Integer       'Индекс нажатой кнопки
        Public ReadOnly button As MouseButtons     'Код нажатой кнопки мыши
        Public Sub New(indx As Integer, mouseButton As MouseButtons)
            buttonIndex = indx
            button = mouseButton
        End Sub
    End Class

    ''' <summary>
    ''' Color.Empty means no explicit colour, so PaintBackground falls back to the palette colour
    ''' for HeaderStyle.
    ''' </summary>
    Private _headerColor As Color = Color.Empty
    <Category("RG")>
    Public Property HeaderColor As Color
        Get
            Return _headerColor
        End Get
        Set(value As Color)
            If value = _headerColor Then Exit Property
            _headerColor = value
            NewBuffer()
        End Set
    End Property

    Private _headerStyle As Style = Style.Alternative
    <Category("RG")>
    Public Property HeaderStyle As Style
        Get
            Return _headerStyle
        End Get
        Set(value As Style)
            If value = _headerStyle Then Exit Property
            _headerStyle = value
            NewBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Assigning a WithEvents field unhooks the old object and hooks the new one, so replacing a
    ''' button here moves the btn_Change handlers to the new instance.
    ''' </summary>
    <Category("RG")>
    Public Property ButtonEdit As SpecButton
        Get
            Return btnEdit
        End Get
        Set(value As SpecButton)
            btnEdit = value
            NewBuffer()
        End Set
    End Property

    <Category("RG")>
    Public Property ButtonCloze As SpecButton
        Get
            Return btnClose
        End Get
        Set(value As SpecButton)
            btnClose = value
            NewBuffer()
        End Set
    End Property

    <Category("RG")>
    Public Property ButtonAdd As SpecButton
        Get
            Return btnAdd
        End Get
        Set(value As SpecButton)
            btnAdd = value
            NewBuffer()
        End Set
    End Property


    ''' <summary>
    ''' Shadows the base Padding so that a change redraws the buffer; getBounds subtracts this
    ''' padding to get the area for the buttons and the caption.
    ''' </summary>
    Public Shadows Property Padding As Padding
        Get
            Return MyBase.Padding
        End Get
        Set(value As Padding)
            MyBase.Padding = value
            NewBuffer()
        End Set
    End Property

    Dim _buttonSize As Integer = 20
    <Category("RG")>
    Public Property ButtonSize As Integer
        Get
            Return _buttonSize
        End Get
        Set(value As Integer)
            ' The value is clamped to at least 20 and then to the padded height. The second check
            ' runs last, so with a padded height of 16 a request of 25 ends up as 16, below the
            ' minimum.
            If value < 20 Then value = 20
            If value > Me.getBounds.Height Then value = Me.getBounds.Height
            _buttonSize = value
            NewBuffer()
        End Set
    End Property

    Dim _buttonImageSize As Integer = 16
    <Category("RG")>
    Public Property ButtonImageSize As Integer
        Get
            Return _buttonImageSize
        End Get
        Set(value As Integer)
            ' Kept between 16 and ButtonSize so that the Inflate in PaintSpecButton never grows
            ' the image past its button; changing ButtonSize later does not re-clamp this value.
            If value < 16 Then value = 16
            If value > Me.ButtonSize Then value = Me.ButtonSize
            _buttonImageSize = value
            NewBuffer()
        End Set
    End Property


    ''' <summary>
    ''' Read only by PaintSpecButton. The setter does not redraw, so the change shows at the next
    ''' NewBuffer.
    ''' </summary>
    Private _activeOnly As Boolean = False
    <Category("RG")>
    <Description("Кнопка становится активной только при наведении мышкой")>
    Public Property ActiveOnly As Boolean
        Get
            Return _activeOnly
        End Get
        Set(value As Boolean)
            _activeOnly = value
        End Set
    End Property
#End Region

#Region "Caption перенос"


    Private _caption As String
    <Browsable(True)>
    Public Property Caption As String
        Get
            Return _caption
        End Get
        Set(value As String)
            _caption = value
            NewBuffer()
        End Set
    End Property

    ''' <summary>
    ''' When true, PaintBackground covers the whole control with a fixed solid colour instead of the
    ''' palette background.
    ''' </summary>
    Private isActive As Boolean = False
    Public Property Active As Boolean
        Get
            Return isActive
        End Get
        Set(value As Boolean)
            If value = isActive Then Exit Property
            isActive = value
            NewBuffer()
        End Set
    End Property
#End Region


#Region "Рисование"

    Private Sub OnGlobalPaletteChange(ByVal sender As Object, ByVal e As EventArgs)
        NewBuffer()
    End Sub

    ''' <summary>
    ''' Gives the padded client area. Example: a 200x30 control with Padding 4 on every side gives
    ''' (4, 4, 192, 22).
    ''' </summary>
    Private Function getBounds() As Rectangle
        getBounds = New Rectangle(Padding.Left, Padding.Top,
                                  Width - Padding.Horizontal, Height - Padding.Vertical)
    End Function


    ''' <summary>
    ''' Each of these notifications from the three buttons can change which images are drawn or
    ''' where the buttons sit, so the buffer is rebuilt.
    ''' </summary>
    Private Sub btn_Change(sender As Object, e As EventArgs) Handles btnAdd.EnabledChange, btnEdit.EnabledChange, btnClose.EnabledChange,
        btnAdd.VisibleChange, btnEdit.VisibleChange, btnClose.VisibleChange,
        btnAdd.TabChange, btnEdit.TabChange, btnClose.TabChange,
        btnAdd.ImageChange, btnEdit.ImageChange, btnClose.ImageChange
        NewBuffer()
    End Sub


    Private buff As Bitmap = Nothing
    Private Sub NewBuffer()
        Redraw()
        Invalidate()
    End Sub
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        NewBuffer()
        MyBase.OnResize(e)
    End Sub
    Protected Overrides Sub OnFontChanged(e As EventArgs)
        Redraw()
        MyBase.OnFontChanged(e)
    End Sub
    ''' <summary>
    ''' Falls back to a Redraw if no buffer exists yet or its size no longer matches the control.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If buff Is Nothing OrElse buff.Size <> Size Then Redraw()
        e.Graphics.DrawImage(buff, New Point)
    End Sub
    ''' <summary>
    ''' Paints the background straight onto the screen; OnPaint then draws the full-size buffer at
    ''' (0, 0) over it.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        PaintBackground(e.Graphics)
    End Sub

    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            MyBase.ForeColor = value
            NewBuffer()
        End Set
    End Property

    ''' <summary>
    ''' Hit rectangles indexed like buttonIndex: 0 add, 1 edit, 2 close. A hidden button gets an
    ''' empty rectangle, which Contains never matches, so the mouse handlers ignore it.
    ''' </summary>
    Dim rectSpecButtons(2) As Rectangle
    Dim rectCaption As New Rectangle
    Dim sf_lc As New StringFormat() With {.Alignment = StringAlignment.Near,
                                          .LineAlignment = StringAlignment.Center}
    ''' <summary>
    ''' The order matters. The background goes first, then the buttons, whose layout returns the
    ''' rectangle left for the caption, so the text stays in the space before the leftmost visible
    ''' button.
    ''' </summary>
    Private Sub Redraw()
        buff = New Bitmap(Width, Height)
        Using gr As Graphics = Graphics.FromImage(buff)
            PaintBackground(gr)
            Dim rect As Rectangle = Me.getBounds
            rect = PaintSpecButton(gr, rect, rectSpecButtons)
            rectCaption = Me.PainCaption(gr, rect)
        End Using
    End Sub

    ''' <summary>
    ''' Switches to ClearType only for the caption and restores the previous hint afterwards. The
    ''' text goes through Functions.GetSrtingFromRect with the rectangle and font, then is drawn
    ''' left-aligned and vertically centred; the rectangle is returned unchanged.
    ''' </summary>
    Private Function PainCaption(gr As Graphics, rect As Rectangle) As Rectangle
        Dim oldTextRenderingHint As Drawing.Text.TextRenderingHint = gr.TextRenderingHint
        gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Dim txt As String = Functions.GetSrtingFromRect(gr, _caption, rect, Font)
        Using br As New SolidBrush(ForeColor)
            gr.DrawString(txt, Font, br, rect, sf_lc)
        End Using
        gr.TextRenderingHint = oldTextRenderingHint
        Return rect
    End Function

    ''' <summary>
    ''' Lays the buttons out from the right edge inward in the order close, edit, add, moving left
    ''' by ButtonSize only for visible ones, so hidden buttons leave no gap. Returns the input
    ''' rectangle narrowed by the space the buttons used.
    ''' </summary>
    Private Function PaintSpecButton(gr As Graphics, rect As Rectangle, ByRef rectSpecButtons() As Rectangle) As Rectangle
        Dim oldSmoothingMode As Drawing2D.SmoothingMode = gr.SmoothingMode
        gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Example of the vertical centring: a padded top of 0, height 30 and ButtonSize 20 give Y
        ' = 0 + 15 - 10 = 5.
        Dim ptButton As New Point(rect.Right, CInt(rect.Top + rect.Height / 2 - ButtonSize / 2))

        If btnClose.Visible Then
            ptButton.Offset(-ButtonSize, 0)
            rectSpecButtons(2) = New Rectangle(ptButton, New Size(ButtonSize, ButtonSize))
        Else : rectSpecButtons(2) = New Rectangle
        End If

        If btnEdit.Visible Then
            ptButton.Offset(-ButtonSize, 0)
            rectSpecButtons(1) = New Rectangle(ptButton, New Size(ButtonSize, ButtonSize))
        Else : rectSpecButtons(1) = New Rectangle
        End If

        If btnAdd.Visible Then
            ptButton.Offset(-ButtonSize, 0)
            rectSpecButtons(0) = New Rectangle(ptButton, New Size(ButtonSize, ButtonSize))
        Else : rectSpecButtons(0) = New Rectangle
        End If

        Dim btns() As SpecButton = {btnAdd, btnEdit, btnClose}
        For ind As Integer = 0 To btns.Count - 1
            With btns(ind)
                If .Visible = False Then Continue For
                Dim rectButton As Rectangle = rectSpecButtons(ind)
                ' The negative delta shrinks each side by half of ButtonSize - ButtonImageSize. With
                ' 20 and 16 this gives a 16x16 image centred in the button.
                rectButton.Inflate((ButtonImageSize - ButtonSize) \ 2, (ButtonImageSize - ButtonSize) \ 2)
                ' In ActiveOnly mode the hovered button draws Image and the others draw
                ' ImageDisabled. Enabled is not consulted here and no highlight is filled.
                If ActiveOnly Then
                    ' The mouse handlers set activeRect to the hovered button's rectangle, so
                    ' equality identifies that button; visible buttons never share a rectangle
                    ' because each is offset by ButtonSize.
                    If rectSpecButtons(ind) = activeRect Then
                        If .Image IsNot Nothing Then gr.DrawImage(.Image, rectButton)
                    Else : If .ImageDisabled IsNot Nothing Then gr.DrawImage(.ImageDisabled, rectButton)
                    End If
                Else
                    ' In normal mode a hovered enabled button gets a rounded fill in the base
                    ' selected colour under its image, while a disabled button draws ImageDisabled
                    ' whether it is hovered or not.
                    If btns(ind).Enabled Then
                        If rectSpecButtons(ind) = activeRect Then
                            Dim gpr As Drawing2D.GraphicsPath = Functions.DrawRoundRect(rectSpecButtons(ind), 2)
                            Using br As New SolidBrush(RgManager.GetBaseSelectedColor)
                                gr.FillPath(br, gpr)
                            End Using
                        End If
                        If .Image IsNot Nothing Then gr.DrawImage(.Image, rectButton)
                    Else
                        If .ImageDisabled IsNot Nothing Then gr.DrawImage(.ImageDisabled, rectButton)
                    End If
                End If
            End With
        Next

        ' Example: a padded width of 200 with two visible 20-pixel buttons leaves ptButton.X at
        ' Right - 40, so the caption width becomes 160.
        rect.Width = rect.Width - (rect.Right - ptButton.X)

        gr.SmoothingMode = oldSmoothingMode
        Return rect
    End Function

    ''' <summary>
    ''' Shared by Redraw and OnPaintBackground so that the screen background and the buffer match.
    ''' </summary>
    Private Sub PaintBackground(gr As Graphics)
        If Not HeaderColor.IsEmpty Then
            gr.Clear(HeaderColor)
        Else
            gr.Clear(RgManager.GetBasePalette.PanelPalette.GetBackColor(HeaderStyle, State.Normal))
        End If
        If isActive Then
            Using br As New SolidBrush(Color.FromArgb(84, 112, 135))
                Dim rect As New Rectangle(New Point, Size)
                gr.FillRectangle(br, rect)
            End Using
        End If
    End Sub

    Dim mousePos As New Point
    Dim activeRect As New Rectangle

    ''' <summary>
    ''' Takes the first button rectangle under the pointer and that button's caption. Work is done
    ''' only when the hovered button changes: the tooltip is hidden and reassigned (Nothing when the
    ''' pointer is off every button), and the buffer is rebuilt to move the highlight.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        mousePos = e.Location
        Dim acr As New Rectangle
        Dim tt As String = Nothing
        For i As Integer = 0 To rectSpecButtons.Count - 1
            If rectSpecButtons(i).Contains(e.Location) Then
                acr = rectSpecButtons(i)
                Select Case i
                    Case 0 : tt = btnAdd.Caption
                    Case 1 : tt = btnEdit.Caption
                    Case 2 : tt = btnClose.Caption
                End Select
                Exit For
            End If
        Next
        If activeRect <> acr Then
            toolTip.Hide(Me)
            toolTip.SetToolTip(Me, tt)
            activeRect = acr
            NewBuffer()
        End If
        MyBase.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' Uses the same index order as the layout, so btns(i) is the button drawn in
    ''' rectSpecButtons(i).
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        mousePos = e.Location
        Dim acr As New Rectangle
        Dim btns() As SpecButton = {btnAdd, btnEdit, btnClose}
        For i As Integer = 0 To rectSpecButtons.Count - 1
            If rectSpecButtons(i).Contains(e.Location) Then
                If btns(i).Visible AndAlso btns(i).Enabled Then RaiseEvent ButtonSpec_Click(Me, New ButtonSpec_EventArgs(i, e.Button))
                Exit For
            End If
        Next
        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' Clearing activeRect removes any hover highlight once the pointer leaves the control.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        activeRect = New Rectangle
        NewBuffer()
        MyBase.OnMouseLeave(e)
    End Sub
#End Region
End Class
End Namespace
