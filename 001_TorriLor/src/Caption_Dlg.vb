Public Class Caption_Dlg
    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        btn_ok.Enabled = False
    End Sub
    Property Caption As String
        Set(value As String)
            lbl_caption.Text = value
        End Set
        Get
            Return lbl_caption.Text
        End Get
    End Property
    Property TextValue As String
        Set(value As String)
            txt_value.Text = value
        End Set
        Get
            Return txt_value.Text.Trim
        End Get
    End Property

    Private Sub txt_value_TextChanged(sender As Object, e As EventArgs) Handles txt_value.TextChanged
        btn_ok.Enabled = TextValue.Count <> 0
    End Sub
End Class
