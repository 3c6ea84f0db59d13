Imports System.IO
Imports System.IO.Compression
Imports IWshRuntimeLibrary
Imports System.Net
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class ufiledownload
    Dim apiUrl As String
    Dim hasCodeRun As Boolean = False
    Dim folderfile As String
    Dim folderserver As String
    Dim sumsizefile As Long
    Dim icount As Double = 0
    Dim cancelboolean As Boolean = False
    ''' <summary>
    ''' Stops every running process whose name is in the list below, because the update later
    ''' overwrites or renames the executables of those apps in the working folder. CloseMainWindow
    ''' first asks each app to close on its own; Kill then ends it.
    ''' </summary>
    Sub APPTASKAPP()
        Dim processnames() As String = {"Telviro", "TelviroPlus", "Uposcsr", "Update", "Uposonline", "usvres"}
        For Each processName As String In processnames
            Dim processes() As Process = Process.GetProcessesByName(processName)
            If processes.Length > 0 Then
                For Each proc As Process In processes
                    proc.CloseMainWindow()
                    ' Kill fails when the app has already closed, or is closing, on the request above.
                    Try
                        proc.Kill()
                    Catch ex As InvalidOperationException
                    Catch ex As Win32Exception
                    End Try
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs when the form opens. It stops the running apps, clears the cancel flag, and makes sure
    ''' Newtonsoft.Json.dll is in the working folder. checkdomain.loadcheck runs only after that
    ''' file is present.
    ''' </summary>
    Private Sub ufiledownload_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        APPTASKAPP()
        cancelboolean = False
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        ' Path.Combine with a single argument returns it unchanged, so DRICTORY is the process's
        ' current working directory. Every local path in this class is built from it.
        mvariable.DRICTORY = IO.Path.Combine(System.IO.Directory.GetCurrentDirectory)
        If System.IO.File.Exists(IO.Path.Combine(mvariable.DRICTORY, "Newtonsoft.Json.dll")) = True Then
            Dim cdomain As New checkdomain
            cdomain.loadcheck()
        Else
            ' In this branch the FTP host, port and credentials are written into mvariable.
            ' LOADVALUEDATA, downloadfile and DownloadFileFromFTP all read those values later to
            ' build their requests.
            mvariable.ftpstrip = "updates.example"
            mvariable.ftpstrport = "21"
            mvariable.ftpstruser = "YOUR_FTP_USER"
            mvariable.ftpstrpass = "YOUR_FTP_PASSWORD"

            Dim ftpServer As String = "ftp://updates.example:21/uposlab/Newtonsoft.Json.dll"
            Dim localFilePath As String = mvariable.DRICTORY & "\Newtonsoft.Json.dll"
            Dim ftpUsername As String = mvariable.ftpstruser
            Dim ftpPassword As String = mvariable.ftpstrpass

            Dim ftpRequest As FtpWebRequest = DirectCast(WebRequest.Create(ftpServer), FtpWebRequest)
            ftpRequest.Method = WebRequestMethods.Ftp.DownloadFile
            ftpRequest.Credentials = New NetworkCredential(ftpUsername, ftpPassword)

            Using ftpResponse As FtpWebResponse = DirectCast(ftpRequest.GetResponse(), FtpWebResponse)
                Using ftpStream As Stream = ftpResponse.GetResponseStream()
                    ' FileMode.Create replaces any existing copy of the library. The loop then
                    ' copies the response until Read returns 0.
                    Using outStream As New FileStream(localFilePath, FileMode.Create)
                        Dim buffer(1024) As Byte
                        Dim bytesRead As Integer
                        Do
                            bytesRead = ftpStream.Read(buffer, 0, buffer.Length)
                            If bytesRead > 0 Then
                                outStream.Write(buffer, 0, bytesRead)
                            End If
                        Loop While bytesRead > 0
                    End Using
                End Using
                Dim cdomain As New checkdomain
                cdomain.loadcheck()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Closing the form by any route sets the cancel flag. A download in progress checks the flag
    ''' before each read and stops.
    ''' </summary>
    Private Sub ufiledownload_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        cancelboolean = True
    End Sub
    ''' <summary>
    ''' Checks the installed version against the server's version text and starts the update when
    ''' they differ. hasCodeRun is set only after a successful check, so a later click does nothing.
    ''' A WebException exits the whole application instead.
    ''' </summary>
    Sub LOADVALUEDATA()
        If Not hasCodeRun Then
            mvariable.DRICTORY = IO.Path.Combine(System.IO.Directory.GetCurrentDirectory)
            Dim exePath = mvariable.DRICTORY & "\Telviro.exe"
            Dim client As New WebClient
            client.Credentials = New NetworkCredential(mvariable.ftpstruser, mvariable.ftpstrpass)
            Try
                Dim contents As Byte() = client.DownloadData("ftp://" & mvariable.ftpstrip & ":" & mvariable.ftpstrport & "/uposlab/readmeversoin.txt")
                ' The text is decoded as UTF-8, then a byte-order mark and CR/LF are trimmed from
                ' both ends so the line can be compared exactly. Spaces and tabs are not trimmed.
                Dim docsd As String = System.Text.Encoding.UTF8.GetString(contents).Trim(ChrW(&HFEFF), ControlChars.Cr, ControlChars.Lf)
                Dim Myver As String = ""
                ' If Telviro.exe is missing, Myver stays "". Any non-empty server version then
                ' differs from it, and the update starts.
                If System.IO.File.Exists(IO.Path.Combine(mvariable.DRICTORY, "Telviro.exe")) Then
                    Dim eccit As FileVersionInfo = FileVersionInfo.GetVersionInfo(exePath)
                    Myver = eccit.FileVersion
                End If
                If Myver = docsd Then
                    LabelX1.Text = "Your App is last version."
                    btncancel.Text = "OK"
                Else
                    btncancel.Text = "Cancel"
                    LabelX1.Text = "the new last build " & docsd & " of Telviro is available. Your version build is " & Myver & " do you want to instal the new version now?"
                    ' Lets the label repaint before BtnSave_Click runs the whole download on the
                    ' UI thread.
                    Application.DoEvents()
                    BtnSave_Click()
                End If
            Catch webex As WebException
                Application.Exit()
                Return
            End Try
            hasCodeRun = True
        End If
    End Sub
    ''' <summary>
    ''' Late-bound WScript.Shell. CreateShortcut on an existing .lnk path loads that shortcut
    ''' without saving it, so TargetPath reads its current target.
    ''' </summary>
    Private Function GetShortcutTarget(shortcutPath As String) As String
        Dim shell As Object = CreateObject("WScript.Shell")
        Dim shortcut As Object = shell.CreateShortcut(shortcutPath)
        Return shortcut.TargetPath
    End Function
    ''' <summary>
    ''' Deletes every .lnk file on the current user's desktop whose name starts with "Telviro". That
    ''' prefix also matches TelviroPlus.lnk. ReNAMEFILE recreates a shortcut only for an executable
    ''' it has just moved into place.
    ''' </summary>
    Private Sub DeleteShortcutFromDesktop()
        ' Get the desktop path
        Dim desktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim files As String() = Directory.GetFiles(desktopPath)
        For Each desktopFile As String In files
            ' Check if the file is a shortcut (extension .lnk)
            Dim shortcut As New FileInfo(desktopFile)
            ' ToLower lets ".LNK" match as well. StartsWith below stays case-sensitive.
            If shortcut.Extension.ToLower() = ".lnk" Then
                ' Get the file name
                Dim shortcutFileName As String = shortcut.Name
                Dim shortcutFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & shortcutFileName
                ' Delete the shortcut file
                If shortcutFileName.StartsWith("Telviro") Then
                    If File.Exists(shortcutFilePath) Then
                        File.Delete(shortcutFilePath)
                    End If
                ElseIf shortcutFileName.StartsWith("Telviro") Then
                    If File.Exists(shortcutFilePath) Then
                        File.Delete(shortcutFilePath)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs the update in four steps. It lists the server tree into ListView1, creates the local
    ''' subfolders, downloads each listed file that needs it, then hands over to ReNAMEFILE. Each
    ''' item's columns are the name, the size in kB and the folder relative to /uposlab.
    ''' </summary>
    Private Sub BtnSave_Click()
        prgbar.Value = 0
        prgbar.Text = prgbar.Value & "%"
        lbldiv.Text = ""
        icount = 0
        sumsizefile = 0
        ListView1.Items.Clear()
        downloadfile()
        ' A failed listing cancels the update before any file is written.
        If cancelboolean = True Then Return
        ' All subfolders are created before any file is written, because DownloadFileFromFTP
        ' writes straight into them. CreateDirectory also makes missing parents, so "data/img"
        ' creates both levels.
        For Each item As ListViewItem In ListView1.Items
            ' An empty folder column marks a file in the root of /uposlab.
            If item.SubItems(2).Text = "" Then

            Else
                If Directory.Exists(mvariable.DRICTORY & "\" & item.SubItems(2).Text) Then
                Else
                    Directory.CreateDirectory(mvariable.DRICTORY & "\" & item.SubItems(2).Text)
                End If
            End If
        Next
        For Each item As ListViewItem In ListView1.Items
            lblfile.Text = item.SubItems(0).Text
            If item.SubItems(2).Text = "" Then
                Dim filePath As String
                filePath = Path.Combine(mvariable.DRICTORY, item.SubItems(0).Text)
                ' These executables are downloaded again whether or not a local copy exists.
                If item.SubItems(0).Text = "Telviro.exe" Or item.SubItems(0).Text = "TelviroPlus.exe" Or item.SubItems(0).Text = "update.exe" Or item.SubItems(0).Text = "Uposcsr.exe" Or item.SubItems(0).Text = "uposonline.exe" Or item.SubItems(0).Text = "usvres.exe" Then
                    DownloadFileFromFTP(item.SubItems(0).Text, "")
                Else
                    ' An existing non-executable file is not fetched again; only its size is added
                    ' to the progress. For example, a listed size of 2 kB adds 2000 to icount. The
                    ' bar then shows icount*100/sumsizefile.
                    If System.IO.File.Exists(filePath) Then
                        Dim filesize As Long = sumsizefile
                        icount += Val(item.SubItems(1).Text) * 1000
                        prgbar.Value = String.Format("{0}", icount * 100 / filesize)
                        prgbar.Text = prgbar.Value & "%"
                        Dim dblSumMb As Double = (filesize / 1000 ^ 2)
                        Dim strSumMb As String
                        ' Whole megabytes are shown without decimals, others with one. 3,000,000
                        ' bytes shows "3" and 2,500,000 shows "2.5".
                        If Math.Floor(filesize / 1000 ^ 2) <> (filesize / 1000 ^ 2) Then
                            strSumMb = dblSumMb.ToString("N1")
                        Else
                            strSumMb = dblSumMb.ToString("N0")
                        End If
                        Dim toatlsize1 As String = strSumMb
                        Dim dblSumMb1 As Double = (icount / 1000 ^ 2)
                        Dim strSumMb1 As String
                        If Math.Floor(icount / 1000 ^ 2) <> (icount / 1000 ^ 2) Then
                            strSumMb1 = dblSumMb1.ToString("N1")
                        Else
                            strSumMb1 = dblSumMb1.ToString("N0")
                        End If
                        Dim toatlsize As String = strSumMb1
                        lblvalue.Text = toatlsize & " to " & toatlsize1 & "Mb"
                    Else
                        ' Clearing both prefixes makes DownloadFileFromFTP use the root of
                        ' /uposlab and the root of DRICTORY.
                        folderfile = ""
                        folderserver = ""
                        DownloadFileFromFTP(item.SubItems(0).Text, "")
                    End If
                End If
            Else
                Dim filePath As String
                filePath = Path.Combine(mvariable.DRICTORY & "\" & item.SubItems(2).Text, item.SubItems(0).Text)
                If System.IO.File.Exists(filePath) Then
                    Dim filesize As Long = sumsizefile
                    icount += Val(item.SubItems(1).Text) * 1000
                    prgbar.Value = String.Format("{0}", icount * 100 / filesize)
                    prgbar.Text = prgbar.Value & "%"
                    Dim dblSumMb As Double = (filesize / 1000 ^ 2)
                    Dim strSumMb As String
                    If Math.Floor(filesize / 1000 ^ 2) <> (filesize / 1000 ^ 2) Then
                        strSumMb = dblSumMb.ToString("N1")
                    Else
                        strSumMb = dblSumMb.ToString("N0")
                    End If
                    Dim toatlsize1 As String = strSumMb
                    Dim dblSumMb1 As Double = (icount / 1000 ^ 2)
                    Dim strSumMb1 As String
                    If Math.Floor(icount / 1000 ^ 2) <> (icount / 1000 ^ 2) Then
                        strSumMb1 = dblSumMb1.ToString("N1")
                    Else
                        strSumMb1 = dblSumMb1.ToString("N0")
                    End If
                    Dim toatlsize As String = strSumMb1
                    lblvalue.Text = toatlsize & " to " & toatlsize1 & "Mb"
                Else
                    ' DownloadFileFromFTP reads these fields rather than its folder argument, so
                    ' they must be set before each call. For the folder "data/img", they become
                    ' "/data/img" and "\data/img".
                    folderserver = "/" & item.SubItems(2).Text
                    folderfile = "\" & item.SubItems(2).Text
                    DownloadFileFromFTP(item.SubItems(0).Text, item.SubItems(2).Text & "/")
                End If
            End If
        Next
        ' Skipped files are counted in kB times 1000, which is less than their real bytes; 2048
        ' bytes counts as 2000. The bar can therefore end just short, and 98 or more is shown as
        ' 100.
        If cancelboolean = False Then
            If Val(prgbar.Value) >= 98 Then
                prgbar.Value = 100
                prgbar.Text = prgbar.Value & "%"
            End If
            ReNAMEFILE()
        End If
    End Sub
    ''' <summary>
    ''' Finishes the update. It removes the desktop shortcuts and moves each installed executable
    ''' aside under a timestamped name. Each staged "2" copy is then moved into its place, shortcuts
    ''' are recreated, a settings row is written and update.exe is started.
    ''' </summary>
    Sub ReNAMEFILE()
        DeleteShortcutFromDesktop()
        ' The old copy must be moved away first, because File.Move fails when the destination
        ' exists. The dd_MM_yyyy_HH_mm_ss_ prefix gives each archived copy a name that is distinct
        ' to the second.
        If System.IO.File.Exists(IO.Path.Combine(mvariable.DRICTORY, "Telviro.exe")) Then
            Dim filingfile As String = mvariable.DRICTORY & "\Telviro.exe"
            System.IO.File.Move(filingfile, IO.Path.Combine(Path.GetDirectoryName(filingfile), DateTime.Now.ToString("dd_MM_yyyy_HH_mm_ss_") & "DPOS.exe"))
        End If

        ' Telviro2.exe exists only if DownloadFileFromFTP staged it in this run or an earlier one.
        ' Only then does it become Telviro.exe and get a new desktop shortcut.
        If System.IO.File.Exists(IO.Path.Combine(mvariable.DRICTORY, "Telviro2.exe")) Then
            Dim filingfile As String = mvariable.DRICTORY & "\Telviro2.exe"
            System.IO.File.Move(filingfile, IO.Path.Combine(Path.GetDirectoryName(filingfile), "Telviro.exe"))
            Dim shortcutTargetPath As String = mvariable.DRICTORY & "\Telviro.exe"
            Dim myDesktopFolderPath As System.String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Dim filepass = Path.Combine(myDesktopFolderPath, "Telviro.lnk")
            Dim shortcutWorkingDirectory As String = mvariable.DRICTORY
            Dim shortcutDescription As String = " website: updates.example"
            Dim shell As New WshShell()
            Dim shortcut As IWshShortcut = shell.CreateShortcut(filepass)
            shortcut.TargetPath = shortcutTargetPath
            shortcut.WorkingDirectory = shortcutWorkingDirectory
            shortcut.Description = shortcutDescription
            shortcut.Save()
            ' Release COM objects
            Runtime.InteropServices.Marshal.ReleaseComObject(shortcut)
            Runtime.InteropServices.Marshal.ReleaseComObject(shell)
        End If

        If System.IO.File.Exists(IO.Path.Combine(mvariable.DRICTORY, "TelviroPlus.exe")) Then
            Dim filingfile As String = mvariable.DRICTORY & "\TelviroPlus.exe"
            System.IO.File.Move(filingfile, IO.Path.Combine(Path.GetDirectoryName(filingfile), DateTime.Now.ToString("dd_MM_yyyy_HH_mm_ss_") & "DPOSPOS.exe"))
        End If

        If System.IO.File.Exists(IO.Path.Combine(mvariable.DRICTORY, "TelviroPlus2.exe")) Then
            Dim filingfile As String = mvariable.DRICTORY & "\TelviroPlus2.exe"
            System.IO.File.Move(filingfile, IO.Path.Combine(Path.GetDirectoryName(filingfile), "TelviroPlus.exe"))
            Dim shortcutTargetPath As String = mvariable.DRICTORY & "\TelviroPlus.exe"
            Dim myDesktopFolderPath As System.String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Dim filepass = Path.Combine(myDesktopFolderPath, "TelviroPlus.lnk")
            Dim shortcutWorkingDirectory As String = mvariable.DRICTORY
            Dim shortcutDescription As String = " website: updates.example"
            Dim shell As New WshShell()
            Dim shortcut As IWshShortcut = shell.CreateShortcut(filepass)
            shortcut.TargetPath = shortcutTargetPath
            shortcut.WorkingDirectory = shortcutWorkingDirectory
            shortcut.Description = shortcutDescription
            shortcut.Save()
            ' Release COM objects
            Runtime.InteropServices.Marshal.ReleaseComObject(shortcut)
            Runtime.InteropServices.Marshal.ReleaseComObject(shell)
        End If

        If System.IO.File.Exists(IO.Path.Combine(mvariable.DRICTORY, "update.exe")) Then
            Dim filingfile As String = mvariable.DRICTORY & "\update.exe"
            System.IO.File.Move(filingfile, IO.Path.Combine(Path.GetDirectoryName(filingfile), DateTime.Now.ToString("dd_MM_yyyy_HH_mm_ss_") & "update.exe"))
        End If
        ' update2.exe becomes update.exe, so the Process.Start below launches the downloaded copy
        ' when there is one.
        If System.IO.File.Exists(IO.Path.Combine(mvariable.DRICTORY, "update2.exe")) Then
            Dim filingfile As String = mvariable.DRICTORY & "\update2.exe"
            System.IO.File.Move(filingfile, IO.Path.Combine(Path.GetDirectoryName(filingfile), "update.exe"))
        End If
        ' |DataDirectory| is resolved by ADO.NET to the application's data directory.
        Dim oledbcn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Setting.mdb")
        Dim da As New OleDb.OleDbDataAdapter("UPDATE tbl_dbCnn SET Serial='True',Cur='BF' WHERE ID='10'", oledbcn)
        ' Fill executes the adapter's command, here an UPDATE that returns no rows. It opens the
        ' closed connection for the call and closes it afterwards.
        da.Fill(mvariable.ds, "tbl_dbCnn")
        Process.Start(mvariable.DRICTORY & "\update.exe")
        ' Closing the form fires FormClosing, which sets cancelboolean; nothing checks it after
        ' this point.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Lists /uposlab plus the relative folder held in lbldiv.Text, then calls itself for each
    ''' subfolder. Files go into ListView1, which keeps growing across all levels; subfolders go
    ''' into ListView2, which holds only the current level. Each file's exact byte size is added to
    ''' sumsizefile.
    ''' </summary>
    Sub downloadfile()
        Dim ftpServer As String = "ftp://" & mvariable.ftpstrip & ":" & mvariable.ftpstrport & "/uposlab/" & lbldiv.Text
        Dim ftpUsername As String = mvariable.ftpstruser
        Dim ftpPassword As String = mvariable.ftpstrpass
        Dim ftpRequest As FtpWebRequest = DirectCast(WebRequest.Create(ftpServer), FtpWebRequest)
        ftpRequest.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        ftpRequest.Credentials = New NetworkCredential(ftpUsername, ftpPassword)

        Dim ftpResponse As FtpWebResponse = Nothing
        Try
            ftpResponse = DirectCast(ftpRequest.GetResponse(), FtpWebResponse)
            Dim ftpStream As Stream = ftpResponse.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(ftpStream)

            ListView2.Items.Clear()

            ' Each line is read as whitespace-separated fields: date, time, either a size or
            ' "<DIR>", then the name. Lines with fewer than four fields, or with a size that does
            ' not parse, are reported and skipped while the listing goes on.
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                Dim parts() As String = line.Split(New Char() {" "C}, StringSplitOptions.RemoveEmptyEntries)

                If parts.Length >= 4 Then
                    ' The name is joined from the fourth field on, so names with spaces survive.
                    ' Runs of spaces inside a name come back as a single space.
                    Dim itemName As String = String.Join(" ", parts, 3, parts.Length - 3)
                    If parts(2) = "<DIR>" Then
                        Dim lvi As New ListViewItem(itemName)
                        lvi.SubItems.Add("<DIR>")
                        ListView2.Items.Add(lvi)
                    Else
                        Dim fileSize As Long = 0
                        If Long.TryParse(parts(2), fileSize) Then
                            ' CLng rounds half to even. 1536 bytes gives 2 kB, and 2560 bytes also
                            ' gives 2 kB.
                            Dim fileSizeInKB As Long = CLng(fileSize / 1024)
                            sumsizefile = sumsizefile + fileSize
                            Dim lvi As New ListViewItem(itemName)
                            lvi.SubItems.Add(fileSizeInKB.ToString())
                            lvi.SubItems.Add(lbldiv.Text)
                            ListView1.Items.Add(lvi)
                        Else
                            MessageBox.Show("Error parsing file size for line: " & line)
                        End If
                    End If
                Else
                    MessageBox.Show("Unexpected directory listing format: " & line)
                End If
            End While

            ftpResponse.Close()
            reader.Close()
        Catch ex As Exception
            If ftpResponse IsNot Nothing Then ftpResponse.Close()
            ' Without the full list the update would install only part of it, so it is cancelled;
            ' ListView2 still holds the parent's folders, which would be walked again without end.
            cancelboolean = True
            MessageBox.Show("Error: " & ex.Message)
            Return
        End Try
        Dim parentfolder As String = lbldiv.Text
        ' Each nested call refills ListView2, so this folder's subfolders are walked from a copy.
        Dim folders(ListView2.Items.Count - 1) As ListViewItem
        ListView2.Items.CopyTo(folders, 0)
        For Each item As ListViewItem In folders
            If item.SubItems(1).Text = "<DIR>" Then
                ' The child path is built from the saved parent, not from lbldiv.Text, which the
                ' previous nested call has changed. With parent "data" and child "img" it becomes
                ' "data/img"; at the root it is just "img".
                lbldiv.Text = If(parentfolder = "", "", parentfolder & "/") & item.SubItems(0).Text
                downloadfile()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Downloads one file from /uposlab plus folderserver into DRICTORY plus folderfile. Progress
    ''' is updated after every 1 KB block. The local file name is swapped to a staging name for
    ''' three executables.
    ''' </summary>
    Private Sub DownloadFileFromFTP(filename As String, folder As String)
        ' For example, folderserver "/data/img" and filename "a.png" give the server path
        ' "/uposlab/data/img/a.png".
        Dim ftpserverfolder As String = "/uposlab" & folderserver & "/" & filename

        ' Get the file size before downloading
        Dim ftpsize As Long
        Dim sizeRequest As FtpWebRequest = DirectCast(WebRequest.Create("ftp://" & mvariable.ftpstrip & ":" & mvariable.ftpstrport & ftpserverfolder), FtpWebRequest)
        sizeRequest.Credentials = New NetworkCredential(mvariable.ftpstruser, mvariable.ftpstrpass)
        sizeRequest.Method = WebRequestMethods.Ftp.GetFileSize
        sizeRequest.UseBinary = True
        Dim sizeresponse As FtpWebResponse = DirectCast(sizeRequest.GetResponse(), FtpWebResponse)
        ftpsize = sizeresponse.ContentLength
        ' The file's own size is replaced by the total from the listing. icount counts bytes
        ' across the whole update, so the percentage and the "to" figure describe the full update
        ' rather than this one file.
        ftpsize = sumsizefile
        sizeresponse.Close()

        ' These three are written under a "2" name and put in place by ReNAMEFILE. Uposcsr.exe,
        ' uposonline.exe and usvres.exe are written directly under their own names.
        If filename = "Telviro.exe" Then
            filename = "Telviro2.exe"
        ElseIf filename = "TelviroPlus.exe" Then
            filename = "TelviroPlus2.exe"
        ElseIf filename = "update.exe" Then
            filename = "update2.exe"
        End If

        Dim localFilePath As String = mvariable.DRICTORY & folderfile & "\" & filename
        Dim ftpRequest As FtpWebRequest = DirectCast(WebRequest.Create("ftp://" & mvariable.ftpstrip & ":" & mvariable.ftpstrport & ftpserverfolder), FtpWebRequest)
        ftpRequest.Credentials = New NetworkCredential(mvariable.ftpstruser, mvariable.ftpstrpass)
        ftpRequest.Method = WebRequestMethods.Ftp.DownloadFile

        Dim ftpResponse As FtpWebResponse = DirectCast(ftpRequest.GetResponse(), FtpWebResponse)
        Dim ftpStream As Stream = ftpResponse.GetResponseStream()

        ' FileMode.Create truncates any existing local file of that name.
        Dim outStream As New FileStream(localFilePath, FileMode.Create)
        Dim buffer(1023) As Byte
        Dim bytesRead As Integer

        ' The file and the connection are closed even when a read or write fails. A file cut short by
        ' that or by a cancel is removed: the next update fetches only the files that are missing.
        Dim finished As Boolean = False
        Try
            Do
                ' The flag is tested before every read. Cancel or closing the form can set it
                ' during the DoEvents call below.
                If cancelboolean = True Then
                    Exit Do
                End If
                bytesRead = ftpStream.Read(buffer, 0, buffer.Length)
                If bytesRead > 0 Then
                    outStream.Write(buffer, 0, bytesRead)
                    icount += bytesRead

                    ' For example, with icount at 5,000,000 and a total of 20,000,000 bytes, this
                    ' gives 25.
                    prgbar.Value = String.Format("{0}", icount * 100 / ftpsize)
                    prgbar.Text = prgbar.Value & "%"
                    Dim dblSumMb As Double = (ftpsize / 1000 ^ 2)
                    Dim strSumMb As String
                    If Math.Floor(ftpsize / 1000 ^ 2) <> (ftpsize / 1000 ^ 2) Then
                        strSumMb = dblSumMb.ToString("N1")
                    Else
                        strSumMb = dblSumMb.ToString("N0")
                    End If
                    Dim toatlsize1 As String = strSumMb
                    Dim dblSumMb1 As Double = (icount / 1000 ^ 2)
                    Dim strSumMb1 As String
                    If Math.Floor(icount / 1000 ^ 2) <> (icount / 1000 ^ 2) Then
                        strSumMb1 = dblSumMb1.ToString("N1")
                    Else
                        strSumMb1 = dblSumMb1.ToString("N0")
                    End If
                    Dim toatlsize As String = strSumMb1
                    lblvalue.Text = toatlsize & " to " & toatlsize1 & "Mb"
                    ' Processes pending UI messages so the progress repaints and the Cancel button
                    ' and form closing can respond. The download itself runs on the UI thread.
                    Application.DoEvents()
                End If
            Loop While bytesRead > 0
            finished = Not cancelboolean
        Finally
            outStream.Close()
            ftpStream.Close()

            ftpResponse.Close()
            If Not finished Then File.Delete(localFilePath)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the cancel flag, which the download loop checks, and then closes the form. When the
    ''' label reads "OK", the same handler simply closes it.
    ''' </summary>
    Private Sub btncancel_Click(sender As Object, e As EventArgs) Handles btncancel.Click
        cancelboolean = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts the version check, and with it any update.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        LOADVALUEDATA()
    End Sub
End Class
