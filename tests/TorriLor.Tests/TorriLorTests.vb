Imports System.ComponentModel
Imports System.IO
Imports EvdeFen.Toolkit
Imports LData.Log
Imports TorriLor

Public Class TorriLorTests
    ''' <summary>
    ''' Writes a 40 by 30 picture of one colour under a new unique name in the temp folder and
    ''' returns its path; the file is not removed afterwards.
    ''' </summary>
    Private Shared Function PictureFile(colour As Color) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Using picture As New Bitmap(40, 30)
            Using gr = Graphics.FromImage(picture)
                gr.Clear(colour)
            End Using
            picture.Save(path)
        End Using
        Return path
    End Function

    <Fact>
    Public Sub SaveWritesReportNewCarPictureAndDeletedImage()
        ' Each picture gets its own file; the deleted one is later found by the PictureData
        ' reference its image control holds in Tag.
        Dim kept As New PictureData With {.Path = PictureFile(Color.Green)}
        Dim deleted As New PictureData With {.Path = PictureFile(Color.Blue)}
        Dim report As New Report(1, "Toyota") With {.Images = New List(Of PictureData) From {kept, deleted}}
        Using dlg As New EditReport_Dlg(report)
            dlg.Show()
            ' The model is typed with spaces around it, and the saved caption has them trimmed.
            Find(Of RgTextBox)(dlg, "txt_model").Text = " Corolla "
            Find(Of RgNumericTextBox)(dlg, "txt_year").Text = "2015"
            Find(Of RgTextBox)(dlg, "txt_comment").Text = "Хорошая машина"
            ' A red picture replaces the car photo, so the saved file can be checked by the colour
            ' of one pixel.
            Find(Of ImageControl)(dlg, "img_auto").Picture = New Bitmap(PictureFile(Color.Red))

            Dim deletedControl = Find(Of Control)(dlg, "pn_images").Controls.OfType(Of ImageControl)().Single(Function(c) c.Tag Is deleted)
            ' Deleting asks for confirmation; answering Yes takes the image out, and the one text
            ' collected is that question.
            Dim question = AnswerDialogs(Sub() ClickOn(Find(Of Control)(deletedControl, "btn_delete")), Function(f) DialogResult.Yes)
            Assert.Equal({"Удалить изображение?"}, question)

            Dim ok = Find(Of RgButton)(dlg, "btn_ok")
            ' With model, year and comment filled, OK is enabled.
            Assert.True(ok.Enabled)
            ok.PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
        End Using

        ' The report is written only on OK, so its fields are checked after the dialog is gone.
        Assert.Equal("Corolla", report.ModelCaption)
        Assert.Equal(2015, report.Year)
        Assert.Equal("Хорошая машина", report.Comment)
        Assert.True(report.PhotoChange)
        Assert.True(report.IsChange)
        ' PicturePath now points to a file holding the new red picture, and PhotoChange marks the
        ' change.
        Using saved As New Bitmap(report.PicturePath)
            Assert.Equal(Color.Red.ToArgb(), saved.GetPixel(5, 5).ToArgb())
        End Using
        ' Only the kept image remains, and ImagesChange records the removal.
        Assert.Equal({kept}, report.Images)
        Assert.True(report.ImagesChange)
    End Sub

    <Fact>
    Public Sub SaveWritesCarPictureReplacedThroughAdd()
        Dim report As New Report(1, "Toyota") With {.ModelCaption = "Corolla", .Year = 2015, .Comment = "текст", .PicturePath = PictureFile(Color.Green)}
        Using dlg As New EditReport_Dlg(report)
            dlg.Show()
            ' The dialog's private file dialog is read so its FileName can be set before it opens.
            Dim files = CType(dlg.GetType().GetField("_ofd_images", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dlg), OpenFileDialog)
            ' The picture sits alone in its folder, so the file dialog's thumbnails are soon made.
            files.FileName = IO.Path.Combine(Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName, "car.png")
            ' A red picture is moved to that name, while the report starts with a green one.
            File.Move(PictureFile(Color.Red), files.FileName)
            ' The replace question is answered Yes; the file dialog opens the file set above once
            ' it has settled (Mono's dialog waits on its thumbnail thread when closed before that).
            AnswerDialogs(Sub() ClickOn(Find(Of Control)(Find(Of ImageControl)(dlg, "img_auto"), "btn_add")),
                Function(f)
                    ' The message box is the replace question; any other form is the file dialog,
                    ' closed by its Open button, so None is returned for it.
                    If f.GetType().Name = "MessageBoxForm" Then Return DialogResult.Yes
                    Pump()
                    f.Controls.OfType(Of Button)().First(Function(b) b.Text.Contains("Open")).PerformClick()
                    Return DialogResult.None
                End Function)
            Find(Of RgTextBox)(dlg, "txt_comment").Text = "новый снимок"
            Find(Of RgButton)(dlg, "btn_ok").PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
        End Using

        Assert.True(report.PhotoChange)
        Using saved As New Bitmap(report.PicturePath)
            Assert.Equal(Color.Red.ToArgb(), saved.GetPixel(5, 5).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub SaveRefusesEachMissingOrWrongField()
        ' Each case pairs model, year and comment with the one message its save must show: an
        ' empty model, 1969 as too old, next year as not yet made, and a comment of only spaces.
        Dim cases = {({"", "2015", "текст"}, "Не указана модель автомобиля"),
                     ({"Corolla", "1969", "текст"}, "Год выпуска уж больно старый"),
                     ({"Corolla", CStr(Now.Year + 1), "текст"}, "Год выпуска больше текущего года (его еще не выпустили)"),
                     ({"Corolla", "2015", "  "}, "Нет описания отчета. Добавьте пару слов...")}
        For Each item In cases
            ' Each case gets a fresh report, so one refused save cannot leak into the next.
            Dim report As New Report(1, "Toyota")
            Using dlg As New EditReport_Dlg(report)
                dlg.Show()
                Find(Of RgTextBox)(dlg, "txt_model").Text = item.Item1(0)
                Find(Of RgNumericTextBox)(dlg, "txt_year").Text = item.Item1(1)
                Find(Of RgTextBox)(dlg, "txt_comment").Text = item.Item1(2)
                Dim result As Object = Nothing
                ' Run_Ok is called directly so its False result can be read, and it must show
                ' exactly one message.
                Dim messages = AnswerDialogs(Sub() result = CallHidden(dlg, "Run_Ok"))
                Assert.False(CBool(result))
                Assert.Equal({item.Item2}, messages)
            End Using
            ' A refused save writes nothing back, so ModelCaption stays Nothing.
            Assert.Null(report.ModelCaption)
        Next
    End Sub

    <Fact>
    Public Sub CodeAcceptClosesOnlyOnTheExpectedCode()
        Using dlg As New CodeAccept_Dlg("4711")
            dlg.Show()
            Dim code = Find(Of RgTextBox)(dlg, "txt_code")
            Dim ok = Find(Of RgButton)(dlg, "btn_ok")
            ' OK stays off while the code box is empty.
            Assert.False(ok.Enabled)
            code.Text = "1234"
            ' A wrong code shows the mismatch message and leaves DialogResult at None, so the
            ' dialog stays open.
            Dim messages = AnswerDialogs(Sub() ok.PerformClick())
            Assert.Equal({"Введенный код не соответствует коду подтверждения"}, messages)
            Assert.Equal(DialogResult.None, dlg.DialogResult)
            ' Spaces around the right code are trimmed before the comparison.
            code.Text = " 4711 "
            ok.PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub CaptionOkStaysOffForBlankText()
        Using dlg As New Caption_Dlg()
            dlg.Show()
            Dim ok = Find(Of RgButton)(dlg, "btn_ok")
            ' Text of only spaces keeps OK off, and TextValue reads back trimmed.
            dlg.TextValue = "   "
            Assert.False(ok.Enabled)
            dlg.TextValue = " Лада "
            Assert.True(ok.Enabled)
            Assert.Equal("Лада", dlg.TextValue)
        End Using
    End Sub

    <Fact>
    Public Sub CardShowsPlaceholderForUnreadablePicture()
        ' GetTempFileName creates the file, which is then filled with text that is no image.
        Dim broken = Path.GetTempFileName()
        File.WriteAllText(broken, "not a picture")
        Dim pictures = {broken, PictureFile(Color.Red)}
        Dim centres As New List(Of Color)
        For Each picturePath In pictures
            Dim report As New Report(1, "Toyota") With {.ModelCaption = "Corolla", .Year = 2015, .Comment = "текст", .PicturePath = picturePath}
            Using bmp As New Bitmap(400, 80), gr = Graphics.FromImage(bmp)
                ' The card is drawn into a 400 by 80 rectangle at index 0, with 400 and False as
                ' the trailing arguments.
                CallHidden(report, "DrawReportItem", New DrawItemEventArgs(gr, SystemFonts.DefaultFont, New Rectangle(0, 0, 400, 80), 0, DrawItemState.None), 400, False)
                ' The thumbnail square starts three icon widths (48 px) in and is as high as the card's text area.
                centres.Add(bmp.GetPixel(48 + 35, 40))
            End Using
        Next
        ' The unreadable file must not stop the drawing, and the centre of its square is not red,
        ' while the readable red file gives red at x 48 + 35 = 83, y 40.
        Assert.NotEqual(Color.Red.ToArgb(), centres(0).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), centres(1).ToArgb())
    End Sub

    Public Class WorkDialog
        Inherits Status_Dialog
        ''' <summary>
        ''' Shared, so one run's result is still there when a later run skips the completion step.
        ''' </summary>
        Public Shared Completed As Object
        Public Overrides Sub Run_DoWork(bw As BackgroundWorker, e As DoWorkEventArgs)
            ' Progress is reported before any branch, so every run, failing or cancelled, first
            ' reports 50.
            bw.ReportProgress(50)
            ' BackgroundWorker catches the exception and hands it to the completion as Error; the
            ' test expects its message on screen and in the log.
            If CStr(e.Argument) = "fail" Then Throw New InvalidOperationException("фоновая работа упала")
            If CStr(e.Argument) = "cancel" Then
                ' Cancel marks the run cancelled and no Result is set.
                e.Cancel = True
                Return
            End If
            e.Result = "готово " & CStr(e.Argument)
        End Sub
        Public Overrides Sub Run_RunWorkerCompleted(bw_run As BackgroundWorker, e As RunWorkerCompletedEventArgs)
            ' Reading Result throws for a failed or cancelled run, so this override relies on
            ' being reached only for a finished one, as the test expects.
            Completed = e.Result
        End Sub
    End Class

    <Fact>
    Public Sub StatusDialogRunsWorkInBackgroundAndLogsFailure()
        ' The status window closes itself; only a message box is answered.
        Dim answer = Function(f As Form) If(TypeOf f Is WorkDialog, DialogResult.None, DialogResult.OK)
        Using dlg As New WorkDialog With {.Arguments = "1"}
            Assert.DoesNotContain("фоновая работа упала", AnswerDialogs(Sub() dlg.ShowDialog(), answer))
        End Using
        Assert.Equal("готово 1", WorkDialog.Completed)

        ' A cancelled run closes the window with no message and no completion step.
        Using dlg As New WorkDialog With {.Arguments = "cancel"}
            Assert.Empty(AnswerDialogs(Sub() dlg.ShowDialog(), answer))
        End Using
        ' The cancelled run left Completed at the first run's "готово 1".
        Assert.Equal("готово 1", WorkDialog.Completed)

        ' Old log files are removed so the check below sees only this failure's log.
        For Each file In Directory.GetFiles(GetLogsPath(), "*.log")
            IO.File.Delete(file)
        Next
        Using dlg As New WorkDialog With {.Arguments = "fail"}
            Assert.Contains("фоновая работа упала", AnswerDialogs(Sub() dlg.ShowDialog(), answer))
        End Using
        ' The text of every log file is joined and must contain the failure message.
        Assert.Contains("фоновая работа упала", String.Join("", Directory.GetFiles(GetLogsPath(), "*.log").Select(Function(f) File.ReadAllText(f))))
    End Sub
End Class

Public Class ProgramTests
    <Fact>
    Public Sub MainWindowAddsBrandAndReportCard()
        ' The shared main window is shown here and hidden in Finally, so a failed assertion still
        ' takes it off the screen.
        Dim main = MainWindow
        Try
            main.Show()
            Dim tools = Find(Of ToolStrip)(main, "ts_main")
            ' The brand dialog is filled through TextValue and closed with its OK button; the
            ' single collected text is "Новая марка".
            Dim answers = AnswerDialogs(Sub() tools.Items("btn_addBrand").PerformClick(),
                Function(f)
                    CType(f, Caption_Dlg).TextValue = "Toyota"
                    Find(Of RgButton)(f, "btn_ok").PerformClick()
                    Return DialogResult.None
                End Function)
            Assert.Equal({"Новая марка"}, answers)

            ' The report dialog is filled as a user would fill it and closed with OK, so the new
            ' report goes to the selected brand.
            AnswerDialogs(Sub() tools.Items("btn_addReport").PerformClick(),
                Function(f)
                    Find(Of RgTextBox)(f, "txt_model").Text = "Corolla"
                    Find(Of RgNumericTextBox)(f, "txt_year").Text = "2015"
                    Find(Of RgTextBox)(f, "txt_comment").Text = "Хорошая машина"
                    Find(Of RgButton)(f, "btn_ok").PerformClick()
                    Return DialogResult.None
                End Function)

            Dim brands = Find(Of ListBox)(main, "lst_brands")
            ' The new brand stays selected and shows its one report in brackets.
            Assert.Equal("Toyota (1)", brands.GetItemText(brands.SelectedItem))
            Dim reports = Find(Of ListBox)(main, "lst_reports")
            Dim report = DirectCast(reports.Items.Cast(Of Object)().Single(), Report)
            Assert.Equal("Corolla", report.ModelCaption)
            Assert.Equal("Toyota", report.BrandCaption)

            ' The card is drawn in the list: its face is in the selection colour.
            Pump()
            Dim rect = reports.GetItemRectangle(0)
            Assert.Equal(RgManager.GetBaseSelectedColor().ToArgb(), ScreenColour(reports.PointToScreen(New Point(rect.X + 20, rect.Y + 5))))
        Finally
            main.Hide()
        End Try
    End Sub

    <Fact>
    Public Sub PictureEditorZoomsRotatesUndoesAndHandsPictureBack()
        Using dlg As New PictureEdit_Dlg With {.IsEditable = True, .Picture = New Bitmap(40, 20)}
            dlg.Show()
            Dim image = Find(Of Control)(dlg, "pn_image")
            ' Ten wheel notches of delta 120 bring Zoom to 2.0, shown as 200 in the status label.
            For i = 1 To 10
                CallHidden(image, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 120))
            Next
            Assert.Equal(2.0, Find(Of ImageData.ImageEditor)(dlg, "ed_picture").Zoom)
            Assert.StartsWith("Масштаб: 200", Find(Of Control)(dlg, "lbl_status").Text)

            Dim undo = Find(Of Control)(dlg, "btn_undo"), redo = Find(Of Control)(dlg, "btn_redo")
            ' Undo starts off; a rotation enables it, undoing enables redo, and redo puts the
            ' rotation back.
            Assert.False(undo.Enabled)
            ClickOn(Find(Of Control)(dlg, "btn_rotate"))
            Assert.True(undo.Enabled)
            ClickOn(undo)
            Assert.True(redo.Enabled)
            ClickOn(redo)
            Find(Of RgButton)(dlg, "btn_ok").PerformClick()

            ' After OK ChangeData is set and the 40 by 20 picture comes back rotated to 20 by 40.
            Assert.True(dlg.ChangeData)
            Assert.Equal(New Size(20, 40), dlg.Picture.Size)
        End Using
    End Sub
End Class

Public Class DataRulesTests
    Public Class CountingTool
        Inherits ToolControl
        ''' <summary>
        ''' Raises a status with caption and percent, marks the data changed and stops the status,
        ''' in that order.
        ''' </summary>
        Public Sub Work()
            OnStatusChange("Загрузка", 40)
            ChangeData = True
            OnStatusStop()
        End Sub
    End Class

    <Fact>
    Public Sub ToolControlReportsToItsHost()
        Dim seen As New List(Of String)
        Using tool As New CountingTool()
            AddHandler tool.StatusChange, Sub(s, e) seen.Add($"{e.caption} {e.percent}")
            AddHandler tool.DataChange, Sub() seen.Add("data " & tool.ChangeData)
            AddHandler tool.StatusStop, Sub() seen.Add("stop")
            tool.Work()
        End Using
        ' DataChange fires between the status and the stop, with the new ChangeData already
        ' readable.
        Assert.Equal({"Загрузка 40", "data True", "stop"}, seen)
    End Sub

    <Fact>
    Public Sub DataClassesHoldTheirRules()
        Dim report As New Report()
        ' The message is stored, but GetErrorMessage returns "" until StateRun is error.
        report.SetErrorMessage("сбой")
        Assert.Equal("", report.GetErrorMessage())
        report.StateRun = TorriLor.Enums.RunState.error
        Assert.Equal("сбой", report.GetErrorMessage())

        Dim brand As New Brand("Лада")
        brand.ReportList.Add(report)
        ' Count follows ReportList: setting 10 is ignored, the one report gives 1, and a new brand
        ' gives 0.
        brand.Count = 10
        Assert.Equal(1, brand.Count)
        Assert.Equal(0, New Brand().Count)

        ' A token of only spaces makes the user data empty; a real token does not.
        Assert.True(CBool(CallHidden(New TorriLor.Settings.UserData(1, "user", "  ", "a@b", 1, False, False), "IsEmpty")))
        Assert.False(CBool(CallHidden(New TorriLor.Settings.UserData(1, "user", "token", "a@b", 1, False, False), "IsEmpty")))
        ' Server, database, login and password given in that order fill Server, database, User id
        ' and password in the string.
        Assert.Equal("Server=srv;User id=op;password=pw;database=log", CallHidden(New TorriLor.DataBases.ConnectData("srv", "log", "op", "pw"), "ConnectedString"))
    End Sub
End Class
