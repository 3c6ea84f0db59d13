Imports System.IO
Imports System.Net.Http
Imports System.Windows
Imports Newtonsoft.Json

''' <summary>
''' Checks the POS API for new OPOS and OPOSPlus builds, downloads the ones the user accepts (or that
''' are no longer supported), refreshes the desktop shortcuts and closes.
''' </summary>
Public Class AppUpdateWindow

    ''' <summary>
    ''' Runs the whole check when the window loads: it reads the version list with the API key
    ''' header, updates OPOS and then OPOSPlus over one shared HttpClient, and then rebuilds the
    ''' shortcuts. Any exception is logged and shown in a dialog, and the window closes whether the
    ''' check succeeded or failed.
    ''' </summary>
    Private Async Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            ' DRICTORY must be set first, because the exe paths, the shortcut folder and the error
            ' log (which wirtetxtlogerror writes under DRICTORY's errorlog folder) are all built
            ' from it.
            Security_Cryptography.DRICTORY = Path.GetDirectoryName(Forms.Application.ExecutablePath)
            Using client As New HttpClient()
                client.DefaultRequestHeaders.Add("x-api-key", ApiKey)
                Dim json As String = Await client.GetStringAsync(apiUrl & "/api/pos/version")
                ' Only the first item of the answer is used.
                Dim item As VersionItem = JsonConvert.DeserializeObject(Of VersionResponse)(json).version(0)

                ' Each call is awaited before the next starts, so the dialog and the progress bar
                ' never serve two downloads at once.
                Await UpdatePlatformAsync(client, item, item.opos, "OPOS.exe")
                Await UpdatePlatformAsync(client, item, item.oposplus, "OPOSPlus.exe")
            End Using

            Dim shortcut As New AppShortcut
            shortcut.CreateOrReplaceShortcuts(Security_Cryptography.DRICTORY)
        Catch ex As Exception
            wirtetxtlogerror(ex.ToString())
            CustomConfirmDialog.Show(Me, ex.Message, "", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Close()
    End Sub

    Private Async Function UpdatePlatformAsync(client As HttpClient, item As VersionItem, platform As VersionPlatform, exeName As String) As Task
        Dim exePath As String = Path.Combine(Security_Cryptography.DRICTORY, exeName)
        ' A missing exe, or one without a file version, counts as older than any release.
        Dim installed As Version = Nothing
        If File.Exists(exePath) Then
            Version.TryParse(FileVersionInfo.GetVersionInfo(exePath).FileVersion, installed)
        End If
        ' New Version throws on a malformed version string, and that exception reaches the Catch
        ' in Window_Loaded.
        If installed IsNot Nothing AndAlso installed >= New Version(platform.latest_version) Then
            Return
        End If

        Dim message As String = "ມີເວີຊັນໃໝ່ " & exeName & " " & platform.latest_version & vbCrLf & item.release_notes
        Dim answer As MessageBoxResult
        If installed Is Nothing OrElse installed < New Version(platform.min_supported_version) Then
            answer = CustomConfirmDialog.Show(Me, message, "", MessageBoxButton.OK)
        Else
            answer = CustomConfirmDialog.Show(Me, message, "", MessageBoxButton.YesNo)
        End If
        ' Any other answer, such as No, skips this platform and leaves its exe untouched.
        If answer <> MessageBoxResult.Yes AndAlso answer <> MessageBoxResult.OK Then
            Return
        End If

        TxtStatus.Text = "ກຳລັງດາວໂຫລດ " & exeName
        PrgDownload.Value = 0
        ' ResponseHeadersRead returns once the headers arrive, so the body is streamed and the
        ' progress can move during a large download.
        Using response = Await client.GetAsync(platform.store_url, HttpCompletionOption.ResponseHeadersRead)
            response.EnsureSuccessStatusCode()
            ' When the server sends no Content-Length, total stays 0, the bar does not move in the
            ' loop, and it jumps to 100 at the end.
            Dim total As Long = If(response.Content.Headers.ContentLength, 0L)
            Using stream = Await response.Content.ReadAsStreamAsync()
                ' File.Create overwrites the installed exe in place, and the bytes are written to
                ' it as they arrive.
                Using fileStream = File.Create(exePath)
                    Dim buffer(8191) As Byte
                    Dim received As Long = 0
                    Dim bytesRead As Integer = Await stream.ReadAsync(buffer, 0, buffer.Length)
                    While bytesRead > 0
                        Await fileStream.WriteAsync(buffer, 0, bytesRead)
                        received += bytesRead
                        ' The / operator divides in floating point, so the bar can take fractions.
                        ' For example, 4,096,000 of 8,192,000 bytes gives 50.
                        If total > 0 Then PrgDownload.Value = received * 100 / total
                        bytesRead = Await stream.ReadAsync(buffer, 0, buffer.Length)
                    End While
                End Using
            End Using
        End Using
        ' Set after the loop so the bar ends full even when no length was known.
        PrgDownload.Value = 100
    End Function
End Class
