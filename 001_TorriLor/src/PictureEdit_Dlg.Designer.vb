<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PictureEdit_Dlg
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ed_picture = New ImageData.ImageEditor()
        Me.pn_tools = New EvdeFen.Toolkit.RgPanel()
        Me.lbl_status = New EvdeFen.Toolkit.RgLabel()
        Me.btn_crop = New EvdeFen.Toolkit.RGImageButton()
        Me.btn_rotate = New EvdeFen.Toolkit.RGImageButton()
        Me.btn_redo = New EvdeFen.Toolkit.RGImageButton()
        Me.btn_undo = New EvdeFen.Toolkit.RGImageButton()
        Me.tt_tools = New System.Windows.Forms.ToolTip(Me.components)
        Me.pn_controls.SuspendLayout()
        Me.pn_tools.SuspendLayout()
        Me.SuspendLayout()
        '
        'pn_controls
        '
        Me.pn_controls.Controls.Add(Me.ed_picture)
        Me.pn_controls.Controls.Add(Me.pn_tools)
        Me.pn_controls.Size = New System.Drawing.Size(784, 478)
        '
        'ed_picture
        '
        Me.ed_picture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ed_picture.Name = "ed_picture"
        Me.ed_picture.ShowPropertyGrid = False
        Me.ed_picture.TabIndex = 1
        '
        'pn_tools
        '
        Me.pn_tools.Controls.Add(Me.lbl_status)
        Me.pn_tools.Controls.Add(Me.btn_crop)
        Me.pn_tools.Controls.Add(Me.btn_rotate)
        Me.pn_tools.Controls.Add(Me.btn_redo)
        Me.pn_tools.Controls.Add(Me.btn_undo)
        Me.pn_tools.Dock = System.Windows.Forms.DockStyle.Top
        Me.pn_tools.Name = "pn_tools"
        Me.pn_tools.Padding = New System.Windows.Forms.Padding(3)
        Me.pn_tools.Size = New System.Drawing.Size(784, 34)
        Me.pn_tools.Style = EvdeFen.Enums.Style.Dark
        Me.pn_tools.TabIndex = 0
        '
        'btn_undo
        '
        Me.btn_undo.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_undo.Enabled = False
        Me.btn_undo.Name = "btn_undo"
        Me.btn_undo.RG_GlifFontName = "FontAwesome"
        Me.btn_undo.RG_GlifCharUtf8 = "F0E2"
        Me.btn_undo.RG_ShowText = False
        Me.btn_undo.Size = New System.Drawing.Size(28, 28)
        Me.btn_undo.TabIndex = 0
        '
        'btn_redo
        '
        Me.btn_redo.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_redo.Enabled = False
        Me.btn_redo.Name = "btn_redo"
        Me.btn_redo.RG_GlifFontName = "FontAwesome"
        Me.btn_redo.RG_GlifCharUtf8 = "F01E"
        Me.btn_redo.RG_ShowText = False
        Me.btn_redo.Size = New System.Drawing.Size(28, 28)
        Me.btn_redo.TabIndex = 1
        '
        'btn_rotate
        '
        Me.btn_rotate.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_rotate.Name = "btn_rotate"
        Me.btn_rotate.RG_GlifFontName = "FontAwesome"
        Me.btn_rotate.RG_GlifCharUtf8 = "F021"
        Me.btn_rotate.RG_ShowText = False
        Me.btn_rotate.Size = New System.Drawing.Size(28, 28)
        Me.btn_rotate.TabIndex = 2
        '
        'btn_crop
        '
        Me.btn_crop.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_crop.Name = "btn_crop"
        Me.btn_crop.RG_GlifFontName = "FontAwesome"
        Me.btn_crop.RG_GlifCharUtf8 = "F125"
        Me.btn_crop.RG_ShowText = False
        Me.btn_crop.Size = New System.Drawing.Size(28, 28)
        Me.btn_crop.TabIndex = 3
        '
        'lbl_status
        '
        Me.lbl_status.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_status.Name = "lbl_status"
        Me.lbl_status.Size = New System.Drawing.Size(260, 28)
        Me.lbl_status.TabIndex = 4
        Me.lbl_status.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureEdit_Dlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 521)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "PictureEdit_Dlg"
        Me.Text = "Изображение"
        Me.pn_controls.ResumeLayout(False)
        Me.pn_tools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ed_picture As ImageData.ImageEditor
    Friend WithEvents pn_tools As EvdeFen.Toolkit.RgPanel
    Friend WithEvents lbl_status As EvdeFen.Toolkit.RgLabel
    Friend WithEvents btn_crop As EvdeFen.Toolkit.RGImageButton
    Friend WithEvents btn_rotate As EvdeFen.Toolkit.RGImageButton
    Friend WithEvents btn_redo As EvdeFen.Toolkit.RGImageButton
    Friend WithEvents btn_undo As EvdeFen.Toolkit.RGImageButton
    Friend WithEvents tt_tools As System.Windows.Forms.ToolTip
End Class
