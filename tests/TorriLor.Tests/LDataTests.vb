Imports System.IO
Imports EvdeFen
Imports LData
Imports LData.Log

Public Class LDataTests
    ''' <summary>
    ''' Each test first deletes every log, so the counts and the report hold only what that test
    ''' wrote.
    ''' </summary>
    Private Shared Sub ClearLogs()
        For Each file In Directory.GetFiles(GetLogsPath(), "*.log")
            IO.File.Delete(file)
        Next
    End Sub

    ''' <summary>
    ''' Shows the send-logs control filling the form; one DoEvents runs the messages queued by Show
    ''' before the test reads the control's labels.
    ''' </summary>
    Private Shared Function ShowControl(form As Form) As SendLogs_Control
        Dim control As New SendLogs_Control With {.Dock = DockStyle.Fill}
        form.Controls.Add(control)
        form.Show()
        Application.DoEvents()
        Return control
    End Function

    <Fact>
    Public Sub LogWriteAndLogComponentLandInTheLogFolder()
        ClearLogs()
        LogWrite(New InvalidOperationException("фоновая ошибка"))
        LogComponent.Write(New ArgumentException("ошибка дерева"), New Button())
        ' All log files are read together, so the checks do not depend on which file each write
        ' went to.
        Dim text = String.Join("", Directory.GetFiles(GetLogsPath(), "*.log").Select(Function(f) File.ReadAllText(f)))
        Assert.Contains("фоновая ошибка", text)
        Assert.Contains("ошибка дерева", text)
        ' The component's full type name is expected in the log next to its error.
        Assert.Contains("System.Windows.Forms.Button", text)
    End Sub

    <Fact>
    Public Sub SendingLogsStoresTheReportAndEmptiesTheLogFolder()
        ClearLogs()
        LogWrite(New InvalidOperationException("сбой для отчёта"))
        ' A fresh folder for each run means the single file read at the end is this test's report.
        Dim folder = Path.Combine(Path.GetTempPath(), "reports-" & Guid.NewGuid().ToString("N"))
        Dim service = ErrorReportService.Program.Start(folder, ErrorReportService.Program.DEFAULT_ADDRESS)
        Try
            Using form As New Form With {.Size = New Size(500, 300)}
                Dim control = ShowControl(form)
                ' One error was logged above, so the count label reads 1.
                Assert.Equal("1", control.Controls.Find("lbl_count", True).Single().Text)
                control.Controls.Find("txt_desc", True).Single().Text = "Не сохраняется отчёт"
                ' AnswerDialogs closes each message box with OK and returns its text; a successful
                ' send shows exactly the one message checked next.
                Dim messages = AnswerDialogs(Sub() CType(control.Controls.Find("btn_send", True).Single(), Button).PerformClick())
                Assert.Equal({"Отчёт удачно отправлен"}, messages)
                Assert.Equal("0", control.Controls.Find("lbl_count", True).Single().Text)
            End Using
        Finally
            ' The service is stopped in Finally, so the port is freed even when an assertion
            ' fails; its serving thread returns once the listener stops.
            service.Stop()
        End Try
        ' A successful send empties the log folder, and the stored report holds the description,
        ' the logged error and a JSON Version property.
        Assert.Empty(Directory.GetFiles(GetLogsPath(), "*.log"))
        Dim report = File.ReadAllText(Directory.GetFiles(folder).Single())
        Assert.Contains("Не сохраняется отчёт", report)
        Assert.Contains("сбой для отчёта", report)
        Assert.Contains("""Version""", report)
    End Sub

    <Fact>
    Public Sub ServiceDownRaisesAndLogsStay()
        ClearLogs()
        LogWrite(New InvalidOperationException("сбой без службы"))
        Dim item As New ErrorItem With {.Version = "1.0", .Description = "x"}
        item.SetData(GetLogsPath())
        ' No service listens here, so sending the report is expected to raise a WebException.
        Assert.ThrowsAny(Of Net.WebException)(Function() New LData.License.Manager(Nothing, False, True).SendErrorReport(item))

        Using form As New Form With {.Size = New Size(500, 300)}
            Dim control = ShowControl(form)
            Dim messages = AnswerDialogs(Sub() CType(control.Controls.Find("btn_send", True).Single(), Button).PerformClick())
            ' The failed send still shows exactly one message, and the log file is kept.
            Assert.Single(messages)
        End Using
        Assert.Single(Directory.GetFiles(GetLogsPath(), "*.log"))
    End Sub
End Class
