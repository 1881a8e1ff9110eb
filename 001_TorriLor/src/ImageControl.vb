Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports TorriLor.DrawFunctions

''' <summary>
''' Изображение в скруглённой рамке с тенью и панелью кнопок: добавить, изменить, просмотреть, удалить
''' </summary>
Public Class ImageControl
    ''' <summary>
    ''' Each of these events is raised with the control, not the button, as sender. The view button
    ''' raises no event and opens a read-only dialog itself.
    ''' </summary>
    Public Event ButtonAddClick As EventHandler
    Public Event ButtonEditClick As EventHandler
    Public Event ButtonDeleteClick As EventHandler

    ''' <summary>
    ''' Stored exactly as the Picture setter receives it, with no copy; OnPaint and btn_view_Click
    ''' both read this same object.
    ''' </summary>
    Private _picture As Image
    ''' <summary>
    ''' Radius in pixels. DrawRoundRect doubles it into the arc diameter, so 6 gives 12 × 12 corner
    ''' arcs; 0 or less gives square corners.
    ''' </summary>
    Private _roundRadius As Integer = 6
    Private _imageBackColor As Color = Color.FromArgb(84, 112, 135)
    Private _shadowShow As Boolean = True
    ''' <summary>
    ''' The absolute X and Y of this offset are also taken off the frame size, so the offset shadow
    ''' still fits inside the control.
    ''' </summary>
    Private _shadowOffset As New Point(3, 3)
    Private _buttonPanelColor As Color = Color.FromArgb(60, 80, 97)
    ''' <summary>
    ''' Alpha used with _buttonPanelColor when building pn_buttons.BackColor; 80 of 255 is about 31%
    ''' opacity. Color.FromArgb throws for values outside 0-255.
    ''' </summary>
    Private _buttonPanelTransparent As Integer = 80

    Public Sub New()
        InitializeComponent()
        ' UserPaint with AllPaintingInWmPaint and OptimizedDoubleBuffer puts all drawing into a
        ' buffered OnPaint, avoiding flicker. ResizeRedraw makes a resize repaint, so the frame
        ' and image scale are recomputed.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        ' The panel and all four buttons start hidden; the hosting form turns on only what it
        ' needs.
        ButtonPanelShow = False
        ButtonAddShow = False
        ButtonEditShow = False
        ButtonViewShow = False
        ButtonDeleteShow = False
    End Sub

#Region "Свойства"
    ''' <summary>
    ''' Изменено ли изображение в этом элементе
    ''' </summary>
    <Browsable(False)>
    Public Property ChangeData As Boolean

    ''' <summary>
    ''' Номер изображения в отчете; -1, если элемент не связан с изображением отчета
    ''' </summary>
    <Browsable(False), DefaultValue(-1)>
    Public Property PositionId As Integer = -1

    Public Property Picture As Image
        Get
            Return _picture
        End Get
        Set(value As Image)
            ' Invalidate makes the next OnPaint rescale and redraw the new image; Nothing leaves
            ' only the filled frame.
            _picture = value
            Invalidate()
        End Set
    End Property

    Public Property RoundRadius As Integer
        Get
            Return _roundRadius
        End Get
        Set(value As Integer)
            _roundRadius = value
            Invalidate()
        End Set
    End Property

    Public Property ImageBackColor As Color
        Get
            Return _imageBackColor
        End Get
        Set(value As Color)
            _imageBackColor = value
            Invalidate()
        End Set
    End Property

    Public Property ShadowShow As Boolean
        Get
            Return _shadowShow
        End Get
        Set(value As Boolean)
            _shadowShow = value
            Invalidate()
        End Set
    End Property

    Public Property ShadowOffset As Point
        Get
            Return _shadowOffset
        End Get
        Set(value As Point)
            _shadowOffset = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonPanelShow As Boolean
        Get
            ' The button panel properties have no backing field and read and write the designer
            ' panel pn_buttons directly.
            Return pn_buttons.Visible
        End Get
        Set(value As Boolean)
            pn_buttons.Visible = value
        End Set
    End Property

    Public Property ButtonPanelHeight As Integer
        Get
            Return pn_buttons.Height
        End Get
        Set(value As Integer)
            pn_buttons.Height = value
            ' Keeps the buttons square after the panel height changes.
            SizeButtons()
        End Set
    End Property

    Public Property ButtonPanelPadding As Padding
        Get
            Return pn_buttons.Padding
        End Get
        Set(value As Padding)
            pn_buttons.Padding = value
            SizeButtons()
        End Set
    End Property

    Public Property ButtonPanelColor As Color
        Get
            Return _buttonPanelColor
        End Get
        Set(value As Color)
            _buttonPanelColor = value
            ' BackColor always combines the current colour with _buttonPanelTransparent, so either
            ' property can be set first.
            pn_buttons.BackColor = Color.FromArgb(_buttonPanelTransparent, _buttonPanelColor)
        End Set
    End Property

    ''' <summary>
    ''' Прозрачность панели кнопок (альфа цвета ButtonPanelColor, 0-255)
    ''' </summary>
    Public Property ButtonPanelTransparent As Integer
        Get
            Return _buttonPanelTransparent
        End Get
        Set(value As Integer)
            _buttonPanelTransparent = value
            pn_buttons.BackColor = Color.FromArgb(_buttonPanelTransparent, _buttonPanelColor)
        End Set
    End Property

    Public Property ButtonAddShow As Boolean
        Get
            Return btn_add.Visible
        End Get
        Set(value As Boolean)
            btn_add.Visible = value
        End Set
    End Property

    Public Property ButtonEditShow As Boolean
        Get
            Return btn_edit.Visible
        End Get
        Set(value As Boolean)
            btn_edit.Visible = value
        End Set
    End Property

    Public Property ButtonViewShow As Boolean
        Get
            Return btn_view.Visible
        End Get
        Set(value As Boolean)
            btn_view.Visible = value
        End Set
    End Property

    Public Property ButtonDeleteShow As Boolean
        Get
            Return btn_delete.Visible
        End Get
        Set(value As Boolean)
            btn_delete.Visible = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Кнопки квадратные, по высоте панели без её полей
    ''' </summary>
    Private Sub SizeButtons()
        ' Example: panel height 32 with 4 px top and bottom padding gives 24 px wide buttons. The
        ' floor of 1 stops zero or negative widths when the padding exceeds the height.
        Dim side = Math.Max(1, pn_buttons.Height - pn_buttons.Padding.Vertical)
        ' Resizes every child control of the panel, not only the four buttons.
        For Each button As Control In pn_buttons.Controls
            button.Width = side
        Next
    End Sub

    Private Sub btn_add_Click(sender As Object, e As EventArgs) Handles btn_add.Click
        RaiseEvent ButtonAddClick(Me, e)
    End Sub

    Private Sub btn_edit_Click(sender As Object, e As EventArgs) Handles btn_edit.Click
        RaiseEvent ButtonEditClick(Me, e)
    End Sub

    Private Sub btn_delete_Click(sender As Object, e As EventArgs) Handles btn_delete.Click
        RaiseEvent ButtonDeleteClick(Me, e)
    End Sub

    ''' <summary>
    ''' Просмотр изображения без изменения
    ''' </summary>
    Private Sub btn_view_Click(sender As Object, e As EventArgs) Handles btn_view.Click
        ' With no image there is nothing to view, so the click does nothing.
        If _picture Is Nothing Then Return
        ' IsEditable is set before Picture and hides the editing buttons and OK. The dialog's
        ' Picture setter gives its editor a Bitmap copy, so viewing leaves _picture untouched.
        Using viewForm As New PictureEdit_Dlg With {.IsEditable = False, .Picture = _picture}
            viewForm.ShowDialog(Me)
        End Using
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' One pixel is kept back so the right and bottom edges stay drawable, and |offset| is kept
        ' back for the shadow. Example: 100 × 80 with offset (3,3) gives a 96 × 76 frame at 0,0,
        ' and the shadow reaches 99,79.
        Dim frame As New Rectangle(0, 0, Width - 1 - Math.Abs(_shadowOffset.X), Height - 1 - Math.Abs(_shadowOffset.Y))
        ' A control smaller than the offset plus one pixel has no room for a frame, so nothing is
        ' drawn.
        If frame.Width <= 0 OrElse frame.Height <= 0 Then Return

        If _shadowShow Then
            Dim shadow = frame
            shadow.Offset(_shadowOffset)
            Using path = RoundedRectangleHelper.CreateRoundedRectanglePath(shadow, _roundRadius)
                ' Black at alpha 80, drawn first so the frame and image cover all of it except the
                ' offset strip.
                Using shadowBrush As New SolidBrush(Color.FromArgb(80, Color.Black))
                    e.Graphics.FillPath(shadowBrush, path)
                End Using
            End Using
        End If

        ' This one path is used both to fill the background and to clip the image, so the image
        ' corners follow the rounding.
        Using path = RoundedRectangleHelper.CreateRoundedRectanglePath(frame, _roundRadius)
            Using backBrush As New SolidBrush(_imageBackColor)
                e.Graphics.FillPath(backBrush, path)
            End Using
            If _picture IsNot Nothing Then
                ' Scaled to fit the frame, keeping its proportions, centred and clipped to the rounded frame.
                Dim k = Math.Min(frame.Width / _picture.Width, frame.Height / _picture.Height)
                ' VB "/" divides as Double, so k is fractional. Example: 96 × 76 frame and 200 ×
                ' 100 image give k = min(0.48, 0.76) = 0.48, size 96 × 48, location (0, 14).
                Dim size As New Size(CInt(_picture.Width * k), CInt(_picture.Height * k))
                Dim location As New Point(frame.X + (frame.Width - size.Width) \ 2, frame.Y + (frame.Height - size.Height) \ 2)
                ' The previous clip is saved and put back after drawing, so the clip to the
                ' rounded path does not leak into later drawing.
                Dim clip = e.Graphics.Clip
                ' Intersect keeps the limit of the current paint region and adds the rounded
                ' frame.
                e.Graphics.SetClip(path, CombineMode.Intersect)
                e.Graphics.DrawImage(_picture, New Rectangle(location, size))
                e.Graphics.Clip = clip
            End If
        End Using
    End Sub
End Class
