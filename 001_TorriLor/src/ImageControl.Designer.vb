<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageControl
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pn_buttons = New System.Windows.Forms.Panel()
        Me.btn_delete = New EvdeFen.Toolkit.RGImageButton()
        Me.btn_view = New EvdeFen.Toolkit.RGImageButton()
        Me.btn_edit = New EvdeFen.Toolkit.RGImageButton()
        Me.btn_add = New EvdeFen.Toolkit.RGImageButton()
        Me.pn_buttons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pn_buttons
        '
        Me.pn_buttons.BackColor = System.Drawing.Color.FromArgb(80, 60, 80, 97)
        Me.pn_buttons.Controls.Add(Me.btn_delete)
        Me.pn_buttons.Controls.Add(Me.btn_view)
        Me.pn_buttons.Controls.Add(Me.btn_edit)
        Me.pn_buttons.Controls.Add(Me.btn_add)
        Me.pn_buttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pn_buttons.Name = "pn_buttons"
        Me.pn_buttons.Padding = New System.Windows.Forms.Padding(3)
        Me.pn_buttons.Size = New System.Drawing.Size(180, 30)
        Me.pn_buttons.TabIndex = 0
        '
        'btn_add
        '
        Me.btn_add.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_add.Name = "btn_add"
        Me.btn_add.RG_GlifFontName = "FontAwesome"
        Me.btn_add.RG_GlifCharUtf8 = "F067"
        Me.btn_add.RG_ShowText = False
        Me.btn_add.Size = New System.Drawing.Size(24, 24)
        Me.btn_add.TabIndex = 0
        '
        'btn_edit
        '
        Me.btn_edit.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_edit.Name = "btn_edit"
        Me.btn_edit.RG_GlifFontName = "FontAwesome"
        Me.btn_edit.RG_GlifCharUtf8 = "F040"
        Me.btn_edit.RG_ShowText = False
        Me.btn_edit.Size = New System.Drawing.Size(24, 24)
        Me.btn_edit.TabIndex = 1
        '
        'btn_view
        '
        Me.btn_view.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_view.Name = "btn_view"
        Me.btn_view.RG_GlifFontName = "FontAwesome"
        Me.btn_view.RG_GlifCharUtf8 = "F06E"
        Me.btn_view.RG_ShowText = False
        Me.btn_view.Size = New System.Drawing.Size(24, 24)
        Me.btn_view.TabIndex = 2
        '
        'btn_delete
        '
        Me.btn_delete.Dock = System.Windows.Forms.DockStyle.Right
        Me.btn_delete.Name = "btn_delete"
        Me.btn_delete.RG_GlifFontName = "FontAwesome"
        Me.btn_delete.RG_GlifCharUtf8 = "F1F8"
        Me.btn_delete.RG_ShowText = False
        Me.btn_delete.Size = New System.Drawing.Size(24, 24)
        Me.btn_delete.TabIndex = 3
        '
        'ImageControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pn_buttons)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "ImageControl"
        Me.Size = New System.Drawing.Size(180, 88)
        Me.pn_buttons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pn_buttons As System.Windows.Forms.Panel
    Friend WithEvents btn_add As EvdeFen.Toolkit.RGImageButton
    Friend WithEvents btn_edit As EvdeFen.Toolkit.RGImageButton
    Friend WithEvents btn_view As EvdeFen.Toolkit.RGImageButton
    Friend WithEvents btn_delete As EvdeFen.Toolkit.RGImageButton

End Class
