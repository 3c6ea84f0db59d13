Imports System.Net.Http
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Loading this class starts an immediate download of a service executable into a local cache
''' folder.
''' </summary>
Public Class listAppconfig
    Private ReadOnly BaseUrl As String = "https://pos-api.example/apipos"
    ''' <summary>
    ''' The client is shared across all instances. Headers added to it persist between requests.
    ''' </summary>
    Private Shared ReadOnly httpClient As New HttpClient()

    ''' <summary>
    ''' Pings the host named in the app settings with a two-second timeout. Any exception, such as a
    ''' missing setting or a network error, yields False, so a host that blocks ping reads as
    ''' offline.
    ''' </summary>
    Private Function CheckInternet() As Boolean
        Try
            Dim ping As New System.Net.NetworkInformation.Ping()
            Dim reply = ping.Send(Configuration.ConfigurationManager.AppSettings("InternetCheckHost"), 2000)
            If reply.Status = Net.NetworkInformation.IPStatus.Success Then
                Return True
            End If
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' This is an Async Sub event handler. StartDownloadAsync catches its own exceptions, so none
    ''' escape here.
    ''' </summary>
    Private Async Sub listAppconfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Await StartDownloadAsync() ' เรียกดาวน์โหลดทันที
    End Sub

    Private Async Function StartDownloadAsync() As Task
        ' เปลี่ยนเป็นลิงก์ที่ File ระบบ api ตัวอย่าง
        Dim fileName As String = "oposservice.exe"
        ' The path is fixed, and File.Create truncates, so each download replaces the previous
        ' copy.
        Dim savePath As String = "C:\Caches\" & fileName
        Dim fileUrl As String = BaseUrl & "/api/pos/download-service?file=" & fileName
        ' ===== ตรวจสอบ Internet ก่อน =====

        Try
            If Not CheckInternet() Then
                MsgBox("No internet connection. กรุณาตรวจสอบการเชื่อมต่ออินเทอร์เน็ต")
                Exit Function
            End If
            ' ==================================================

            ' สร้าง folder cache ถ้ายังไม่มี
            Dim dir As String = Path.GetDirectoryName(savePath)
            If Not Directory.Exists(dir) Then
                Directory.CreateDirectory(dir)
            End If

            ' HTTP status failures and IO errors raised here are caught below and shown in a
            ' message box.
            Await DownloadFileAsync(fileUrl, savePath)
            MsgBox("Download success: " & savePath)


        Catch ex As Exception
            MsgBox("Download error: " & ex.Message)
        End Try
    End Function

    Private Async Function DownloadFileAsync(fileUrl As String, savePath As String) As Task
        ' This changes the process-wide allowed TLS versions before each request.
        Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls
        ' Because the client is shared, this check keeps the key header from being added twice.
        If Not httpClient.DefaultRequestHeaders.Contains("x-api-key") Then
            httpClient.DefaultRequestHeaders.Add("x-api-key", ApiKey)
        End If

        ' ResponseHeadersRead returns once headers arrive, so the body is streamed to disk rather
        ' than buffered in memory.
        Using response = Await httpClient.GetAsync(fileUrl, HttpCompletionOption.ResponseHeadersRead)
            ' A non-success status throws before File.Create runs, so an existing cached file
            ' stays untouched.
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using fileStream = File.Create(savePath)
                    Await stream.CopyToAsync(fileStream)
                End Using
            End Using
        End Using
    End Function
End Class
