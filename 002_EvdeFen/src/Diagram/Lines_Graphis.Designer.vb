Namespace Diagram
Partial Public Class Lines_Graphis
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents pn_box As Panel

    Private Sub InitializeComponent()
        pn_box = New Panel()
        SuspendLayout()
        ' 
        ' pn_box
        ' 
        pn_box.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(192))
        pn_box.Location = New Point(0, 0)
        pn_box.Name = "pn_box"
        pn_box.Size = New Size(200, 100)
        pn_box.TabIndex = 0
        ' 
        ' Lines_Graphis
        ' 
        AutoScroll = True
        Controls.Add(pn_box)
        DoubleBuffered = True
        Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(204))
        Name = "Lines_Graphis"
        Size = New Size(416, 182)
        ResumeLayout(False)
    End Sub

End Class
End Namespace
