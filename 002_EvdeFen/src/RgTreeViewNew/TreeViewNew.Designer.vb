Namespace RgTreeViewNew
Partial Class TreeViewNew
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Friend WithEvents txt_label As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.txt_label = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txt_label
        '
        Me.txt_label.AcceptsReturn = True
        Me.txt_label.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_label.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_label.Location = New System.Drawing.Point(14, 33)
        Me.txt_label.Name = "txt_label"
        Me.txt_label.Size = New System.Drawing.Size(100, 16)
        Me.txt_label.TabIndex = 0
        Me.txt_label.Visible = False
        Me.txt_label.WordWrap = False
        Me.Controls.Add(Me.txt_label)
        '
        'TreeViewNew
        '
        Me.Name = "TreeViewNew"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
