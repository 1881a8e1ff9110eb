<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageEditor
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
        Me.pn_image = New Panel_new()
        Me.pn_base = New Panel_new()
        Me.mProperty = New System.Windows.Forms.PropertyGrid()
        Me.sc_base = New System.Windows.Forms.SplitContainer()
        Me.pn_base.SuspendLayout()
        CType(Me.sc_base, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc_base.Panel1.SuspendLayout()
        Me.sc_base.Panel2.SuspendLayout()
        Me.sc_base.SuspendLayout()
        Me.SuspendLayout()
        '
        'pn_image
        '
        Me.pn_image.BackColor = System.Drawing.Color.White
        Me.pn_image.Location = New System.Drawing.Point(0, 0)
        Me.pn_image.Name = "pn_image"
        Me.pn_image.Size = New System.Drawing.Size(248, 160)
        Me.pn_image.TabIndex = 0
        Me.pn_image.Visible = False
        '
        'pn_base
        '
        Me.pn_base.AutoScroll = True
        Me.pn_base.Controls.Add(Me.pn_image)
        Me.pn_base.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pn_base.Location = New System.Drawing.Point(0, 0)
        Me.pn_base.Name = "pn_base"
        Me.pn_base.Size = New System.Drawing.Size(443, 373)
        Me.pn_base.TabIndex = 1
        '
        'mProperty
        '
        Me.mProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mProperty.Location = New System.Drawing.Point(0, 0)
        Me.mProperty.Name = "mProperty"
        Me.mProperty.Size = New System.Drawing.Size(207, 373)
        Me.mProperty.TabIndex = 2
        '
        'sc_base
        '
        Me.sc_base.BackColor = System.Drawing.Color.DimGray
        Me.sc_base.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sc_base.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.sc_base.Location = New System.Drawing.Point(0, 0)
        Me.sc_base.Name = "sc_base"
        '
        'sc_base.Panel1
        '
        Me.sc_base.Panel1.BackColor = System.Drawing.Color.DarkGray
        Me.sc_base.Panel1.Controls.Add(Me.pn_base)
        '
        'sc_base.Panel2
        '
        Me.sc_base.Panel2.Controls.Add(Me.mProperty)
        Me.sc_base.Size = New System.Drawing.Size(654, 373)
        Me.sc_base.SplitterDistance = 443
        Me.sc_base.TabIndex = 3
        '
        'ImageEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkGray
        Me.Controls.Add(Me.sc_base)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "ImageEditor"
        Me.Size = New System.Drawing.Size(654, 373)
        Me.pn_base.ResumeLayout(False)
        Me.sc_base.Panel1.ResumeLayout(False)
        Me.sc_base.Panel2.ResumeLayout(False)
        CType(Me.sc_base, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc_base.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pn_image As Panel_new
    Friend WithEvents pn_base As Panel_new
    Friend WithEvents mProperty As PropertyGrid
    Friend WithEvents sc_base As SplitContainer
End Class
