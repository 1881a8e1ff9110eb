<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CodeAccept_Dlg
    Inherits Dialog

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txt_code = New EvdeFen.Toolkit.RgTextBox()
        Me.pn_controls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pn_controls
        '
        Me.pn_controls.Controls.Add(Me.GroupBox1)
        Me.pn_controls.Padding = New System.Windows.Forms.Padding(40)
        Me.pn_controls.Size = New System.Drawing.Size(384, 130)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txt_code)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.ForeColor = System.Drawing.Color.Silver
        Me.GroupBox1.Location = New System.Drawing.Point(40, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(10, 3, 10, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(304, 52)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Код подтверждения"
        '
        'txt_code
        '
        Me.txt_code.BorderColor = System.Drawing.Color.Gray
        Me.txt_code.Dock = System.Windows.Forms.DockStyle.Top
        Me.txt_code.Location = New System.Drawing.Point(10, 19)
        Me.txt_code.MaxLength = 50
        Me.txt_code.Name = "txt_code"
        Me.txt_code.Placeholder = "Введите код подтверждения из email"
        Me.txt_code.Size = New System.Drawing.Size(284, 23)
        Me.txt_code.TabIndex = 0
        Me.txt_code.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CodeAccept_Dlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 173)
        Me.Name = "CodeAccept_Dlg"
        Me.Text = "Подтверждение авторизации пользователя"
        Me.pn_controls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txt_code As EvdeFen.Toolkit.RgTextBox
End Class
