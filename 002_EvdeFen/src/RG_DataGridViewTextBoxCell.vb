''' <summary>
''' Text cell that makes the grid edit it with an RG_EditControl_DGW control.
''' </summary>
Public Class RG_DataGridViewTextBoxCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(RG_EditControl_DGW)
        End Get
    End Property

End Class
