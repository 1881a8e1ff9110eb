' A horizontal image picker that renders every image in its list into one wide strip bitmap and
' shows that strip shifted so the current image sits in a centred 4:3 cell, with triangular arrow
' buttons on each side. Size changes work out the cell, button and clip rectangles, and they
' rebuild the strip only when the cell height changes; painting then just offsets the strip by the
' current index. Mouse moves update the hover flags of the buttons and an outline over the image
' under the cursor. A left click on a button steps CurrentImageIndex, and a click on an image
' selects it and raises SelectImageIndexChange. Colours come from RgManager and are refreshed when
' its global palette changes.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Namespace Toolkit
<ToolboxBitmap(GetType(RgImageSlider), "EvdeFen.RgImageSlider.bmp")>
Public Class RgImageSlider
    Inherits UserControl
    ''' <summary>
    ''' WndProc watches for WM_NCPAINT to draw the border. The RDW flags are combined for
    ''' RedrawWindow so that a border or size change repaints the frame as well as the client area.
    ''' </summary>
    Private Const WM_NCPAINT As Integer = &H85
    Private Const RDW_INVALIDATE As UInteger = &H1
    Private Const RDW_IUPDATENOW As UInteger = &H100
    Private Const RDW_FRAME As UInteger = &H400  'Flag used to//spercify a non-client RW_FRAMECHANGED 

    <DllImport("user32.dll")>
    Private Shared Function GetWindowDC(hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function ReleaseDC(hWnd As IntPtr, hDC As IntPtr) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Shared Function RedrawWindow(hWnd As IntPtr, lprc As IntPtr, hrgn As IntPtr, flags As UInteger) As Boolean
    End Function

#Region " Base "
    ''' <summary>
    ''' ResizeRedraw repaints the whole control on every resize. The palette handler added here is
    ''' removed in Dispose.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.DoubleBuffered = True
        SetRgStyle(Nothing, Nothing)
        OnResize(New EventArgs())
        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle

    End Sub
    ''' <summary>
    ''' Raised when Rg_ImageList or SelectImageIndex is set, and when a click picks an image other
    ''' than the selected one.
    ''' </summary>
    Public Event SelectImageIndexChange As EventHandler

    Private _style As Enums.Style = Enums.Style.Base

    <Category("RG")>
    Public Property RG_Style() As Enums.Style
        Get
            Return _style
        End Get
        Set(value As Enums.Style)
            If _style = value Then Return
            _style = value
            ' The style sets the arrow colour in SetRgStyle for every palette except TalleDor.
            SetRgStyle(Nothing, Nothing)
        End Set
    End Property

    Private _borderColor As Color = Color.Gray
    <Category("RG")>
    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(value As Color)
            ' An empty colour is ignored, and any alpha is dropped, so ARGB(128,255,0,0) is stored
            ' as (255,255,0,0). Reading Handle here creates the window if it does not exist yet.
            If value.IsEmpty Then
                Return
            Else
                If value.A <> 255 Then
                    value = Color.FromArgb(value.R, value.G, value.B)
                End If
                _borderColor = value
                ' RDW_FRAME invalidates the non-client area, so WM_NCPAINT follows and WndProc
                ' redraws the border in the new colour.
                RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_IUPDATENOW Or RDW_FRAME)
            End If
        End Set
    End Property
#End Region


#Region "Value"       
    ''' <summary>
    ''' Fill colour for arrow buttons that are not pressed; SetRgStyle sets it.
    ''' </summary>
    Private activeColor As Color

    ''' <summary>
    ''' Triangle outlines drawn for the arrows, rebuilt on every size change.
    ''' </summary>
    Private btnLeftPath As GraphicsPath
    Private btnRightPath As GraphicsPath

    ''' <summary>
    ''' CurrentImageIndex sets these: the left button is enabled past the first image, the right one
    ''' before the last.
    ''' </summary>
    Private _btnLeftEnabled As Boolean = False
    Private _btnRightEnabled As Boolean = False
    Private _btnLeftHover As Boolean = False
    Private _btnRightHover As Boolean = False
    ''' <summary>
    ''' Each flag stays True from mouse down to mouse up and paints its button in the pressed
    ''' colour.
    ''' </summary>
    Private _btnLeftClick As Boolean = False
    Private _btnRightClick As Boolean = False
    ''' <summary>
    ''' Hit areas of the arrows: the triangle's square grown by 2 px on each side.
    ''' </summary>
    Private btnLeftRect As Rectangle
    Private btnRightRect As Rectangle

    ''' <summary>
    ''' Screen cell that shows the current image; its size is also the size of each cell in the
    ''' strip.
    ''' </summary>
    Private currentImageRect As Rectangle
    ''' <summary>
    ''' Band between the two buttons. The strip, highlight and selection are clipped to it, and
    ''' mouse points outside it hit no image.
    ''' </summary>
    Private clipRect As Rectangle
    ''' <summary>
    ''' Strip bitmap with every image side by side, one cell width apart. It is Nothing while there
    ''' are no images or no cell yet.
    ''' </summary>
    Private baseImage As Image = Nothing
    Private _imageList As List(Of Image) = New List(Of Image)
    ''' <summary>
    ''' Index scrolled into the centre cell; it is -1 only when the list is empty.
    ''' </summary>
    Private _currentImageIndex As Integer = -1
    ''' <summary>
    ''' Index of the chosen image, outlined in OnPaint; -1 means none.
    ''' </summary>
    Private _selectImageIndex As Integer = -1
    ''' <summary>
    ''' Image under the mouse and its outline on screen; a rectangle of zero width draws no
    ''' highlight.
    ''' </summary>
    Private highlightIndex As Integer = -1
    Private highlightRect As Rectangle = Nothing
    Private selectImageRect As Rectangle = Nothing

#End Region

#Region " OTHER PROPS "
    ''' <summary>
    ''' The TalleDor palette uses the selected-border colour for the arrows. Any other palette uses the
    ''' button back colour for RG_Style in the Normal state.
    ''' </summary>
    Private Sub SetRgStyle(sender As Object, e As EventArgs)
        ' Runs from the constructor, from the RG_Style setter and on every global palette change.
        activeColor = RgManager.GetBorderSelectedColor()
        If RgManager.GetPaleteType() <> Enums.PaleteType.TalleDor Then
            activeColor = RgManager.GetBasePalette().ButtonPalette.GetBackColor(_style, Enums.State.Normal)
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' Gets or Sets the ImageList.
    ''' </summary>
    <Category("RG")>
    <Browsable(False)>
    Public Property Rg_ImageList As List(Of Image)
        Get
            Return _imageList
        End Get
        Set(value As List(Of Image))
            ' The same list given back is a refresh, so its images are kept.
            If value IsNot _imageList Then _imageList.Clear()
            ' The selection is reset first; the branches below then pick the new one.
            _selectImageIndex = -1
            ' A non-empty list starts with its first image both current and selected, and an empty
            ' list leaves both at -1. With Nothing, the old list, now emptied, stays as
            ' _imageList.
            If Not value Is Nothing Then
                _imageList = value
                ' The strip is rebuilt here because the cell size has not changed, so
                ' OnSizeChanged would not rebuild it.
                CreateBaseImage()
                If _imageList.Count <> 0 Then
                    Me.CurrentImageIndex = 0
                    _selectImageIndex = 0
                Else
                    Me.CurrentImageIndex = -1
                    _selectImageIndex = -1
                End If
            Else
                Me.CurrentImageIndex = -1
                _selectImageIndex = -1
            End If
            Invalidate()
            ' Raised on every assignment, even when the selection stays at -1.
            RaiseEvent SelectImageIndexChange(Me, New EventArgs())
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the CurrentImageIndex
    ''' </summary>
    <Category("RG")>
    Public Property CurrentImageIndex As Integer
        Get
            Return _currentImageIndex
        End Get
        Set(value As Integer)
            ' The value is clamped into the list: with 5 images, -3 becomes 0 and 9 becomes 4;
            ' with no images, any value becomes -1.
            If value < 0 Then
                If _imageList.Count <> 0 Then
                    value = 0
                Else
                    value = -1
                End If
            ElseIf value >= _imageList.Count - 1 Then
                value = _imageList.Count - 1
            End If
            _currentImageIndex = value
            ' Button states follow the index, so with a single image both arrows are disabled.
            _btnLeftEnabled = _currentImageIndex > 0
            _btnRightEnabled = _imageList.Count > 0 AndAlso _currentImageIndex < _imageList.Count - 1
            Invalidate()
        End Set
    End Property
    <Browsable(False)>
    Public Property SelectImageIndex As Integer
        Get
            Return _selectImageIndex
        End Get
        Set(value As Integer)
            ' Clamped like CurrentImageIndex but without scrolling the strip: with 3 images, 7
            ' becomes 2 and -1 becomes 0.
            If _imageList.Count = 0 Then
                value = -1
            ElseIf value > _imageList.Count - 1 Then
                value = _imageList.Count - 1
            ElseIf value < 0 Then
                value = 0
            End If
            If _selectImageIndex <> value Then
                _selectImageIndex = value
            End If

            ' Fires on every set, including an unchanged value.
            RaiseEvent SelectImageIndexChange(Me, New EventArgs())
        End Set
    End Property

#End Region
#Region "Methods"
    ''' <summary>
    ''' Repaints only the button area, and only when the state changes on an enabled button that is
    ''' not held down, because a pressed button is painted pressed whatever its hover state.
    ''' </summary>
    Private WriteOnly Property BtnLeftHover As Boolean
        Set(value As Boolean)
            If _btnLeftHover = value Then
                Return
            Else
                _btnLeftHover = value
                If _btnLeftEnabled AndAlso Not _btnLeftClick Then
                    Invalidate(btnLeftRect)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only a change to True on an enabled button steps back one image and clears the right
    ''' button's pressed flag. The button area is repainted on every change so the pressed look
    ''' appears and clears.
    ''' </summary>
    Private WriteOnly Property BtnLeftClick As Boolean
        Set(value As Boolean)
            If _btnLeftClick = value Then
                Return
            End If
            _btnLeftClick = value
            If value Then
                If _btnLeftEnabled Then
                    _btnRightClick = False
                    Me.CurrentImageIndex -= 1
                End If
            End If
            Invalidate(btnLeftRect)
        End Set
    End Property

    Private WriteOnly Property BtnRightHover As Boolean
        Set(value As Boolean)
            If _btnRightHover = value Then
                Return
            Else
                _btnRightHover = value
                If _btnRightEnabled AndAlso Not _btnRightClick Then
                    Invalidate(btnRightRect)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirror of BtnLeftClick, stepping forward one image and clearing the left button's pressed
    ''' flag.
    ''' </summary>
    Private WriteOnly Property BtnRightClick As Boolean
        Set(value As Boolean)
            If _btnRightClick = value Then
                Return
            End If
            _btnRightClick = value
            If value Then
                If _btnRightEnabled Then
                    _btnLeftClick = False
                    Me.CurrentImageIndex += 1
                End If
            End If
            Invalidate(btnRightRect)
        End Set
    End Property

    ''' <summary>
    ''' Renders the strip. Cell i starts at x = i times the cell width and holds a shaded frame, the
    ''' image centred and shrunk when it is larger than the frame, and a light grey border. For
    ''' example, 4 images in a 125x92 cell give a 500x92 bitmap.
    ''' </summary>
    Private Sub CreateBaseImage()
        ' The previous strip is released before a new one replaces it.
        If baseImage IsNot Nothing Then baseImage.Dispose()
        ' Before the first layout, or at a height under 8 px, the cell is empty and no strip can be
        ' built; the next height change builds it.
        If _imageList.Count = 0 OrElse currentImageRect.Width <= 0 OrElse currentImageRect.Height <= 0 Then
            baseImage = Nothing
            Return
        Else
            baseImage = New Bitmap(currentImageRect.Width * _imageList.Count, currentImageRect.Height)
        End If
        Dim rect As Rectangle = New Rectangle(0, 0, currentImageRect.Width, currentImageRect.Height)
        Using g As Graphics = Graphics.FromImage(baseImage)
            For i As Integer = 0 To _imageList.Count - 1
                rect.X = currentImageRect.Width * i
                ' The frame is one pixel smaller than the cell and then inset one more pixel each
                ' way, so a 125x92 cell gets a 122x89 frame at offset (1,1).
                Dim imageRect As Rectangle = New Rectangle(rect.Location, New Size(rect.Width - 1, rect.Height - 1))
                imageRect.Inflate(-1, -1)
                Using brushShadow = New SolidBrush(Color.FromArgb(50, Color.Black))
                    g.FillRectangle(brushShadow, imageRect)
                End Using
                Dim img As Image = _imageList(i)
                If Not img Is Nothing Then
                    ' Images that fit are drawn at their own size, centred in the frame.
                    If (img.Width <= imageRect.Width AndAlso img.Height <= imageRect.Height) Then
                        '-- No resize --
                        Dim imageLocation As Point = New Point(imageRect.X + (imageRect.Width / 2) - (img.Width / 2), imageRect.Y + (imageRect.Height / 2) - (img.Height / 2))
                        Dim r As Rectangle = New Rectangle(imageLocation, New Size(img.Width, img.Height))
                        g.DrawImage(img, r)
                    Else
                        '-- Resize --
                        Dim ratio As Double
                        ' The ratio follows the image's longer side: the height for portrait or
                        ' square images, the width otherwise. A 100x400 image in a 122x89 frame
                        ' scales by 89/400 to 22x89 and moves 50 px right to be centred.
                        If img.Height >= img.Width Then
                            ratio = imageRect.Height / img.Height
                        Else
                            ratio = imageRect.Width / img.Width
                        End If
                        Dim resizeRect As Rectangle = New Rectangle(imageRect.Location, New Size(img.Width * ratio, img.Height * ratio))
                        resizeRect.X += (imageRect.Width / 2) - (resizeRect.Width / 2)
                        resizeRect.Y += (imageRect.Height / 2) - (resizeRect.Height / 2)
                        g.DrawImage(img, resizeRect)
                    End If
                End If
                Using pBorderImage As Pen = New Pen(Color.LightGray)
                    g.DrawRectangle(pBorderImage, imageRect)
                End Using
            Next

        End Using
    End Sub

    ''' <summary>
    ''' Finds the image cell under the mouse and acts on it. A click on an image other than the
    ''' selected one selects it and raises the event. Otherwise, a change of hovered cell moves or
    ''' clears the highlight, and a click that reaches this point on a cell not yet hovered scrolls
    ''' that image into the centre.
    ''' </summary>
    Private Sub HighlightImage(ByVal mouseLocation As Point, ByVal isClick As Boolean)
        ' With no images or no strip nothing can be hit, so the highlight is cleared.
        If _currentImageIndex < 0 OrElse _imageList.Count = 0 OrElse baseImage Is Nothing Then
            highlightRect.Width = 0
            Return
        End If
        Dim selItem As Integer = -1
        Dim itemRect As Rectangle = currentImageRect
        ' Points over the arrows or outside the band hit nothing, so selItem stays -1.
        If clipRect.Contains(mouseLocation) Then
            'Position on first item
            itemRect.Offset((0 - _currentImageIndex) * currentImageRect.Width, 0)
            For i As Integer = 0 To _imageList.Count - 1
                If i <> 0 Then
                    'Next item
                    itemRect.Offset(currentImageRect.Width, 0)
                End If
                If itemRect.Contains(mouseLocation) Then
                    selItem = i
                    Exit For
                End If
            Next
        End If
        'Item is clicked
        If isClick AndAlso selItem > -1 AndAlso selItem <> _selectImageIndex Then
            _selectImageIndex = selItem
            Invalidate()
            RaiseEvent SelectImageIndexChange(Me, New EventArgs())
            Return
        End If
        'Item is hovered
        If selItem <> highlightIndex Then
            highlightIndex = selItem
            If highlightIndex > -1 AndAlso isClick = True Then
                highlightRect.Width = 0
                CurrentImageIndex = highlightIndex
                Return
            Else
                If highlightIndex > -1 Then
                    ' itemRect still holds the cell of selItem because the loop exited on it.
                    highlightRect = itemRect
                Else
                    highlightRect.Width = 0
                End If
                Invalidate(clipRect)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the selected image, or Nothing when the index is -1 or past the end of the list.
    ''' </summary>
    Public Function SelectImage() As Image
        If _selectImageIndex >= 0 AndAlso _selectImageIndex < _imageList.Count Then
            Return _imageList(_selectImageIndex)
        Else
            Return Nothing
        End If
    End Function
#End Region
#Region "Paint"
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or 33554432
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Derives every rectangle from the control size. The cell is as high as the control and 4/3 as
    ''' wide, centred, then inset by 4 px and lifted 1 px.
    ''' </summary>
    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        Dim imageHeight As Integer = Me.Height
        Dim imageWidth As Integer = imageHeight / 0.75F
        Dim redraw As Boolean = False
        ' For 400x100, the cell is 133x100 at (134,0); after the inset and lift it is 125x92 at
        ' (138,3).
        Dim newRect As Rectangle = New Rectangle(New Point(Me.Width / 2 - imageWidth / 2, Me.Height / 2 - imageHeight / 2), New Size(imageWidth, imageHeight))
        newRect.Inflate(-4, -4)
        newRect.Y -= 1
        ' The width follows the height, so only a new height needs a new strip; otherwise
        ' CreateBaseImage is skipped.
        If newRect.Height <> currentImageRect.Height Then
            redraw = True
        End If
        currentImageRect = newRect

        Dim btnHeight As Integer = 26
        Dim btnMargin As Integer = 2
        Dim btnRadius As Integer = 4

        btnLeftRect = New Rectangle(btnMargin, currentImageRect.Y + (currentImageRect.Height / 2) - btnHeight / 2, btnHeight, btnHeight)
        ' The path comes from the 26 px square before it grows, so the hit area reaches 2 px past
        ' the drawn triangle on each side. At 400 px wide the left hit area spans x 0 to 30.
        btnLeftPath = Functions.RoundedTriadge(btnLeftRect, btnRadius, Enums.Position.Left)
        btnLeftRect.Inflate(2, 2)

        ' The right square starts 2 + 1 + 26 px from the right edge: x 371 at 400 px wide, so its
        ' hit area starts at 369.
        btnRightRect = New Rectangle(Me.Width - btnMargin - 1 - btnHeight, btnLeftRect.Y, btnHeight, btnHeight)
        btnRightPath = Functions.RoundedTriadge(btnRightRect, btnRadius, Enums.Position.Right)
        btnRightRect.Inflate(2, 2)

        ' The band starts 2 px past the left hit area and ends 2 px before the right one: x 32,
        ' 335 px wide, for a width of 400.
        clipRect = New Rectangle(btnLeftRect.Right + btnMargin, 0, btnRightRect.X - btnLeftRect.Right - (btnMargin * 2), Me.Height)

        If redraw = True Then
            CreateBaseImage()
        End If
        MyBase.OnSizeChanged(e)
        ' Repainting the frame too makes WndProc redraw the border at the new size.
        RedrawWindow(Me.Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE Or RDW_IUPDATENOW Or RDW_FRAME)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        Me.SuspendLayout()
        MyBase.OnResize(e)
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' After the default handling, draws a one-pixel border in _borderColor over the window's outer
    ''' edge whenever a border style is set. The window DC covers the non-client area, and it is
    ''' released after the Graphics is disposed.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg <> WM_NCPAINT OrElse BorderStyle = BorderStyle.None Then
            Return
        End If
        Dim hdc As IntPtr = GetWindowDC(Me.Handle)
        Using g As Graphics = Graphics.FromHdc(hdc)

            Using borderPen = New Pen(_borderColor)
                g.DrawRectangle(borderPen, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
            End Using

        End Using
        ReleaseDC(Me.Handle, hdc)
    End Sub

    ''' <summary>
    ''' Darkens what the base painted with black at alpha 70, over the area being repainted only.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        Using pBack As SolidBrush = New SolidBrush(Color.FromArgb(70, Color.Black))
            e.Graphics.FillRectangle(pBack, e.ClipRectangle)
        End Using
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim btnLeftAlfa As Integer
        Dim btnLeftColor As Color
        Dim leftHoverBorder As Boolean
        Dim btnRightAlfa As Integer
        Dim btnRightColor As Color
        Dim rightHoverBorder As Boolean
        ' Clipping to the band hides the strip cells that slide under the arrows.
        e.Graphics.Clip = New Region(clipRect)
        If Not baseImage Is Nothing AndAlso _currentImageIndex > -1 Then

            Dim baseLocation As Point = currentImageRect.Location
            ' Shifting the strip left by the index times the cell width puts the current image in
            ' the centre cell.
            baseLocation.Offset((0 - _currentImageIndex) * currentImageRect.Width, 0)
            e.Graphics.DrawImage(baseImage, baseLocation)
        End If

        If highlightRect.Width <> 0 Then
            Using highlightPen As Pen = New Pen(RgManager.GetBorderSelectedColor())
                e.Graphics.DrawRectangle(highlightPen, highlightRect)
            End Using

        End If

        If _selectImageIndex > -1 Then
            Using penSelect As Pen = New Pen(RgManager.GetBorderSelectedColor(), 3) With {
            .Alignment = PenAlignment.Center,
            .MiterLimit = 0.5F}
                Dim selectLocation As Point = currentImageRect.Location
                ' The selection outline is placed relative to the current image: with image 3
                ' selected and image 1 current, it sits two cells right of centre, and the clip
                ' hides it outside the band.
                selectLocation.Offset((0 - _currentImageIndex) * currentImageRect.Width + _selectImageIndex * currentImageRect.Width, 0)
                Dim selectRect As Rectangle = New Rectangle(selectLocation, currentImageRect.Size)

                e.Graphics.DrawRectangle(penSelect, selectRect)
            End Using
        End If

        ' The arrows lie outside the band, so the clip is removed first.
        e.Graphics.ResetClip()
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        ' A pressed arrow uses the selected border colour at alpha 230, a hovered one keeps
        ' activeColor at 230 with a 2 px outline, and an enabled one is drawn at 150. A disabled
        ' arrow gets alpha 0 and so is not visible.
        btnLeftAlfa = 0
        btnLeftColor = activeColor
        leftHoverBorder = False
        If _btnLeftEnabled AndAlso _btnLeftClick Then
            btnLeftColor = RgManager.GetBorderSelectedColor()
            btnLeftAlfa = 230
        ElseIf _btnLeftEnabled AndAlso _btnLeftHover Then
            leftHoverBorder = True
            btnLeftAlfa = 230
        ElseIf _btnLeftEnabled Then
            btnLeftAlfa = 150
        End If
        ' The path is Nothing until the first size change.
        If Not btnLeftPath Is Nothing Then
            Using pBtnLeft As SolidBrush = New SolidBrush(Color.FromArgb(btnLeftAlfa, btnLeftColor))
                e.Graphics.FillPath(pBtnLeft, btnLeftPath)
                If leftHoverBorder Then
                    Using pBtnLeftBorder As Pen = New Pen(Color.FromArgb(btnLeftAlfa, RgManager.GetBorderSelectedColor()), 2) With {
                    .Alignment = PenAlignment.Center}
                        e.Graphics.DrawPath(pBtnLeftBorder, btnLeftPath)
                    End Using


                End If
            End Using

        End If

        ' Same rules as the left arrow.
        btnRightAlfa = 0
        btnRightColor = activeColor
        rightHoverBorder = False
        If _btnRightEnabled AndAlso _btnRightClick Then
            btnRightColor = RgManager.GetBorderSelectedColor()
            btnRightAlfa = 230
        ElseIf _btnRightEnabled AndAlso _btnRightHover Then
            rightHoverBorder = True
            btnRightAlfa = 230
        ElseIf _btnRightEnabled Then
            btnRightAlfa = 150
        End If

        If Not btnRightPath Is Nothing Then
            Using pBtnRight As SolidBrush = New SolidBrush(Color.FromArgb(btnRightAlfa, btnRightColor))
                e.Graphics.FillPath(pBtnRight, btnRightPath)
                If rightHoverBorder Then
                    Using pBtnRightBorder As Pen = New Pen(Color.FromArgb(btnRightAlfa, RgManager.GetBorderSelectedColor()), 2) With {
                    .Alignment = PenAlignment.Center}
                        e.Graphics.DrawPath(pBtnRightBorder, btnRightPath)
                    End Using

                End If
            End Using

        End If

        e.Graphics.SmoothingMode = SmoothingMode.Default
    End Sub

    ''' <summary>
    ''' The paths and the strip bitmap belong to this control and are released here, and the
    ''' palette handler is removed.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        RemoveHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
        If Not btnLeftPath Is Nothing Then
            btnLeftPath.Dispose()
        End If
        If Not btnRightPath Is Nothing Then
            btnRightPath.Dispose()
        End If
        If Not baseImage Is Nothing Then
            baseImage.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region
#Region "Mouse Events"
    ''' <summary>
    ''' Only the left button acts. The hit tests set the button flags, which step the images, and
    ''' the same point is then tested against the images as a click.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then
            Return
        End If
        BtnLeftClick = btnLeftRect.Contains(e.Location)
        BtnRightClick = btnRightRect.Contains(e.Location)
        HighlightImage(e.Location, True)
    End Sub

    ''' <summary>
    ''' Releasing any button clears both pressed states.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        BtnLeftClick = False
        BtnRightClick = False
    End Sub

    ''' <summary>
    ''' Hover is tracked for both arrows and for the images on every move.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        BtnLeftHover = btnLeftRect.Contains(e.Location)
        BtnRightHover = btnRightRect.Contains(e.Location)
        HighlightImage(e.Location, False)
    End Sub
#End Region

End Class
End Namespace
