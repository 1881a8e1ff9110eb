Namespace Toolkit
Partial Class AutoComplitTextBox
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents txt As RgTextBox
    Friend WithEvents pnl As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel

    Private Sub InitializeComponent()
        TableLayoutPanel1 = New TableLayoutPanel()
        txt = New RgTextBox()
        pnl = New Panel()
        TableLayoutPanel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.ColumnCount = 2
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 24F))
        TableLayoutPanel1.Controls.Add(txt, 0, 1)
        TableLayoutPanel1.Controls.Add(pnl, 1, 0)
        TableLayoutPanel1.Dock = DockStyle.Fill
        TableLayoutPanel1.Location = New Point(1, 1)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 3
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle())
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.Size = New Size(153, 18)
        TableLayoutPanel1.TabIndex = 0
        ' 
        ' txt
        ' 
        txt.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        txt.BorderColor = Color.Gray
        txt.BorderStyle = BorderStyle.None
        txt.Location = New Point(2, 1)
        txt.Margin = New Padding(2, 0, 0, 0)
        txt.Name = "txt"
        txt.Placeholder = Nothing
        txt.Size = New Size(127, 16)
        txt.TabIndex = 0
        ' 
        ' pnl
        ' 
        pnl.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        pnl.Location = New Point(130, 1)
        pnl.Margin = New Padding(1)
        pnl.Name = "pnl"
        TableLayoutPanel1.SetRowSpan(pnl, 3)
        pnl.Size = New Size(22, 16)
        pnl.TabIndex = 1
        ' 
        ' AutoComplitTextBox
        ' 
        BackColor = SystemColors.Window
        Controls.Add(TableLayoutPanel1)
        Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(204))
        Name = "AutoComplitTextBox"
        Padding = New Padding(1)
        Size = New Size(155, 20)
        TableLayoutPanel1.ResumeLayout(False)
        TableLayoutPanel1.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class
End Namespace
