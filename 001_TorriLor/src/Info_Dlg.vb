''' <summary>
''' Hides its OK button once built, and opens a support forum page when the link is clicked.
''' </summary>
Public Class Info_dlg
    Sub New()
        InitializeComponent()
        btn_ok.Visible = False
    End Sub

    Private Sub linkToSite_Click(sender As Object, e As EventArgs) Handles linkToSite.Click
        Process.Start("http://support.example/?page=forum&themeid=8")
    End Sub
End Class
