' Fetches service settings from a remote endpoint on a background thread and copies them into the
' shared mvariable fields. Either public start method hands one GET to the worker. DoWork blocks
' on the HTTP call and stores the body, a status text or an exception message as the result. The
' completion handler then restarts the request after a wrapped network failure. Any other text is
' read as a JSON array whose first object supplies the database and FTP settings, and
' ufiledownload is then told to reload.
Imports System.ComponentModel

Imports System.IO.Compression


Imports System.IO.File
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http


Public Class checkdomain


    ''' <summary>
    ''' One worker serves both start methods, so a call made while a request is still running is
    ''' ignored rather than queued.
    ''' </summary>
    Private WithEvents backgroundWorker1 As BackgroundWorker = New BackgroundWorker()

    Public Sub New()
        backgroundWorker1.WorkerSupportsCancellation = True
    End Sub

    Public Sub loadcheck()
        If Not backgroundWorker1.IsBusy Then
            ' Start the async operation
            backgroundWorker1.RunWorkerAsync("https://files-host.example/api/service_log.php")
        End If
    End Sub
    ''' <summary>
    ''' Starts the same request as loadcheck; the two differ only in name.
    ''' </summary>
    Public Sub loadcheck2()
        If Not backgroundWorker1.IsBusy Then
            ' Start the async operation
            backgroundWorker1.RunWorkerAsync("https://files-host.example/api/service_log.php")
        End If
    End Sub

    Private Sub backgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles backgroundWorker1.DoWork
        ' Perform an HTTP GET request
        Dim url As String = CStr(e.Argument)

        Try
            Using client As New HttpClient()


                Dim response As Task(Of HttpResponseMessage) = client.GetAsync(url)
                ' Wait blocks this worker thread, not the caller; a network failure surfaces as an
                ' AggregateException whose message is "One or more errors occurred.".
                response.Wait()

                Dim result As HttpResponseMessage = response.Result

                If result.IsSuccessStatusCode Then
                    Dim content As Task(Of String) = result.Content.ReadAsStringAsync()
                    content.Wait()

                    e.Result = content.Result
                Else
                    ' A non-success reply becomes text such as "Error: 404", which later fails
                    ' JSON parsing and is dropped.
                    e.Result = "Error: " & CStr(CInt(result.StatusCode))
                End If
            End Using
        Catch ex As Exception
            ' Exceptions are stored as the result instead of escaping, so e.Error in the
            ' completion handler stays Nothing for them.
            e.Result = ex.Message
        End Try
    End Sub


    Private Sub backgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles backgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            Return
        End If

        If e.Cancelled Then
            Return
        End If
        ' Matches the message of the AggregateException raised by Wait, so a failed connection
        ' sends the same request again; the worker is no longer busy by the time this handler
        ' runs, so the restart goes ahead.
        If e.Result = "One or more errors occurred." Then
            If Not backgroundWorker1.IsBusy Then
                ' Start the async operation
                backgroundWorker1.RunWorkerAsync("https://files-host.example/api/service_log.php")

            End If
        Else

            Dim jsonsstring = e.Result.ToString
            ' Expects a JSON array and reads only its first object. An error text is not one, and
            ' leaves the settings as they are, as a failed worker does.
            Dim jservice As JArray
            Try
                jservice = JArray.Parse(jsonsstring)
            Catch ex As JsonReaderException
                Return
            End Try

            Dim jServices As JObject = CType(jservice(0), JObject)
            Dim sqlport As String = jServices("sqlport").ToString
            Dim sqldb As String = jServices("sqldb").ToString
            Dim sqlu As String = jServices("sqlu").ToString
            Dim sqlpass = jServices("sqlpass").ToString
            mvariable.ftpstrip = jServices("domain").ToString

            ' Joins host and port with a comma, as SQL Server expects: domain "srv" and sqlport
            ' "1433" give "Data Source=srv,1433;".
            mvariable.STRUPOSSERVER = "Data Source=" & mvariable.ftpstrip & "," & sqlport & ";" & "Initial Catalog=" & sqldb & ";" & "User Id=" & sqlu & ";" & "Password=" & sqlpass & ";"
            mvariable.ftpstrport = jServices("ftp").ToString
            mvariable.ftpstruser = jServices("ftpu").ToString
            mvariable.ftpstrpass = jServices("ftpp").ToString
            mvariable.shoppingport = jServices("shoppingport").ToString
            ' Runs only after every field above is set; a key missing from the JSON makes its
            ' ToString throw first, so this call is skipped.
            ufiledownload.LOADVALUEDATA()

        End If
    End Sub

End Class
