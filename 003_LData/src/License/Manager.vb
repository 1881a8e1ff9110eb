Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

Namespace License

''' <summary>
''' Менеджер лицензии программы; здесь только отправка отчёта об ошибке разработчику
''' </summary>
Public Class Manager
    ''' <summary>
    ''' Подключение и режимы проверки лицензии; отправке отчета они не нужны
    ''' </summary>
    Public Sub New(ByVal connection As SqlConnection, ByVal checkLicense As Boolean, ByVal silent As Boolean)
    End Sub

    ''' <summary>
    ''' Отправляет отчёт (JSON) в службу отчётов разработчика по адресу из настроек;
    ''' True, если служба его приняла. Если служба недоступна, возникает исключение.
    ''' </summary>
    Public Function SendErrorReport(ByVal item As Log.ErrorItem) As Boolean
        Dim request = CType(WebRequest.Create(My.Settings.ErrorReportUrl), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/json; charset=utf-8"
        Dim body = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(item))
        Using stream = request.GetRequestStream()
            stream.Write(body, 0, body.Length)
        End Using
        Try
            Using response = CType(request.GetResponse(), HttpWebResponse)
                Return response.StatusCode = HttpStatusCode.OK
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            ' The service answered, but did not accept the report.
            ex.Response.Dispose()
            Return False
        End Try
    End Function
End Class
End Namespace
