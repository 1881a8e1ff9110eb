''' <summary>
''' Groups reports under a caption; Count is read from ReportList and is 0 while that list is
''' Nothing, as after the parameterless constructor, while the caption constructor starts an empty
''' list.
''' </summary>
Public Class Brand
    Public Property Id As Integer
    Public Property Caption As String
    Public Property Count As Integer
        Get
            If ReportList Is Nothing Then
                Return 0
            Else
                Return ReportList.Count
            End If
        End Get
        Set(value As Integer)

        End Set
    End Property
    Public Property ReportList As List(Of Report)
    Sub New()

    End Sub
    Sub New(ByVal newCaption As String)
        Me.Caption = newCaption
        ReportList = New List(Of Report)
    End Sub
End Class
