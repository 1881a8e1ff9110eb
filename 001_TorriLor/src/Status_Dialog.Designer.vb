<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Status_Dialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        RgPanel1 = New EvdeFen.Toolkit.RgPanel()
        RgPanel2 = New EvdeFen.Toolkit.RgPanel()
        TableLayoutPanel1 = New TableLayoutPanel()
        lbl_1 = New Label()
        pr_1 = New ProgressBar()
        bw_run = New System.ComponentModel.BackgroundWorker()
        RgPanel1.SuspendLayout()
        RgPanel2.SuspendLayout()
        TableLayoutPanel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' RgPanel1
        ' 
        RgPanel1.BackColor = Color.FromArgb(CByte(84), CByte(112), CByte(135))
        RgPanel1.BackColorRg = Color.Empty
        RgPanel1.BorderColorRg = Color.Empty
        RgPanel1.BorderWidthRg = 0
        RgPanel1.Controls.Add(RgPanel2)
        RgPanel1.Dock = DockStyle.Fill
        RgPanel1.ForeColor = Color.WhiteSmoke
        RgPanel1.ForeColorRg = Color.Empty
        RgPanel1.Location = New Point(0, 0)
        RgPanel1.Name = "RgPanel1"
        RgPanel1.Padding = New Padding(4)
        RgPanel1.Size = New Size(489, 112)
        RgPanel1.Style = EvdeFen.Enums.Style.Dark
        RgPanel1.TabIndex = 0
        ' 
        ' RgPanel2
        ' 
        RgPanel2.BackColor = Color.FromArgb(CByte(60), CByte(80), CByte(97))
        RgPanel2.BackColorRg = Color.Empty
        RgPanel2.BorderColorRg = Color.Empty
        RgPanel2.BorderWidthRg = 0
        RgPanel2.Controls.Add(TableLayoutPanel1)
        RgPanel2.Dock = DockStyle.Fill
        RgPanel2.ForeColor = Color.WhiteSmoke
        RgPanel2.ForeColorRg = Color.Empty
        RgPanel2.Location = New Point(4, 4)
        RgPanel2.Name = "RgPanel2"
        RgPanel2.Padding = New Padding(20)
        RgPanel2.Size = New Size(481, 104)
        RgPanel2.Style = EvdeFen.Enums.Style.AliceBlue
        RgPanel2.TabIndex = 0
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.ColumnCount = 1
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.Controls.Add(lbl_1, 0, 0)
        TableLayoutPanel1.Controls.Add(pr_1, 0, 1)
        TableLayoutPanel1.Dock = DockStyle.Fill
        TableLayoutPanel1.Location = New Point(20, 20)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 2
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle())
        TableLayoutPanel1.Size = New Size(441, 64)
        TableLayoutPanel1.TabIndex = 0
        ' 
        ' lbl_1
        ' 
        lbl_1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lbl_1.AutoEllipsis = True
        lbl_1.AutoSize = True
        lbl_1.Location = New Point(10, 14)
        lbl_1.Margin = New Padding(10, 0, 10, 0)
        lbl_1.Name = "lbl_1"
        lbl_1.Size = New Size(421, 15)
        lbl_1.TabIndex = 0
        lbl_1.Text = "Caption 2"
        ' 
        ' pr_2
        ' 
        pr_1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pr_1.Location = New Point(3, 32)
        pr_1.Margin = New Padding(3, 3, 3, 20)
        pr_1.Name = "pr_2"
        pr_1.Size = New Size(435, 12)
        pr_1.TabIndex = 1
        ' 
        ' bw_run
        ' 
        bw_run.WorkerReportsProgress = True
        bw_run.WorkerSupportsCancellation = True
        ' 
        ' Status_Dialog
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(489, 112)
        Controls.Add(RgPanel1)
        Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(204))
        FormBorderStyle = FormBorderStyle.None
        Margin = New Padding(4, 3, 4, 3)
        Name = "Status_Dialog"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "StatusTwo_Dialog"
        RgPanel1.ResumeLayout(False)
        RgPanel2.ResumeLayout(False)
        TableLayoutPanel1.ResumeLayout(False)
        TableLayoutPanel1.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents RgPanel1 As EvdeFen.Toolkit.RgPanel
    Friend WithEvents RgPanel2 As EvdeFen.Toolkit.RgPanel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents pr_1 As ProgressBar
    Friend WithEvents lbl_1 As Label
    Private WithEvents bw_run As System.ComponentModel.BackgroundWorker
End Class
