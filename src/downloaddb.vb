' Downloads a zip named after the given file from the Caches folder of an FTP server into a local
' folder, showing progress on the ufiledownloaddb form. It first asks the server for the file
' size, then streams the file in 1 KB chunks on the calling thread, calling Application.DoEvents
' so the form keeps repainting. The byte counter and the cancel flag are fields, so they outlive a
' single call, and the loop reads the flag before each chunk.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Net

Public Class downloaddb

    Dim hasCodeRun As Boolean = False
    Dim folderfile, folderserver As String
    Dim sumsizefile As Long
    ''' <summary>
    ''' Running total of bytes written, divided by the file size to get the percentage.
    ''' </summary>
    Dim icount As Double = 0
    ''' <summary>
    ''' Checked before every read; once True the loop stops and the partial file is closed, not
    ''' deleted.
    ''' </summary>
    Dim cancelboolean As Boolean = False


    ''' <summary>
    ''' Overwrites the FTP fields in mvariable with the CacheFtp settings of the config file, so
    ''' settings loaded by checkdomain are not used here. A failure is shown in lblvalue.
    ''' </summary>
    Public Sub DownloadFileFromFTP(ByVal filename As String, ByVal disklocal As String)
        mvariable.ftpstrip = System.Configuration.ConfigurationManager.AppSettings("CacheFtpHost")
        mvariable.ftpstrport = 21
        mvariable.ftpstruser = System.Configuration.ConfigurationManager.AppSettings("CacheFtpUser")
        mvariable.ftpstrpass = System.Configuration.ConfigurationManager.AppSettings("CacheFtpPassword")
        ' For filename "stock" this gives "/Caches/stock.zip", so the URI ends in
        ' ":21/Caches/stock.zip".
        Dim path = "/" & "Caches" & "/" & filename & ".zip"
        Dim uri As New Uri("ftp://" & mvariable.ftpstrip & ":" & mvariable.ftpstrport & path)

        Dim writer As IO.FileStream = Nothing
        Dim Response As Net.FtpWebResponse = Nothing
        Try
            ' Get the total size of the file
            Dim sizeRequest As FtpWebRequest = FtpWebRequest.Create(uri)

            sizeRequest.Credentials = New NetworkCredential(mvariable.ftpstruser, mvariable.ftpstrpass)
            sizeRequest.Method = WebRequestMethods.Ftp.GetFileSize
            sizeRequest.UseBinary = True
            Dim sizeResponse As FtpWebResponse = sizeRequest.GetResponse
            ' The SIZE reply gives the total in bytes, the denominator for every progress figure
            ' below; this connection is closed before the download opens a second one.
            Dim size As Long = sizeResponse.ContentLength
            sizeResponse.Close()
            Application.DoEvents()

            ' Now, download the file
            Dim savepath As String = disklocal + "\" + DateTime.Now.ToString("ddMMyyy_HHmmss_") + filename + ".zip"
            ' The saved name is disklocal, a backslash, a ddMMyyy_HHmmss_ time stamp, the file
            ' name and ".zip", so repeated downloads get distinct names unless started within the
            ' same second.
            Dim request As Net.FtpWebRequest = Net.FtpWebRequest.Create("ftp://" & mvariable.ftpstrip & ":" & mvariable.ftpstrport & path)
            request.Credentials = New Net.NetworkCredential(mvariable.ftpstruser, mvariable.ftpstrpass)
            request.Method = Net.WebRequestMethods.Ftp.DownloadFile
            Response = request.GetResponse
            Dim reader As IO.Stream = Response.GetResponseStream
            ' FileMode.Create replaces any file already at that path.
            writer = New IO.FileStream(savepath, IO.FileMode.Create)
            Dim buffer(1023) As Byte
            Dim bytesRead As Integer

            Do
                If cancelboolean = True Then
                    Exit Do
                End If


                ' Read returns 0 at end of stream, which skips the block below and ends the loop.
                bytesRead = reader.Read(buffer, 0, buffer.Length)
                With ufiledownloaddb
                    If bytesRead > 0 Then
                        writer.Write(buffer, 0, bytesRead)
                        ' Update progress
                        icount += bytesRead

                        ' With size 2,000,000 and icount 500,000 this gives 25, shown as "25%".
                        .prgbar.Value = $"{icount * 100.0 / size}"
                        .prgbar.Text = .prgbar.Value & "%"
                        ' Sizes are in decimal megabytes, with one decimal unless whole: 2,500,000
                        ' bytes show as "2.5" and 2,000,000 as "2".
                        Dim strtotalsize As String = If((Math.Floor(size / 1000000.0) <> (size / 1000000.0)), (size / 1000000.0).ToString("N1"), (size / 1000000.0).ToString("N0"))
                        Dim strcurrentdownload As String = If((Math.Floor(icount / 1000000.0) <> (icount / 1000000.0)), (icount / 1000000.0).ToString("N1"), (icount / 1000000.0).ToString("N0"))
                        .lblvalue.Text = strcurrentdownload & " to " & strtotalsize & "Mb"

                        ' Lets the form repaint and react between chunks, since this loop
                        ' otherwise holds the calling thread.
                        Application.DoEvents()

                    End If
                End With
            Loop While bytesRead > 0

            ' Close file 
            writer.Close()
            ' Also reached after a cancel, so the partial file stays on disk.
            reader.Close()
            Response.Close()
        Catch ex As Exception
            ' Closing the response closes its stream too; a partly written zip is removed.
            If writer IsNot Nothing Then
                writer.Close()
                ' writer.Name is the full path, so the file opened above is the one removed.
                IO.File.Delete(writer.Name)
            End If
            If Response IsNot Nothing Then Response.Close()
            ' Only the message reaches the user; the exception is not rethrown.
            ufiledownloaddb.lblvalue.Text = "Error: " & ex.Message
        End Try




    End Sub


End Class
