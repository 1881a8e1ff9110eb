Imports System.IO

''' <summary>
''' Единый журнал ошибок программы: файлы *.log в папке Logs под данными приложения пользователя
''' </summary>
Public Class LogComponent
    Private Shared ReadOnly lockWrite As New Object

    ''' <summary>
    ''' Папка журналов; создаётся, если её нет
    ''' </summary>
    Public Shared Function GetLogsPath() As String
        Dim path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName, "Logs")
        Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>
    ''' Дописывает ошибку (время, сообщение, стек и тип источника) в журнал текущего дня
    ''' </summary>
    Public Shared Sub Write(ByVal ex As Exception, ByVal sender As Object)
        Dim text = String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}{3}{4}{3}{3}",
                                 Now, If(sender Is Nothing, "-", sender.GetType().FullName), ex.Message, Environment.NewLine, ex.StackTrace)
        SyncLock lockWrite
            File.AppendAllText(Path.Combine(GetLogsPath(), Now.ToString("yyyy-MM-dd") & ".log"), text)
        End SyncLock
    End Sub
End Class
