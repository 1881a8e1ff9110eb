' Holds one picture's id, path and delete/change flags, plus an in-memory image accessible only
' within the assembly.
Imports System.Drawing

Public Class PictureData
    Public Property Id As Integer
    Public Property Path As String
    Public Property IsDelete As Boolean
    Public Property IsChange As Boolean

    Private tempImage As Image = Nothing

    Friend Sub SetTempImage(picture As Image)
        Me.tempImage = picture
    End Sub
    ''' <summary>
    ''' Returns Nothing until SetTempImage has stored an image.
    ''' </summary>
    Friend Function GetTempImage() As Image
        Return tempImage
    End Function
End Class
