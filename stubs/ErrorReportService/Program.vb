' Stand-in for the developer's error-report service, which can't be had here. It listens on the
' address of LData's ErrorReportUrl setting (or the one given), stores each report it receives
' as a file in the folder named on start, and answers 200 OK: accepted.
'   mono ErrorReportService.exe <folder> [address]
Imports System.IO
Imports System.Net
Imports System.Threading

Public Module Program
    Public Const DEFAULT_ADDRESS As String = "http://localhost:5087/error-report/"

    Public Sub Main(ByVal args As String())
        If args.Length < 1 Then
            Console.WriteLine("usage: ErrorReportService.exe <folder> [address]")
            Environment.Exit(2)
        End If
        Start(args(0), If(args.Length > 1, args(1), DEFAULT_ADDRESS))
        Console.WriteLine("Listening on {0}, storing reports in {1}", If(args.Length > 1, args(1), DEFAULT_ADDRESS), Path.GetFullPath(args(0)))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts listening; each POST body is stored as report-*.json in folder. Stop() ends it.
    ''' </summary>
    Public Function Start(ByVal folder As String, ByVal address As String) As HttpListener
        Directory.CreateDirectory(folder)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(address)
        listener.Start()
        Dim worker As New Thread(Sub() Serve(listener, folder)) With {.IsBackground = True}
        worker.Start()
        Return listener
    End Function

    Private Sub Serve(ByVal listener As HttpListener, ByVal folder As String)
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When Not listener.IsListening OrElse TypeOf ex Is ObjectDisposedException
                Return
            End Try
            Using context.Response
                If context.Request.HttpMethod <> "POST" Then
                    context.Response.StatusCode = 405
                    Continue While
                End If
                Dim body As String
                Using reader As New StreamReader(context.Request.InputStream, context.Request.ContentEncoding)
                    body = reader.ReadToEnd()
                End Using
                Dim file = Path.Combine(folder, String.Format("report-{0:yyyyMMdd-HHmmss-fff}-{1}.json", Now, Guid.NewGuid().ToString("N").Substring(0, 6)))
                IO.File.WriteAllText(file, body)
                Console.WriteLine("Stored {0}", file)
                context.Response.StatusCode = 200
                Dim answer = Text.Encoding.UTF8.GetBytes("accepted")
                context.Response.OutputStream.Write(answer, 0, answer.Length)
            End Using
        End While
    End Sub
End Module
