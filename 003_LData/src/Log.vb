Imports System.IO
Imports EvdeFen

''' <summary>
''' Журнал ошибок программы и отчёт об ошибке для разработчика
''' </summary>
Public Module Log

    ''' <summary>
    ''' Папка журналов программы, та же, что пишет LogComponent; создаётся, если её нет
    ''' </summary>
    Public Function GetLogsPath() As String
        Return LogComponent.GetLogsPath()
    End Function

    ''' <summary>
    ''' Записывает ошибку в журнал программы
    ''' </summary>
    Public Sub LogWrite(ByVal ex As Exception)
        LogComponent.Write(ex, Nothing)
    End Sub

    ''' <summary>
    ''' Отчёт об ошибке: версия программы, описание пользователя и содержимое журналов
    ''' </summary>
    Public Class ErrorItem
        Public Property Version As String
        Public Property Description As String
        ''' <summary>
        ''' Имя файла журнала и его текст
        ''' </summary>
        Public Property Logs As New Dictionary(Of String, String)

        ''' <summary>
        ''' Берёт в отчёт содержимое файлов *.log папки path
        ''' </summary>
        Public Sub SetData(ByVal path As String)
            Logs.Clear()
            For Each file In Directory.GetFiles(path, "*.log")
                Logs(IO.Path.GetFileName(file)) = IO.File.ReadAllText(file)
            Next
        End Sub
    End Class
End Module
