<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditReport_Dlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditReport_Dlg))
        Me.pn_data = New EvdeFen.Toolkit.RgPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.img_auto = New TorriLor.ImageControl()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pn_images = New EvdeFen.Toolkit.RgPanel()
        Me.img_report = New TorriLor.ImageControl()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txt_brand = New EvdeFen.Toolkit.RgTextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txt_year = New EvdeFen.Toolkit.RgNumericTextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txt_comment = New EvdeFen.Toolkit.RgTextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txt_model = New EvdeFen.Toolkit.RgTextBox()
        Me.ofd_images = New System.Windows.Forms.OpenFileDialog()
        Me.pn_controls.SuspendLayout()
        Me.pn_data.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pn_images.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'pn_controls
        '
        Me.pn_controls.Controls.Add(Me.pn_data)
        Me.pn_controls.Padding = New System.Windows.Forms.Padding(4)
        Me.pn_controls.Size = New System.Drawing.Size(983, 482)
        '
        'pn_data
        '
        Me.pn_data.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(97, Byte), Integer))
        Me.pn_data.BackColorRg = System.Drawing.Color.Empty
        Me.pn_data.BorderColorRg = System.Drawing.Color.Empty
        Me.pn_data.BorderWidthRg = 0
        Me.pn_data.Controls.Add(Me.TableLayoutPanel2)
        Me.pn_data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pn_data.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.pn_data.ForeColorRg = System.Drawing.Color.Empty
        Me.pn_data.Location = New System.Drawing.Point(4, 4)
        Me.pn_data.Name = "pn_data"
        Me.pn_data.Size = New System.Drawing.Size(975, 474)
        Me.pn_data.Style = EvdeFen.Enums.Style.Dark
        Me.pn_data.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 74.75292!))
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox2, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox3, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox4, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox5, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox6, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 52.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 165.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.10017!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(975, 474)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.img_auto)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Silver
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(10)
        Me.TableLayoutPanel2.SetRowSpan(Me.GroupBox1, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(200, 211)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Изображение автомобиля"
        '
        'img_auto
        '
        Me.img_auto.ButtonAddShow = True
        Me.img_auto.ButtonDeleteShow = False
        Me.img_auto.ButtonEditShow = False
        Me.img_auto.ButtonPanelColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(97, Byte), Integer))
        Me.img_auto.ButtonPanelHeight = 30
        Me.img_auto.ButtonPanelPadding = New System.Windows.Forms.Padding(3)
        Me.img_auto.ButtonPanelShow = True
        Me.img_auto.ButtonPanelTransparent = 80
        Me.img_auto.ButtonViewShow = False
        Me.img_auto.ChangeData = False
        Me.img_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.img_auto.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.img_auto.ImageBackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.img_auto.Location = New System.Drawing.Point(10, 26)
        Me.img_auto.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.img_auto.Name = "img_auto"
        Me.img_auto.Picture = Nothing
        Me.img_auto.RoundRadius = 6
        Me.img_auto.ShadowOffset = New System.Drawing.Point(3, 3)
        Me.img_auto.ShadowShow = True
        Me.img_auto.Size = New System.Drawing.Size(180, 175)
        Me.img_auto.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.pn_images)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Silver
        Me.GroupBox2.Location = New System.Drawing.Point(3, 220)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox2.Size = New System.Drawing.Size(200, 251)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Изображения отчета"
        '
        'pn_images
        '
        Me.pn_images.AutoScroll = True
        Me.pn_images.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(97, Byte), Integer))
        Me.pn_images.BackColorRg = System.Drawing.Color.Empty
        Me.pn_images.BorderColorRg = System.Drawing.Color.Empty
        Me.pn_images.BorderWidthRg = 0
        Me.pn_images.Controls.Add(Me.img_report)
        Me.pn_images.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pn_images.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.pn_images.ForeColorRg = System.Drawing.Color.Empty
        Me.pn_images.Location = New System.Drawing.Point(10, 26)
        Me.pn_images.Name = "pn_images"
        Me.pn_images.Size = New System.Drawing.Size(180, 215)
        Me.pn_images.Style = EvdeFen.Enums.Style.Dark
        Me.pn_images.TabIndex = 1
        '
        'img_report
        '
        Me.img_report.ButtonAddShow = True
        Me.img_report.ButtonDeleteShow = False
        Me.img_report.ButtonEditShow = False
        Me.img_report.ButtonPanelColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.img_report.ButtonPanelHeight = 30
        Me.img_report.ButtonPanelPadding = New System.Windows.Forms.Padding(3)
        Me.img_report.ButtonPanelShow = True
        Me.img_report.ButtonPanelTransparent = 80
        Me.img_report.ButtonViewShow = False
        Me.img_report.CausesValidation = False
        Me.img_report.ChangeData = False
        Me.img_report.Dock = System.Windows.Forms.DockStyle.Top
        Me.img_report.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.img_report.ImageBackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.img_report.Location = New System.Drawing.Point(0, 0)
        Me.img_report.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.img_report.Name = "img_report"
        Me.img_report.Picture = Nothing
        Me.img_report.RoundRadius = 6
        Me.img_report.ShadowOffset = New System.Drawing.Point(3, 3)
        Me.img_report.ShadowShow = True
        Me.img_report.Size = New System.Drawing.Size(180, 88)
        Me.img_report.TabIndex = 0
        Me.img_report.Tag = "-1"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txt_brand)
        Me.GroupBox3.ForeColor = System.Drawing.Color.Silver
        Me.GroupBox3.Location = New System.Drawing.Point(209, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 46)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Марка"
        '
        'txt_brand
        '
        Me.txt_brand.BorderColor = System.Drawing.Color.Gray
        Me.txt_brand.Dock = System.Windows.Forms.DockStyle.Top
        Me.txt_brand.Location = New System.Drawing.Point(3, 19)
        Me.txt_brand.Name = "txt_brand"
        Me.txt_brand.Placeholder = Nothing
        Me.txt_brand.ReadOnly = True
        Me.txt_brand.Size = New System.Drawing.Size(194, 23)
        Me.txt_brand.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txt_year)
        Me.GroupBox4.ForeColor = System.Drawing.Color.Silver
        Me.GroupBox4.Location = New System.Drawing.Point(621, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 46)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Год выпуска"
        '
        'txt_year
        '
        Me.txt_year.BorderColor = System.Drawing.Color.Gray
        Me.txt_year.DecimalPlaces = CType(0US, UShort)
        Me.txt_year.Dock = System.Windows.Forms.DockStyle.Top
        Me.txt_year.Location = New System.Drawing.Point(3, 19)
        Me.txt_year.Name = "txt_year"
        Me.txt_year.Placeholder = Nothing
        Me.txt_year.Size = New System.Drawing.Size(194, 23)
        Me.txt_year.TabIndex = 0
        Me.txt_year.Text = "0"
        Me.txt_year.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.SetColumnSpan(Me.GroupBox5, 3)
        Me.GroupBox5.Controls.Add(Me.txt_comment)
        Me.GroupBox5.ForeColor = System.Drawing.Color.Silver
        Me.GroupBox5.Location = New System.Drawing.Point(209, 55)
        Me.GroupBox5.Name = "GroupBox5"
        Me.TableLayoutPanel2.SetRowSpan(Me.GroupBox5, 2)
        Me.GroupBox5.Size = New System.Drawing.Size(763, 416)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Описание отчета"
        '
        'txt_comment
        '
        Me.txt_comment.BorderColor = System.Drawing.Color.Gray
        Me.txt_comment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_comment.Location = New System.Drawing.Point(3, 19)
        Me.txt_comment.Multiline = True
        Me.txt_comment.Name = "txt_comment"
        Me.txt_comment.Placeholder = Nothing
        Me.txt_comment.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txt_comment.Size = New System.Drawing.Size(757, 394)
        Me.txt_comment.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txt_model)
        Me.GroupBox6.ForeColor = System.Drawing.Color.Silver
        Me.GroupBox6.Location = New System.Drawing.Point(415, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(200, 46)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Модель"
        '
        'txt_model
        '
        Me.txt_model.BorderColor = System.Drawing.Color.Gray
        Me.txt_model.Dock = System.Windows.Forms.DockStyle.Top
        Me.txt_model.Location = New System.Drawing.Point(3, 19)
        Me.txt_model.MaxLength = 50
        Me.txt_model.Name = "txt_model"
        Me.txt_model.Placeholder = Nothing
        Me.txt_model.Size = New System.Drawing.Size(194, 23)
        Me.txt_model.TabIndex = 0
        '
        'ofd_images
        '
        Me.ofd_images.Filter = resources.GetString("ofd_images.Filter")
        '
        'EditReport_Dlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(983, 525)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MinimizeBox = False
        Me.Name = "EditReport_Dlg"
        Me.Text = "Редактор отчета"
        Me.pn_controls.ResumeLayout(False)
        Me.pn_data.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.pn_images.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pn_data As EvdeFen.Toolkit.RgPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents img_auto As ImageControl
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents img_report As ImageControl
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txt_brand As EvdeFen.Toolkit.RgTextBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents txt_comment As EvdeFen.Toolkit.RgTextBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents txt_model As EvdeFen.Toolkit.RgTextBox
    Friend WithEvents pn_images As EvdeFen.Toolkit.RgPanel
    Friend WithEvents txt_year As EvdeFen.Toolkit.RgNumericTextBox
    Friend WithEvents ofd_images As OpenFileDialog
End Class
