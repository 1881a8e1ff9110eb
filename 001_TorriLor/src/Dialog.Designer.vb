<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dialog))
        Me.RgPanel1 = New EvdeFen.Toolkit.RgPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_ok = New EvdeFen.Toolkit.RgButton()
        Me.btn_cancel = New EvdeFen.Toolkit.RgButton()
        Me.pn_controls = New EvdeFen.Toolkit.RgPanel()
        Me.RgPanel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RgPanel1
        '
        Me.RgPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.RgPanel1.BackColorRg = System.Drawing.Color.Empty
        Me.RgPanel1.BorderColorRg = System.Drawing.Color.Empty
        Me.RgPanel1.BorderWidthRg = 0
        Me.RgPanel1.Controls.Add(Me.pn_controls)
        Me.RgPanel1.Controls.Add(Me.TableLayoutPanel1)
        Me.RgPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgPanel1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.RgPanel1.ForeColorRg = System.Drawing.Color.Empty
        Me.RgPanel1.Location = New System.Drawing.Point(0, 0)
        Me.RgPanel1.Name = "RgPanel1"
        Me.RgPanel1.Size = New System.Drawing.Size(933, 519)
        Me.RgPanel1.Style = EvdeFen.Enums.Style.Dark
        Me.RgPanel1.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btn_ok, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btn_cancel, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 476)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(933, 43)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btn_ok
        '
        Me.btn_ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_ok.Location = New System.Drawing.Point(381, 10)
        Me.btn_ok.Margin = New System.Windows.Forms.Padding(10)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.RG_BackColor = System.Drawing.Color.Empty
        Me.btn_ok.RG_ForeColor = System.Drawing.Color.Empty
        Me.btn_ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_ok.Style = EvdeFen.Enums.Style.Dark
        Me.btn_ok.TabIndex = 0
        Me.btn_ok.Text = "OK"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'btn_cancel
        '
        Me.btn_cancel.Location = New System.Drawing.Point(476, 10)
        Me.btn_cancel.Margin = New System.Windows.Forms.Padding(10)
        Me.btn_cancel.Name = "btn_cancel"
        Me.btn_cancel.RG_BackColor = System.Drawing.Color.Empty
        Me.btn_cancel.RG_ForeColor = System.Drawing.Color.Empty
        Me.btn_cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_cancel.Style = EvdeFen.Enums.Style.Dark
        Me.btn_cancel.TabIndex = 1
        Me.btn_cancel.Text = "Отмена"
        Me.btn_cancel.UseVisualStyleBackColor = True
        '
        'pn_controls
        '
        Me.pn_controls.BackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.pn_controls.BackColorRg = System.Drawing.Color.Empty
        Me.pn_controls.BorderColorRg = System.Drawing.Color.Empty
        Me.pn_controls.BorderWidthRg = 0
        Me.pn_controls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pn_controls.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.pn_controls.ForeColorRg = System.Drawing.Color.Empty
        Me.pn_controls.Location = New System.Drawing.Point(0, 0)
        Me.pn_controls.Name = "pn_controls"
        Me.pn_controls.Size = New System.Drawing.Size(933, 476)
        Me.pn_controls.Style = EvdeFen.Enums.Style.Dark
        Me.pn_controls.TabIndex = 1
        '
        'Dialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(933, 519)
        Me.Controls.Add(Me.RgPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "Dialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dialog"
        Me.RgPanel1.ResumeLayout(False)
        Me.RgPanel1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RgPanel1 As EvdeFen.Toolkit.RgPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Protected Friend WithEvents btn_ok As EvdeFen.Toolkit.RgButton
    Protected Friend WithEvents btn_cancel As EvdeFen.Toolkit.RgButton
    Protected WithEvents pn_controls As EvdeFen.Toolkit.RgPanel

End Class
