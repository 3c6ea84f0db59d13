Imports System.IO
Imports ufiledownload

Public Class UfiledownloadTests
    ''' <summary>
    ''' This is the stub FTP server's uposlab tree, and downloaded files are compared with it byte
    ''' for byte.
    ''' </summary>
    Private Shared ReadOnly Uposlab As String = Path.Combine(Ui.Stubs, "ftp", "uposlab")

    <Fact>
    Public Sub OpeningLoadsTheServerSettingsAndSaysTheAppIsUpToDate()
        Ui.Run(Sub(folder)
                   ' An existing Newtonsoft.Json.dll must survive the load. The last assertion
                   ' checks that it still reads "kept".
                   File.WriteAllText(Path.Combine(folder, "Newtonsoft.Json.dll"), "kept")
                   ' A copy of the server's own Telviro.exe gives a matching local version, so the
                   ' form reports that the app is up to date.
                   File.Copy(Path.Combine(Uposlab, "Telviro.exe"), Path.Combine(folder, "Telviro.exe"))
                   ' Two of the POS apps are running: both must be stopped so their files can be replaced.
                   Dim names = {"Uposcsr", "usvres"}
                   Dim running = names.Select(Function(name)
                                                   ' Copies of /bin/sleep under the app names give
                                                   ' processes that GetProcessesByName finds. The form
                                                   ' must make them exit within five seconds.
                                                   File.Copy("/bin/sleep", Path.Combine(folder, name))
                                                   Return Process.Start(Path.Combine(folder, name), "60")
                                               End Function).ToList()
                   ' The test waits until both processes are visible, so the form cannot open
                   ' before they exist.
                   Assert.True(Ui.PumpUntil(Function() names.All(Function(name) Process.GetProcessesByName(name).Any())))
                   Dim form = Global.ufiledownload.My.MyProject.Forms.ufiledownload
                   form.Show()
                   Assert.All(running, Sub(app) Assert.True(app.WaitForExit(5000)))
                   ' btncancel reading "OK" marks the end of the check. On a timeout, LabelX1's
                   ' text becomes the failure message.
                   Assert.True(Ui.PumpUntil(Function() form.btncancel.Text = "OK"), form.LabelX1.Text)
                   Assert.Equal("Your App is last version.", form.LabelX1.Text)
                   ' These server settings are loaded into mvariable during the form's load, from
                   ' the stub server's configuration.
                   Assert.Equal("Data Source=files-host.example,1433;Initial Catalog=uposdb;User Id=sa;Password=YOUR_SQL_PASSWORD;", mvariable.STRUPOSSERVER)
                   Assert.Equal("files-host.example", mvariable.ftpstrip)
                   Assert.Equal("21", mvariable.ftpstrport)
                   Assert.Equal("YOUR_FTP_USER", mvariable.ftpstruser)
                   Assert.Equal("8080", mvariable.shoppingport)
                   Assert.Equal(folder, mvariable.DRICTORY)
                   Assert.Equal("kept", File.ReadAllText(Path.Combine(folder, "Newtonsoft.Json.dll")))
                   form.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub OpeningWithAnOlderVersionDownloadsTheTreeAndReplacesTheTelviroShortcuts()
        ' TelviroPOS.lnk is the old shortcut that must be removed, a.lnk is an unrelated one that
        ' must stay, and Telviro.lnk is the one that must appear.
        Dim oldShortcut = Path.Combine(Ui.Desktop, "TelviroPOS.lnk")
        Dim otherShortcut = Path.Combine(Ui.Desktop, "a.lnk")
        Dim newShortcut = Path.Combine(Ui.Desktop, "Telviro.lnk")
        File.WriteAllText(oldShortcut, "")
        File.WriteAllText(otherShortcut, "")
        ' Telviro.lnk is deleted first, so its appearance can be waited on as the sign of
        ' progress.
        File.Delete(newShortcut)
        Try
            Ui.Run(Sub(folder)
                       Dim form = Global.ufiledownload.My.MyProject.Forms.ufiledownload
                       form.Show()
                       ' Under Mono, ReNAMEFILE stops at Marshal.ReleaseComObject right after this shortcut.
                       Assert.True(Ui.PumpUntil(Function() File.Exists(newShortcut)), form.LabelX1.Text)
                       Assert.StartsWith("the new last build 1.0.0.0 of Telviro is available.", form.LabelX1.Text)

                       ' Each row joins the name, the size column and the subfolder. Root files
                       ' come first, then subfolders with their relative paths.
                       Dim rows = form.ListView1.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text & "|" & item.SubItems(1).Text & "|" & item.SubItems(2).Text)
                       ' CLng rounds to the nearest whole number with ties to even. For example,
                       ' 1536 bytes gives 1.5 and becomes 2, and 2560 bytes gives 2.5 and also
                       ' becomes 2.
                       Dim telviroKb = CLng(New FileInfo(Path.Combine(Uposlab, "Telviro.exe")).Length / 1024)
                       Assert.Equal({"Newtonsoft.Json.dll|0|", "Telviro.exe|" & telviroKb & "|", "readmeversoin.txt|0|", "update.exe|0|", "a.txt|0|Images", "report.txt|0|Reports", "monthly sales.txt|0|Reports/Monthly"}, rows)
                       ' Newtonsoft.Json.dll is fetched at load; Telviro2.exe is already renamed to Telviro.exe.
                       For Each pair In {({"Newtonsoft.Json.dll", "Newtonsoft.Json.dll"}), ({"Telviro.exe", "Telviro.exe"}), ({"update.exe", "update2.exe"}), ({"readmeversoin.txt", "readmeversoin.txt"}), ({Path.Combine("Images", "a.txt"), Path.Combine("Images", "a.txt")}), ({Path.Combine("Reports", "report.txt"), Path.Combine("Reports", "report.txt")}), ({Path.Combine("Reports", "Monthly", "monthly sales.txt"), Path.Combine("Reports", "Monthly", "monthly sales.txt")})}
                           ' Each pair is the server file and the local file it should become;
                           ' update.exe is stored locally as update2.exe.
                           Assert.Equal(File.ReadAllBytes(Path.Combine(Uposlab, pair(0))), File.ReadAllBytes(Path.Combine(folder, pair(1))))
                       Next
                       Assert.Equal(100, form.prgbar.Value)
                       Assert.Equal("0.0 to 0.0Mb", form.lblvalue.Text)
                       form.Close()
                   End Sub)
            ' Checked after the form is closed: the old Telviro shortcut is gone and the unrelated
            ' one is untouched.
            Assert.False(File.Exists(oldShortcut))
            Assert.True(File.Exists(otherShortcut))
            Assert.Contains("Telviro.exe", File.ReadAllText(newShortcut))
        Finally
            File.Delete(oldShortcut)
            File.Delete(otherShortcut)
            File.Delete(newShortcut)
        End Try
    End Sub

    <Fact>
    Public Sub CancellingDuringTheDownloadLeavesNoCutShortFile()
        Ui.Run(Sub(folder)
                   File.WriteAllText(Path.Combine(folder, "Newtonsoft.Json.dll"), "kept")
                   Dim form = Global.ufiledownload.My.MyProject.Forms.ufiledownload
                   ' A 1 ms timer waits until Telviro.exe is in progress (its name is shown and
                   ' the size label is filled), then presses cancel.
                   Using timer As New Windows.Forms.Timer With {.Interval = 1}
                       AddHandler timer.Tick, Sub()
                                                  If form.lblfile.Text = "Telviro.exe" AndAlso form.lblvalue.Text <> "" Then
                                                      ' The timer is stopped before the click, so cancel
                                                      ' is pressed only once.
                                                      timer.Stop()
                                                      form.btncancel.PerformClick()
                                                  End If
                                              End Sub
                       timer.Start()
                       form.Show()
                       ' Cancelling ends with the form disposed, which is what this waits for.
                       Assert.True(Ui.PumpUntil(Function() form.IsDisposed))
                   End Using
                   ' Files that exist are not fetched again, so a cut-short one would stay for good.
                   Assert.Equal({Path.Combine(folder, "Newtonsoft.Json.dll")}, Directory.GetFiles(folder, "*", SearchOption.AllDirectories))
               End Sub)
    End Sub

    <Fact>
    Public Sub AFolderThatCannotBeListedCancelsTheUpdateBeforeAnyFileIsWritten()
        ' "#" ends the path of an FTP address, so the server is asked for a folder it does not have.
        Dim unlisted = Path.Combine(Uposlab, "Reports", "Monthly", "C#")
        ' The folder is added to the stub server's tree, so it appears when Reports/Monthly is
        ' listed, and listing it then fails.
        Directory.CreateDirectory(unlisted)
        Try
            Ui.Run(Sub(folder)
                       File.WriteAllText(Path.Combine(folder, "Newtonsoft.Json.dll"), "kept")
                       Dim form = Global.ufiledownload.My.MyProject.Forms.ufiledownload
                       ' Exactly one box, starting with "Error: ", is expected. Only the
                       ' pre-existing dll remains afterwards, so the listing fails before any
                       ' download is written.
                       Dim boxes = Ui.AnswerMessageBoxes(AddressOf form.Show)
                       Assert.StartsWith("Error: ", boxes.Single())
                       Assert.StartsWith("the new last build 1.0.0.0 of Telviro is available.", form.LabelX1.Text)
                       Assert.Equal({Path.Combine(folder, "Newtonsoft.Json.dll")}, Directory.GetFileSystemEntries(folder))
                       form.Close()
                   End Sub)
        Finally
            ' The folder is removed in Finally, so later tests see the tree unchanged.
            Directory.Delete(unlisted)
        End Try
    End Sub
End Class
