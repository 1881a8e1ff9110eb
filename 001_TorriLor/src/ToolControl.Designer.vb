<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolControl
    Inherits System.Windows.Forms.UserControl

    'UserControl은 컨트롤에 대한 원본 정리를 위해 Dispose합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pn_tool = New EvdeFen.Toolkit.RgPanel()
        Me.SuspendLayout()
        '
        'pn_tool
        '
        Me.pn_tool.BackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.pn_tool.BackColorRg = System.Drawing.Color.Empty
        Me.pn_tool.BorderColorRg = System.Drawing.Color.Empty
        Me.pn_tool.BorderWidthRg = 0
        Me.pn_tool.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pn_tool.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.pn_tool.ForeColorRg = System.Drawing.Color.Empty
        Me.pn_tool.Location = New System.Drawing.Point(0, 0)
        Me.pn_tool.Name = "pn_tool"
        Me.pn_tool.Size = New System.Drawing.Size(359, 195)
        Me.pn_tool.Style = EvdeFen.Enums.Style.CardSeparator
        Me.pn_tool.TabIndex = 0
        '
        'ToolControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pn_tool)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "ToolControl"
        Me.Size = New System.Drawing.Size(359, 195)
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents pn_tool As EvdeFen.Toolkit.RgPanel

End Class
