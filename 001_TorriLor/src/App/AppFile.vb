Namespace App

''' <summary>
''' Holds one file record linked to a version id, filled through the constructor.
''' </summary>
Public Class AppFile

#Region "Свойства"
    Property id As Integer
    Property versionId As Integer
    Property path As String
    Property dateChange As Date
#End Region

    Sub New(id As Integer, versionId As Integer, path As String, dateChange As Date)
        Me.id = id
        Me.versionId = versionId
        ' Stores the path without surrounding whitespace; passing Nothing throws
        ' NullReferenceException here.
        Me.path = path.Trim
        Me.dateChange = dateChange
    End Sub

End Class

End Namespace
