<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Caption_Dlg
    Inherits Dialog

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

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lbl_caption = New System.Windows.Forms.Label()
        Me.txt_value = New EvdeFen.Toolkit.RgTextBox()
        Me.pn_controls.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pn_controls
        '
        Me.pn_controls.Controls.Add(Me.TableLayoutPanel2)
        Me.pn_controls.Padding = New System.Windows.Forms.Padding(40)
        Me.pn_controls.Size = New System.Drawing.Size(444, 141)
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lbl_caption, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txt_value, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(40, 40)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(364, 61)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'lbl_caption
        '
        Me.lbl_caption.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_caption.AutoSize = True
        Me.lbl_caption.Location = New System.Drawing.Point(3, 15)
        Me.lbl_caption.Name = "lbl_caption"
        Me.lbl_caption.Size = New System.Drawing.Size(47, 15)
        Me.lbl_caption.TabIndex = 0
        Me.lbl_caption.Text = "caption"
        '
        'txt_value
        '
        Me.txt_value.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_value.BorderColor = System.Drawing.Color.Gray
        Me.txt_value.Location = New System.Drawing.Point(3, 33)
        Me.txt_value.Name = "txt_value"
        Me.txt_value.Placeholder = "Введите наименование"
        Me.txt_value.Size = New System.Drawing.Size(358, 23)
        Me.txt_value.TabIndex = 1
        '
        'Caption_Dlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 184)
        Me.Name = "Caption_Dlg"
        Me.Text = "Caption_Dlg"
        Me.pn_controls.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents lbl_caption As Label
    Friend WithEvents txt_value As EvdeFen.Toolkit.RgTextBox
End Class
