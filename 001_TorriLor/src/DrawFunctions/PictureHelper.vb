Imports System.Drawing.Imaging
Imports System.IO

Namespace DrawFunctions
    ''' <summary>
    ''' Изображения отчетов: чтение без блокировки файла и запись в папку данных программы
    ''' </summary>
    Public Module PictureHelper
        ''' <summary>
        ''' Изображение из файла; файл не остаётся занятым. Nothing, если файл не читается.
        ''' </summary>
        Public Function GetImageFromFile(ByVal path As String) As Image
            Try
                Using stream As New MemoryStream(File.ReadAllBytes(path))
                    Using picture = Image.FromStream(stream)
                        Return New Bitmap(picture)
                    End Using
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Папка изображений под данными приложения пользователя
        ''' </summary>
        Private Function GetDataPath() As String
            Dim path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName, "Data")
            Directory.CreateDirectory(path)
            Return path
        End Function

        ''' <summary>
        ''' Записывает новое изображение в папку данных и возвращает путь к файлу
        ''' </summary>
        Public Function WriteToData(ByVal picture As Image) As String
            Dim path = IO.Path.Combine(GetDataPath(), Guid.NewGuid().ToString("N") & ".png")
            WriteToFile(picture, path)
            Return path
        End Function

        ''' <summary>
        ''' Перезаписывает изображение в файле path
        ''' </summary>
        Public Sub WriteToFile(ByVal picture As Image, ByVal path As String)
            Using copy As New Bitmap(picture)
                copy.Save(path, ImageFormat.Png)
            End Using
        End Sub
    End Module
End Namespace
