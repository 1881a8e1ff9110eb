''' <summary>
''' Check box column whose new cells come from an RG_DataGridViewCheckBoxCell template.
''' </summary>
Public Class RG_DataGridViewCheckBoxColumn
    Inherits DataGridViewCheckBoxColumn

    Public Sub New()
        Me.CellTemplate = New RG_DataGridViewCheckBoxCell
    End Sub
End Class
