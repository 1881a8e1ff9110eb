<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Main_Form
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.rg_manager = New EvdeFen.Toolkit.RgManager(Me.components)
        Me.ts_main = New EvdeFen.Toolkit.RgToolStrip()
        Me.btn_addBrand = New System.Windows.Forms.ToolStripButton()
        Me.btn_addReport = New System.Windows.Forms.ToolStripButton()
        Me.btn_sendLogs = New System.Windows.Forms.ToolStripButton()
        Me.btn_about = New System.Windows.Forms.ToolStripButton()
        Me.pn_main = New EvdeFen.Toolkit.RgPanel()
        Me.lst_reports = New System.Windows.Forms.ListBox()
        Me.lst_brands = New EvdeFen.Toolkit.RGListBox()
        Me.ts_main.SuspendLayout()
        Me.pn_main.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts_main
        '
        Me.ts_main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_addBrand, Me.btn_addReport, Me.btn_sendLogs, Me.btn_about})
        Me.ts_main.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ts_main.Name = "ts_main"
        Me.ts_main.RG_Style = EvdeFen.Enums.Style.Dark
        Me.ts_main.TabIndex = 1
        '
        'btn_addBrand
        '
        Me.btn_addBrand.Name = "btn_addBrand"
        Me.btn_addBrand.Text = "Добавить марку"
        '
        'btn_addReport
        '
        Me.btn_addReport.Enabled = False
        Me.btn_addReport.Name = "btn_addReport"
        Me.btn_addReport.Text = "Добавить отчет"
        '
        'btn_sendLogs
        '
        Me.btn_sendLogs.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_sendLogs.Name = "btn_sendLogs"
        Me.btn_sendLogs.Text = "Отправить логи"
        '
        'btn_about
        '
        Me.btn_about.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_about.Name = "btn_about"
        Me.btn_about.Text = "О программе"
        '
        'pn_main
        '
        Me.pn_main.Controls.Add(Me.lst_reports)
        Me.pn_main.Controls.Add(Me.lst_brands)
        Me.pn_main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pn_main.Name = "pn_main"
        Me.pn_main.Padding = New System.Windows.Forms.Padding(6)
        Me.pn_main.Style = EvdeFen.Enums.Style.Dark
        Me.pn_main.TabIndex = 0
        '
        'lst_brands
        '
        Me.lst_brands.Dock = System.Windows.Forms.DockStyle.Left
        Me.lst_brands.FormattingEnabled = True
        Me.lst_brands.ItemHeight = 24
        Me.lst_brands.Name = "lst_brands"
        Me.lst_brands.Size = New System.Drawing.Size(200, 500)
        Me.lst_brands.TabIndex = 0
        '
        'lst_reports
        '
        Me.lst_reports.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(97, Byte), Integer))
        Me.lst_reports.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lst_reports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst_reports.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lst_reports.IntegralHeight = False
        Me.lst_reports.ItemHeight = 72
        Me.lst_reports.Name = "lst_reports"
        Me.lst_reports.TabIndex = 1
        '
        'Main_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 560)
        Me.Controls.Add(Me.pn_main)
        Me.Controls.Add(Me.ts_main)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "Main_Form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Отчеты по автомобилям"
        Me.ts_main.ResumeLayout(False)
        Me.ts_main.PerformLayout()
        Me.pn_main.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents rg_manager As EvdeFen.Toolkit.RgManager
    Friend WithEvents ts_main As EvdeFen.Toolkit.RgToolStrip
    Friend WithEvents btn_addBrand As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_addReport As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_sendLogs As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_about As System.Windows.Forms.ToolStripButton
    Friend WithEvents pn_main As EvdeFen.Toolkit.RgPanel
    Friend WithEvents lst_brands As EvdeFen.Toolkit.RGListBox
    Friend WithEvents lst_reports As System.Windows.Forms.ListBox
End Class
