<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendLogs_Control
    Inherits System.Windows.Forms.UserControl

    'UserControl переопределяет метод Dispose для очистки списка компонентов.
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
        Me.RgPanel1 = New EvdeFen.Toolkit.RgPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.RgLabel1 = New EvdeFen.Toolkit.RgLabel()
        Me.lbl_count = New EvdeFen.Toolkit.RgLabel()
        Me.btn_toDirectory = New EvdeFen.Toolkit.RgButton()
        Me.btn_send = New EvdeFen.Toolkit.RgButton()
        Me.RgLabel3 = New EvdeFen.Toolkit.RgLabel()
        Me.lbl_version = New EvdeFen.Toolkit.RgLabel()
        Me.txt_desc = New EvdeFen.Toolkit.RgTextBox()
        Me.RgPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RgPanel1
        '
        Me.RgPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.RgPanel1.BackColorRg = System.Drawing.Color.Empty
        Me.RgPanel1.BorderColorRg = System.Drawing.Color.Empty
        Me.RgPanel1.BorderWidthRg = 0
        Me.RgPanel1.Controls.Add(Me.TableLayoutPanel1)
        Me.RgPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgPanel1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.RgPanel1.ForeColorRg = System.Drawing.Color.Empty
        Me.RgPanel1.Location = New System.Drawing.Point(0, 0)
        Me.RgPanel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RgPanel1.Name = "RgPanel1"
        Me.RgPanel1.Size = New System.Drawing.Size(545, 228)
        Me.RgPanel1.Style = EvdeFen.Enums.Style.Win10_Dark
        Me.RgPanel1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.GroupBox1, 3)
        Me.GroupBox1.Controls.Add(Me.txt_desc)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.GroupBox1.Location = New System.Drawing.Point(4, 55)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(537, 134)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Добавить комментарий для разработчика"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 79.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.RgLabel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lbl_count, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btn_toDirectory, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btn_send, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.RgLabel3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lbl_version, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(545, 228)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'RgLabel1
        '
        Me.RgLabel1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RgLabel1.AutoSize = True
        Me.RgLabel1.BorderColor = System.Drawing.Color.Gray
        Me.RgLabel1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.RgLabel1.Location = New System.Drawing.Point(4, 10)
        Me.RgLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RgLabel1.Name = "RgLabel1"
        Me.RgLabel1.Size = New System.Drawing.Size(113, 13)
        Me.RgLabel1.TabIndex = 0
        Me.RgLabel1.Text = "Количество файлов:"
        '
        'lbl_count
        '
        Me.lbl_count.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbl_count.BorderColor = System.Drawing.Color.Gray
        Me.lbl_count.Location = New System.Drawing.Point(125, 9)
        Me.lbl_count.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_count.Name = "lbl_count"
        Me.lbl_count.Size = New System.Drawing.Size(62, 15)
        Me.lbl_count.TabIndex = 0
        Me.lbl_count.Text = "RgLabel1"
        '
        'btn_toDirectory
        '
        Me.btn_toDirectory.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btn_toDirectory.Location = New System.Drawing.Point(204, 3)
        Me.btn_toDirectory.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btn_toDirectory.Name = "btn_toDirectory"
        Me.btn_toDirectory.Size = New System.Drawing.Size(168, 27)
        Me.btn_toDirectory.Style = EvdeFen.Enums.Style.Win10_Dark
        Me.btn_toDirectory.TabIndex = 1
        Me.btn_toDirectory.Text = "Открыть в проводнике"
        Me.btn_toDirectory.UseVisualStyleBackColor = True
        '
        'btn_send
        '
        Me.btn_send.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TableLayoutPanel1.SetColumnSpan(Me.btn_send, 3)
        Me.btn_send.Location = New System.Drawing.Point(196, 195)
        Me.btn_send.Margin = New System.Windows.Forms.Padding(4, 3, 4, 6)
        Me.btn_send.Name = "btn_send"
        Me.btn_send.Size = New System.Drawing.Size(153, 27)
        Me.btn_send.Style = EvdeFen.Enums.Style.Win10_Dark
        Me.btn_send.TabIndex = 2
        Me.btn_send.Text = "Отправить отчёт"
        Me.btn_send.UseVisualStyleBackColor = True
        '
        'RgLabel3
        '
        Me.RgLabel3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RgLabel3.AutoSize = True
        Me.RgLabel3.BorderColor = System.Drawing.Color.Gray
        Me.RgLabel3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.RgLabel3.Location = New System.Drawing.Point(4, 36)
        Me.RgLabel3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RgLabel3.Name = "RgLabel3"
        Me.RgLabel3.Size = New System.Drawing.Size(105, 13)
        Me.RgLabel3.TabIndex = 0
        Me.RgLabel3.Text = "Версия приложения:"
        '
        'lbl_version
        '
        Me.lbl_version.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbl_version.BorderColor = System.Drawing.Color.Gray
        Me.TableLayoutPanel1.SetColumnSpan(Me.lbl_version, 2)
        Me.lbl_version.Location = New System.Drawing.Point(125, 35)
        Me.lbl_version.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_version.Name = "lbl_version"
        Me.lbl_version.Size = New System.Drawing.Size(62, 15)
        Me.lbl_version.TabIndex = 0
        Me.lbl_version.Text = "RgLabel1"
        '
        'txt_desc
        '
        Me.txt_desc.BorderColor = System.Drawing.Color.Gray
        Me.txt_desc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_desc.Location = New System.Drawing.Point(4, 19)
        Me.txt_desc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txt_desc.MaxLength = 1000
        Me.txt_desc.Multiline = True
        Me.txt_desc.Name = "txt_desc"
        Me.txt_desc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txt_desc.Size = New System.Drawing.Size(529, 112)
        Me.txt_desc.TabIndex = 0
        '
        'SendLogs_Control
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RgPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(425, 175)
        Me.Name = "SendLogs_Control"
        Me.Size = New System.Drawing.Size(545, 228)
        Me.RgPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RgPanel1 As EvdeFen.Toolkit.RgPanel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents RgLabel1 As EvdeFen.Toolkit.RgLabel
    Friend WithEvents txt_desc As EvdeFen.Toolkit.RgTextBox
    Friend WithEvents lbl_count As EvdeFen.Toolkit.RgLabel
    Friend WithEvents btn_toDirectory As EvdeFen.Toolkit.RgButton
    Friend WithEvents btn_send As EvdeFen.Toolkit.RgButton
    Friend WithEvents RgLabel3 As EvdeFen.Toolkit.RgLabel
    Friend WithEvents lbl_version As EvdeFen.Toolkit.RgLabel
End Class
