' User control that shows how many .log files are in the log folder and sends them as an error
' report. The folder path is read once in the constructor and shared by the open-folder and send
' handlers. After a successful send, the log files are deleted and the count and description are
' reset.
Imports System.IO
Imports LData.Log

Public Class SendLogs_Control

    Private ReadOnly path As String

    Public Sub New()

        InitializeComponent()
        path = GetLogsPath()

        ' Counts the *.log files, the ones that sending deletes.
        lbl_count.Text = Directory.GetFiles(path, "*.log").Length
        lbl_version.Text = My.Application.Info.Version.ToString

    End Sub
    Public Property RG_Style As EvdeFen.Enums.Style
        Get
            Return RgPanel1.Style
        End Get
        Set(value As EvdeFen.Enums.Style)
            RgPanel1.Style = value
        End Set
    End Property

    Private Sub btn_toDirectory_Click(sender As Object, e As EventArgs) Handles btn_toDirectory.Click

        Process.Start(path)

    End Sub

    Private Sub btn_send_Click(sender As Object, e As EventArgs) Handles btn_send.Click

        Try
            Dim item As New ErrorItem With {.Version = lbl_version.Text, .Description = txt_desc.Text.Trim}
            item.SetData(path)

            Dim manager As New LData.License.Manager(Nothing, False, True)
            ' Logs are deleted only when the report call returns True. A False result leaves the
            ' files, count and description unchanged and shows no message.
            If manager.SendErrorReport(item) Then

                For Each file In Directory.GetFiles(path, "*.log")
                    My.Computer.FileSystem.DeleteFile(file)
                Next
                lbl_count.Text = 0
                txt_desc.Clear()
                MsgBox("Отчёт удачно отправлен", MsgBoxStyle.Information)

            End If
        Catch ex As Exception
            ' An exception during gathering, sending or deleting is shown to the user, and any
            ' files not yet deleted stay in place.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
End Class
