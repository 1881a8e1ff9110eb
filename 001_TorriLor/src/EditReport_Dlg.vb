' Edits an existing Report in a dialog. The constructor fills the text boxes, the main picture
' control img_auto, and one ImageControl per report image in pn_images, tagging each control with
' its PictureData. The add, edit and delete handlers change only controls and PictureData flags
' until Run_Ok. Run_Ok validates the model, year and comment, then writes picture changes to files
' and to mReport's collections. ValidateOk re-evaluates the save button after edits, and
' EditFormClosing carries the edit dialog's last position and size over to the next time it opens.
Imports System.Text.RegularExpressions
Imports System.Windows
Imports EvdeFen
Imports EvdeFen.Toolkit
Imports TorriLor.DrawFunctions

Public Class EditReport_Dlg
    Inherits Dialog

    ''' <summary>
    ''' Объект отчета, который заполнится в этой форме
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly mReport As Report

    ''' <summary>
    ''' Last location and size of the picture edit dialog, filled by EditFormClosing; both start
    ''' empty, so the first edit dialog keeps its default placement.
    ''' </summary>
    Private locationEditForm As New Drawing.Point
    Private sizeEditForm As New Drawing.Size

    Public Sub New(report As Report)
        mReport = report

        InitializeComponent()

        txt_brand.Text = report.BrandCaption
        txt_model.Text = report.ModelCaption
        txt_year.Text = report.Year

        ' With no PicturePath, img_auto stays empty, and Run_Ok will treat any picture added later
        ' as a new one.
        If report.PicturePath IsNot Nothing Then
            With img_auto
                .Picture = GetImageFromFile(report.PicturePath)
                .ButtonDeleteShow = True
                .ButtonEditShow = True
                .ButtonViewShow = False
            End With
        End If

        ' Count is coerced to Boolean here, so an empty list skips the loop just like Nothing.
        If report.Images IsNot Nothing AndAlso report.Images.Count Then
            ' cnt becomes PositionId, the control's index into report.Images, which the edit
            ' handler uses to find the matching PictureData.
            Dim cnt As Integer = 0
            For Each mData In report.Images
                Dim img As New ImageControl With {
                    .PositionId = cnt,
                    .ButtonPanelShow = True,
                    .ButtonDeleteShow = True,
                    .ButtonViewShow = False,
                    .ButtonEditShow = True,
                    .Picture = GetImageFromFile(mData.Path),
                    .Dock = System.Windows.Forms.DockStyle.Top,
                    .Height = 88
                }
                cnt += 1
                ' Existing images share img_auto's edit handler, which works from sender rather
                ' than from img_auto itself.
                AddHandler img.ButtonDeleteClick, AddressOf Me.DeleteReportImage
                AddHandler img.ButtonEditClick, AddressOf Me.img_auto_ButtonEditClick
                ' A PictureData tag marks the control as an existing image, so deleting it only
                ' flags IsDelete and Run_Ok can rewrite it when changed.
                img.Tag = mData
                Me.pn_images.Controls.Add(img)
            Next
        End If
        ' A Nothing comment becomes one empty line; a break such as "\n\n" matches as a single
        ' separator, so that blank line is dropped.
        txt_comment.Lines = Regex.Split(If(report.Comment, ""), "[\n\r]{1,2}")

        btn_ok.Text = "Сохранить"
        ' Set after the text boxes are filled, so it overrides any enabling done by TextChanged
        ' while loading.
        btn_ok.Enabled = False
    End Sub

    Private Sub img_auto_ButtonAddClick(sender As Object, e As EventArgs) Handles img_auto.ButtonAddClick
        If img_auto.Picture IsNot Nothing Then
            ' Asks only when a picture already exists; No keeps the current one.
            Dim rslt = MsgBox($"Текущее изображение будет изменено!{vbCrLf}Заменить изображение?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If rslt = MsgBoxResult.No Then Exit Sub
        End If

        Dim res = ofd_images.ShowDialog(Me)
        If res <> DialogResult.OK Then Exit Sub

        Try
            With img_auto
                .Picture = GetImageFromFile(ofd_images.FileName)
                ' ChangeData tells Run_Ok to overwrite the existing file at PicturePath instead of
                ' leaving it.
                .ChangeData = True
                .ButtonDeleteShow = True
                .ButtonEditShow = True
                .ButtonViewShow = False
            End With

            ValidateOk()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub img_auto_ButtonEditClick(sender As Object, e As EventArgs) Handles img_auto.ButtonEditClick
        Dim mControl = CType(sender, ImageControl)

        ' The handler is driven by sender, so it serves img_auto and every report image control
        ' alike.
        Dim editform As New PictureEdit_Dlg With {.IsEditable = True, .Picture = mControl.Picture}

        'Явно зададим позицию и размеры формы
        If Not locationEditForm.IsEmpty AndAlso Not sizeEditForm.IsEmpty Then
            editform.StartPosition = FormStartPosition.Manual
            editform.Location = locationEditForm
            editform.Size = sizeEditForm
        End If

        ' EditFormClosing stores the dialog's bounds when it closes, so the next edit opens at the
        ' same place and size.
        AddHandler editform.FormClosing, AddressOf Me.EditFormClosing
        editform.ShowDialog(Me)

        If editform.ChangeData = True Then
            mControl.Picture = editform.Picture
            mControl.ChangeData = True
            ' Only controls with a non-negative PositionId are mapped to a PictureData; the edited
            ' picture is kept as a temp image and flagged, so Run_Ok writes it over the file at
            ' mPic.Path. Positions stay valid because deleted entries remain in the list until
            ' Run_Ok.
            If mControl.PositionId > -1 Then
                Dim mPic = mReport.Images.Item(mControl.PositionId)
                mPic.SetTempImage(mControl.Picture)
                mPic.IsChange = True
            End If
            ValidateOk()
        End If
        editform.Dispose()
    End Sub

    Private Sub img_auto_ButtonDeleteClick(sender As Object, e As EventArgs) Handles img_auto.ButtonDeleteClick
        ' With no picture there is nothing to delete and the click is ignored.
        If img_auto.Picture IsNot Nothing Then
            Dim rslt = MsgBox($"Удалить изображение?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If rslt <> MsgBoxResult.Yes Then Exit Sub

            ' The buttons are hidden because nothing is left to act on; at save time Run_Ok sees
            ' an empty picture with a PicturePath and deletes that file.
            With img_auto
                .Picture = Nothing
                .ButtonDeleteShow = False
                .ButtonEditShow = False
                .ButtonViewShow = False
            End With
            ValidateOk()
        End If
    End Sub

    Private Sub img_report_ButtonAddClick(sender As Object, e As EventArgs) Handles img_report.ButtonAddClick
        Dim res = ofd_images.ShowDialog(Me)
        If res <> DialogResult.OK Then Exit Sub

        Try
            ' No Tag is set, so Run_Ok treats this control as a new image and stores its picture
            ' in a new location.
            Dim img As New ImageControl With {
                    .ButtonPanelShow = True,
                    .ButtonDeleteShow = True,
                    .ButtonViewShow = False,
                    .ButtonEditShow = True,
                    .Picture = GetImageFromFile(ofd_images.FileName),
                    .Dock = System.Windows.Forms.DockStyle.Top,
                    .Height = 88
                }
            AddHandler img.ButtonDeleteClick, AddressOf Me.DeleteReportImage
            AddHandler img.ButtonEditClick, AddressOf Me.img_auto_ButtonEditClick
            Me.pn_images.Controls.Add(img)

            ValidateOk()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub DeleteReportImage(sender As Object, e As EventArgs)
        Dim mControl = CType(sender, ImageControl)
        If mControl.Tag Is Nothing Then
            'Это только что добавленный объект. Спросим надо ли его удалять и сразу же удаляем объект
            Dim rslt = MsgBox($"Удалить изображение?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If rslt <> MsgBoxResult.Yes Then Exit Sub
            ' A newly added image has nothing stored yet, so removing the control is all that is
            ' needed.
            pn_images.Controls.Remove(mControl)

        ElseIf TypeOf mControl.Tag Is Integer Then
            'Это режим просмотра. Ничего не делаем

        ElseIf TypeOf mControl.Tag Is PictureData Then
            'Это просмотр изображения существующего отчета. Создадим сообщение о том, что изображение будет удалено при записи
            Dim rslt = MsgBox($"Удалить изображение?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If rslt <> MsgBoxResult.Yes Then Return

            Dim pd = DirectCast(mControl.Tag, PictureData)
            ' The PictureData stays in mReport.Images until Run_Ok removes flagged entries, which
            ' keeps the other controls' PositionId indexes correct.
            pd.IsDelete = True
            pn_images.Controls.Remove(mControl)
            ' Enabled directly instead of through ValidateOk, since a deletion alone is a change
            ' to save.
            btn_ok.Enabled = True
        End If
    End Sub

    Private Sub EditFormClosing(sender As Object, e As FormClosingEventArgs)
        Dim editform As Form = DirectCast(sender, Form)
        locationEditForm = editform.Location
        sizeEditForm = editform.Size
    End Sub

    Private Sub ValidateOk()
        ' Each character count is coerced to Boolean, so all three trimmed fields must be
        ' nonempty; the brand is not checked, and the year's format is checked only in Run_Ok.
        btn_ok.Enabled = txt_model.Text.Trim.Count AndAlso txt_year.Text.Trim.Count AndAlso txt_comment.Text.Trim.Count
    End Sub

    Private Sub txt__TextChanged(sender As Object, e As EventArgs) Handles txt_model.TextChanged, txt_year.TextChanged, txt_comment.TextChanged
        ValidateOk()
    End Sub

    ''' <summary>
    ''' Returns False after showing the message for any validation or file error. The model, year
    ''' and comment are assigned before the picture work, so a later failure leaves them already set
    ''' on mReport.
    ''' </summary>
    Protected Overrides Function Run_Ok() As Boolean
        Try
            Dim model = txt_model.Text.Trim
            If model.Count = 0 Then Throw New ArgumentException("Не указана модель автомобиля")

            Dim year As Integer
            ' The year must parse and fall between 1970 and the current year inclusive, e.g.
            ' "2015" passes and "1969" fails.
            If Not Integer.TryParse(txt_year.Text, year) Then Throw New ArgumentException("Не удалось разобрать год автомобиля")
            If year < 1970 Then Throw New ArgumentException("Год выпуска уж больно старый")
            If year > Now.Year Then Throw New ArgumentException("Год выпуска больше текущего года (его еще не выпустили)")

            Dim comment = txt_comment.Text.Trim
            If comment.Count = 0 Then Throw New ArgumentException("Нет описания отчета. Добавьте пару слов...")

            mReport.ModelCaption = model
            mReport.Year = year
            mReport.Comment = comment

            'проверим изображение авто
            If img_auto.Picture Is Nothing AndAlso mReport.PicturePath IsNot Nothing Then
                'изображение удалили. Удаляем изображение
                If mReport.PicturePath IsNot Nothing Then IO.File.Delete(mReport.PicturePath)
                ' Branch choice depends on whether img_auto has a picture, whether the report has
                ' a PicturePath, and ChangeData; e.g. picture removed with a path present leads
                ' here and deletes the file.
                mReport.PicturePath = Nothing
                mReport.PhotoChange = True

            ElseIf img_auto.Picture IsNot Nothing AndAlso mReport.PicturePath IsNot Nothing AndAlso img_auto.ChangeData Then
                'изменили изображение
                PictureHelper.WriteToFile(img_auto.Picture, mReport.PicturePath)
                mReport.PhotoChange = True

            ElseIf img_auto.Picture IsNot Nothing AndAlso mReport.PicturePath Is Nothing Then
                'добавление изображения.
                mReport.PictureId = 0
                ' WriteToData stores the picture and returns its path, which becomes the report's
                ' PicturePath; PictureId is reset to 0 first.
                mReport.PicturePath = PictureHelper.WriteToData(img_auto.Picture)
                mReport.PhotoChange = True

            ElseIf img_auto.Picture Is Nothing AndAlso mReport.PicturePath Is Nothing Then
                'изображения небыло и нет. Ничего не меняем

            End If

            'проверим изображения самого отчета
            'Нумерация изображений с 0, если 0-е изображение добавлено или удалено, то это 
            'нужно вычислять по количеству изображений
            If mReport.Images Is Nothing Then mReport.Images = New List(Of PictureData)
            'удаляем из коллекции объекты, которые были удалены
            For i = mReport.Images.Count - 1 To 0 Step -1
                ' Walking backwards lets RemoveAt run without shifting the indexes still to be
                ' visited.
                If mReport.Images(i).IsDelete Then
                    mReport.Images.RemoveAt(i)
                    'Признак изменения коллекция изображений
                    mReport.ImagesChange = True
                    mReport.IsChange = True
                ElseIf mReport.Images(i).IsChange Then
                    mReport.IsChange = True
                End If
            Next
            'Проверяем добавились ли изменения в конец коллекции
            If mReport.Images.Count <> pn_images.Controls.Count - 1 Then mReport.ImagesChange = True

            'добавляем новые изображения (новыми считаем те, которые вбиты в контрол добавления изображений)
            For Each ctrl As ImageControl In pn_images.Controls
                ' Integer tags are skipped, Nothing tags are stored as new images appended after
                ' the surviving entries, and PictureData tags are rewritten only when changed.
                If TypeOf ctrl.Tag Is Integer Then
                    'У просмотриваемых изображений Tag-это целое число
                ElseIf ctrl.Tag Is Nothing Then
                    'У вновь добавленного изображения тоже ничего
                    Dim path = PictureHelper.WriteToData(ctrl.Picture)
                    If mReport.Images Is Nothing Then mReport.Images = New List(Of PictureData)
                    mReport.Images.Add(New PictureData With {.Path = path})
                    mReport.ImagesChange = True

                ElseIf TypeOf ctrl.Tag Is PictureData Then
                    'у изменяемых изображений - это объект фотографии отчета
                    Dim mPic = DirectCast(ctrl.Tag, PictureData)
                    If mPic.IsChange Then 'есть изменение
                        ' Only a flagged image that holds a temp image is written back over its
                        ' existing file at mPic.Path.
                        If mPic.GetTempImage IsNot Nothing Then 'есть временная картинка - тоже изменение на существующую
                            'Изменили существующую фоторгафию - перезапишем ее
                            PictureHelper.WriteToFile(mPic.GetTempImage, mPic.Path)
                            mReport.ImagesChange = True
                        End If
                    End If
                End If
            Next
            ' IsChange is set whenever validation and file work succeed, even if nothing was
            ' edited.
            mReport.IsChange = True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try

        Return True
    End Function
End Class
