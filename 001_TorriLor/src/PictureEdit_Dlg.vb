Imports ImageData
Imports ImageData.EventArguments

''' <summary>
''' Просмотр и правка изображения в ImageEditor: масштаб колесом мыши, перемещение перетаскиванием,
''' поворот, отмена и повтор, рамка обрезки. При IsEditable = False только просмотр.
''' </summary>
Public Class PictureEdit_Dlg
    Inherits Dialog

    ''' <summary>
    ''' True by default, so a dialog is editable unless IsEditable is set to False.
    ''' </summary>
    Private _isEditable As Boolean = True
    Private _picture As Image

    Public Sub New()
        InitializeComponent()

        ' Tooltip texts come from the editor's own tool captions.
        tt_tools.SetToolTip(btn_undo, ed_picture.GetCaptionTool(ImageData.Enums.ToolsCaption.undo))
        tt_tools.SetToolTip(btn_redo, ed_picture.GetCaptionTool(ImageData.Enums.ToolsCaption.redo))
        tt_tools.SetToolTip(btn_crop, ed_picture.GetCaptionTool(ImageData.Enums.ToolsCaption.crop))
        tt_tools.SetToolTip(btn_rotate, ed_picture.GetCaptionTool(ImageData.Enums.ToolsCaption.rotate))
        ' Shows the starting zoom with the position at 0, 0.
        ShowStatus(Point.Empty)
    End Sub

    ''' <summary>
    ''' Изменено ли изображение; задаётся при закрытии по OK
    ''' </summary>
    Public Property ChangeData As Boolean

    Public Property IsEditable As Boolean
        Get
            Return _isEditable
        End Get
        Set(value As Boolean)
            _isEditable = value
            ' Hides every editing button and OK together, so in view mode Run_Ok cannot be reached
            ' through OK.
            btn_undo.Visible = value
            btn_redo.Visible = value
            btn_rotate.Visible = value
            btn_crop.Visible = value
            btn_ok.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Изображение для правки; после OK - результат правки
    ''' </summary>
    Public Property Picture As Image
        Get
            Return _picture
        End Get
        Set(value As Image)
            _picture = value
            ' The editor gets its own Bitmap copy, so editing never changes the caller's image.
            ' _picture keeps the original until Run_Ok replaces it. Nothing only clears the field
            ' and leaves the editor as it was.
            If value IsNot Nothing Then ed_picture.SetImage(New Bitmap(value))
        End Set
    End Property

    Private Sub ShowStatus(position As Point)
        ' P0 shows the zoom factor as a whole percentage; 1.5 shows as 150 percent.
        lbl_status.Text = $"Масштаб: {ed_picture.Zoom:P0}   X: {position.X}  Y: {position.Y}"
    End Sub

    Private Sub ed_picture_ZoomChange(sender As Object, e As EventArgs) Handles ed_picture.ZoomChange
        ' After a zoom change the shown position resets to 0, 0 until the mouse moves again.
        ShowStatus(Point.Empty)
    End Sub

    Private Sub ed_picture_MousePositionChange(sender As Object, e As PointArgument) Handles ed_picture.MousePositionChange
        ShowStatus(e.point)
    End Sub

    Private Sub ed_picture_Undo_Change(sender As Object, e As BooleanArguments) Handles ed_picture.Undo_Change
        ' Undo and Redo are enabled only while the editor reports there is a step to undo or redo.
        btn_undo.Enabled = e.value
    End Sub

    Private Sub ed_picture_Redo_Change(sender As Object, e As BooleanArguments) Handles ed_picture.Redo_Change
        btn_redo.Enabled = e.value
    End Sub

    Private Sub btn_undo_Click(sender As Object, e As EventArgs) Handles btn_undo.Click
        ed_picture.Undo()
    End Sub

    Private Sub btn_redo_Click(sender As Object, e As EventArgs) Handles btn_redo.Click
        ed_picture.Redo()
    End Sub

    Private Sub btn_rotate_Click(sender As Object, e As EventArgs) Handles btn_rotate.Click
        ed_picture.RotateImage()
    End Sub

    Private Sub btn_crop_Click(sender As Object, e As EventArgs) Handles btn_crop.Click
        ' This only selects the crop tool; the crop itself is made with the frame inside the
        ' editor.
        ed_picture.SetTool(ImageData.Enums.ToolsCaption.crop)
    End Sub

    Protected Overrides Function Run_Ok() As Boolean
        ' After OK, ChangeData takes the editor's change flag and Picture returns the editor's
        ' result, which callers read once the dialog closes.
        ChangeData = ed_picture.Change
        _picture = ed_picture.GetImage()
        Return True
    End Function
End Class
