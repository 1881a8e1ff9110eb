Namespace Toolkit
Partial Class RGNumericDownUpEx
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents pn_button As Panel
    Friend WithEvents txt_data As RgNumericTextBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    'NOTE: The following procedure is required by the Windows Form Designer
    Private Sub InitializeComponent()
        TableLayoutPanel1 = New TableLayoutPanel()
        pn_button = New Panel()
        txt_data = New RgNumericTextBox()
        TableLayoutPanel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.ColumnCount = 2
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle())
        TableLayoutPanel1.Controls.Add(pn_button, 1, 0)
        TableLayoutPanel1.Controls.Add(txt_data, 0, 1)
        TableLayoutPanel1.Dock = DockStyle.Fill
        TableLayoutPanel1.Location = New Point(0, 0)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 3
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle())
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.Size = New Size(102, 19)
        TableLayoutPanel1.TabIndex = 0
        ' 
        ' pn_button
        ' 
        pn_button.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        pn_button.Location = New Point(82, 0)
        pn_button.Margin = New Padding(0)
        pn_button.Name = "pn_button"
        TableLayoutPanel1.SetRowSpan(pn_button, 3)
        pn_button.Size = New Size(20, 19)
        pn_button.TabIndex = 0
        ' 
        ' txt_data
        ' 
        txt_data.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        txt_data.BorderColor = Color.Gray
        txt_data.BorderStyle = BorderStyle.None
        txt_data.DecimalPlaces = 0
        txt_data.Location = New Point(5, 2)
        txt_data.Margin = New Padding(5, 2, 5, 0)
        txt_data.Name = "txt_data"
        txt_data.Placeholder = Nothing
        txt_data.Size = New Size(72, 16)
        txt_data.TabIndex = 1
        txt_data.Text = "0"
        txt_data.TextAlign = HorizontalAlignment.Center
        ' 
        ' RGNumericDownUpEx
        ' 
        BackColor = Color.White
        BorderStyle = BorderStyle.FixedSingle
        Controls.Add(TableLayoutPanel1)
        DoubleBuffered = True
        Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(204))
        Name = "RGNumericDownUpEx"
        Size = New Size(102, 19)
        TableLayoutPanel1.ResumeLayout(False)
        TableLayoutPanel1.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class
End Namespace
