''' <summary>
''' Text column whose new cells come from an RG_DataGridViewTextBoxCell template.
''' </summary>
Public Class RG_DataGridViewTextBoxColumn
    Inherits DataGridViewTextBoxColumn

    Public Sub New()
        Me.CellTemplate = New RG_DataGridViewTextBoxCell()
    End Sub
End Class
