''' <summary>
''' Insists on running from a folder named Opos inside the folder the executable started from.
''' Started anywhere else, it copies itself and its .config file into that subfolder, starts the
''' copy with its own process id and path, and closes. The copy waits for the first process to end
''' and deletes the original download. It then hides this form and shows AppUpdateWindow modally,
''' and closing that window ends the application.
''' </summary>
Public Class Form1
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Not StartFromOposFolder() Then
            Close()
            Return
        End If

        DeleteOriginalDownloadFile()

        Me.Hide()
        Dim appUpdateWindow As New AppUpdateWindow
        appUpdateWindow.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen
        appUpdateWindow.ShowDialog()

        Close()
    End Sub

    Private Function StartFromOposFolder() As Boolean
        Dim currentPath As String = Application.ExecutablePath
        Dim currentDirectory As String = IO.Path.GetDirectoryName(currentPath)

        ' A case-insensitive match on the immediate folder name, as in C:\Tools\Opos\app.exe,
        ' means the executable has already been relocated.
        If String.Equals(IO.Path.GetFileName(currentDirectory), "Opos", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        Dim oposPath = IO.Path.Combine(currentDirectory, "Opos")
        Dim destinationPath = IO.Path.Combine(oposPath, IO.Path.GetFileName(currentPath))
        Try
            IO.Directory.CreateDirectory(oposPath)
            IO.File.Copy(currentPath, destinationPath, True)

            Dim currentConfigPath = currentPath & ".config"
            If IO.File.Exists(currentConfigPath) Then
                IO.File.Copy(currentConfigPath, destinationPath & ".config", True)
            End If

            Dim startInfo As New ProcessStartInfo(destinationPath) With {
                .Arguments = "--delete-source " & Process.GetCurrentProcess().Id.ToString() & " " & QuoteArgument(currentPath),
                .WorkingDirectory = oposPath,
                .UseShellExecute = True
            }
            Process.Start(startInfo)
            ' Returning False makes Form1_Load close this instance, both after a relaunch and
            ' after a failed copy.
            Return False
        Catch ex As Exception
            MessageBox.Show("ບໍ່ສາມາດຍ້າຍ ufiledownload ເຂົ້າໂຟນເດີ Opos: " & ex.Message, "OPOS Update", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub DeleteOriginalDownloadFile()
        Dim args = Environment.GetCommandLineArgs()
        ' Only a relaunch from StartFromOposFolder produces these four entries, so a normal start
        ' skips deletion.
        If args.Length <> 4 OrElse args(1) <> "--delete-source" Then
            Return
        End If

        Dim processId As Integer
        If Not Integer.TryParse(args(2), processId) Then
            Return
        End If

        Dim originalPath As String
        Try
            originalPath = IO.Path.GetFullPath(args(3))
            Dim currentDirectory = IO.Path.GetDirectoryName(Application.ExecutablePath)
            Dim parentDirectory = IO.Path.GetDirectoryName(currentDirectory)

            ' Deletes only a file with this executable's name in the parent folder. Running as
            ' C:\Tools\Opos\app.exe, that file is C:\Tools\app.exe.
            If Not String.Equals(IO.Path.GetDirectoryName(originalPath), parentDirectory, StringComparison.OrdinalIgnoreCase) OrElse
               Not String.Equals(IO.Path.GetFileName(originalPath), IO.Path.GetFileName(Application.ExecutablePath), StringComparison.OrdinalIgnoreCase) Then
                Return
            End If
        Catch
            Return
        End Try

        Try
            Using originalProcess = Process.GetProcessById(processId)
                ' GetProcessById throws ArgumentException if the launcher has already exited, and
                ' that case counts as ready.
                originalProcess.WaitForExit(10000)
            End Using
        Catch ex As ArgumentException
        End Try

        ' Ten attempts 250 ms apart cover a file still locked after exit. After the last failure,
        ' the file is left in place.
        For attempt = 1 To 10
            Try
                If IO.File.Exists(originalPath) Then
                    IO.File.Delete(originalPath)
                End If
                Exit For
            Catch ex As IO.IOException
                Threading.Thread.Sleep(250)
            Catch ex As UnauthorizedAccessException
                Threading.Thread.Sleep(250)
            End Try
        Next
    End Sub

    Private Function QuoteArgument(value As String) As String
        Return """" & value & """"
    End Function

End Class
