<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Info_dlg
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
        Me.RgPanel2 = New EvdeFen.Toolkit.RgPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RgTextBox1 = New EvdeFen.Toolkit.RgTextBox()
        Me.RgTextBox2 = New EvdeFen.Toolkit.RgTextBox()
        Me.RgTextBox3 = New EvdeFen.Toolkit.RgTextBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.linkToSite = New System.Windows.Forms.LinkLabel()
        Me.pn_controls.SuspendLayout
        Me.RgPanel2.SuspendLayout
        Me.TableLayoutPanel2.SuspendLayout
        CType(Me.PictureBox2,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PictureBox3,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'pn_controls
        '
        Me.pn_controls.Controls.Add(Me.RgPanel2)
        Me.pn_controls.Padding = New System.Windows.Forms.Padding(10)
        Me.pn_controls.Size = New System.Drawing.Size(439, 146)
        '
        'RgPanel2
        '
        Me.RgPanel2.AutoScroll = true
        Me.RgPanel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(60,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(97,Byte),Integer))
        Me.RgPanel2.BackColorRg = System.Drawing.Color.Empty
        Me.RgPanel2.BorderColorRg = System.Drawing.Color.Empty
        Me.RgPanel2.BorderWidthRg = 0
        Me.RgPanel2.Controls.Add(Me.TableLayoutPanel2)
        Me.RgPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgPanel2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.RgPanel2.ForeColorRg = System.Drawing.Color.Empty
        Me.RgPanel2.Location = New System.Drawing.Point(10, 10)
        Me.RgPanel2.Name = "RgPanel2"
        Me.RgPanel2.Size = New System.Drawing.Size(419, 126)
        Me.RgPanel2.Style = EvdeFen.Enums.Style.dark
        Me.RgPanel2.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 34!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.RgTextBox1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.RgTextBox2, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.RgTextBox3, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox2, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox3, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox1, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.linkToSite, 2, 3)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(419, 126)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = true
        Me.Label1.ForeColor = System.Drawing.Color.Silver
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Разработчик:"
        '
        'RgTextBox1
        '
        Me.RgTextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.RgTextBox1.BorderColor = System.Drawing.Color.Gray
        Me.TableLayoutPanel2.SetColumnSpan(Me.RgTextBox1, 2)
        Me.RgTextBox1.Location = New System.Drawing.Point(109, 3)
        Me.RgTextBox1.Name = "RgTextBox1"
        Me.RgTextBox1.Placeholder = Nothing
        Me.RgTextBox1.ReadOnly = true
        Me.RgTextBox1.Size = New System.Drawing.Size(307, 23)
        Me.RgTextBox1.TabIndex = 1
        Me.RgTextBox1.Text = "Иванов Иван Иванович"
        '
        'RgTextBox2
        '
        Me.RgTextBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.RgTextBox2.BorderColor = System.Drawing.Color.Gray
        Me.RgTextBox2.Location = New System.Drawing.Point(143, 32)
        Me.RgTextBox2.Name = "RgTextBox2"
        Me.RgTextBox2.Placeholder = Nothing
        Me.RgTextBox2.ReadOnly = true
        Me.RgTextBox2.Size = New System.Drawing.Size(273, 23)
        Me.RgTextBox2.TabIndex = 1
        Me.RgTextBox2.Text = "+70000000000"
        '
        'RgTextBox3
        '
        Me.RgTextBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.RgTextBox3.BorderColor = System.Drawing.Color.Gray
        Me.RgTextBox3.Location = New System.Drawing.Point(143, 61)
        Me.RgTextBox3.Name = "RgTextBox3"
        Me.RgTextBox3.Placeholder = Nothing
        Me.RgTextBox3.ReadOnly = true
        Me.RgTextBox3.Size = New System.Drawing.Size(273, 23)
        Me.RgTextBox3.TabIndex = 1
        Me.RgTextBox3.Text = "developer@mail.example"
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Image = My.Resources.Resources.email
        Me.PictureBox2.Location = New System.Drawing.Point(109, 61)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(28, 23)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = false
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.Image = My.Resources.Resources.phone
        Me.PictureBox3.Location = New System.Drawing.Point(109, 32)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(28, 23)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox3.TabIndex = 2
        Me.PictureBox3.TabStop = false
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = true
        Me.Label2.ForeColor = System.Drawing.Color.Silver
        Me.Label2.Location = New System.Drawing.Point(3, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Сайт поддержки:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = My.Resources.Resources.website
        Me.PictureBox1.Location = New System.Drawing.Point(109, 90)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(28, 23)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = false
        '
        'linkToSite
        '
        Me.linkToSite.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.linkToSite.AutoSize = true
        Me.linkToSite.LinkColor = System.Drawing.Color.WhiteSmoke
        Me.linkToSite.Location = New System.Drawing.Point(143, 94)
        Me.linkToSite.Name = "linkToSite"
        Me.linkToSite.Size = New System.Drawing.Size(95, 15)
        Me.linkToSite.TabIndex = 3
        Me.linkToSite.TabStop = true
        Me.linkToSite.Text = "DALMETO Тахограф"
        '
        'Info_dlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 15!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(439, 189)
        Me.Name = "Info_dlg"
        Me.Text = "Информация о приложении"
        Me.pn_controls.ResumeLayout(false)
        Me.RgPanel2.ResumeLayout(false)
        Me.TableLayoutPanel2.ResumeLayout(false)
        Me.TableLayoutPanel2.PerformLayout
        CType(Me.PictureBox2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PictureBox3,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents RgPanel2 As EvdeFen.Toolkit.RgPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RgTextBox1 As EvdeFen.Toolkit.RgTextBox
    Friend WithEvents RgTextBox2 As EvdeFen.Toolkit.RgTextBox
    Friend WithEvents RgTextBox3 As EvdeFen.Toolkit.RgTextBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents linkToSite As System.Windows.Forms.LinkLabel
End Class
