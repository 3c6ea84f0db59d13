Imports System.IO
Imports Microsoft.Win32

Public Class UfiledownloaddbTests
    ''' <summary>
    ''' This is the stub FTP server's Caches folder, which holds Itm2023.zip.
    ''' </summary>
    Private Shared ReadOnly Caches As String = Path.Combine(Ui.Stubs, "ftp", "Caches")

    <Fact>
    Public Sub EditedTimeAndSavedSettingsComeBackInANewForm()
        Try
            Ui.Run(Sub(folder)
                       Dim form = Global.ufiledownload.My.MyProject.Forms.ufiledownloaddb
                       form.Show()
                       Assert.False(form.TextBox1.Visible)
                       ' A Label has no PerformClick, so Raise calls its protected OnClick
                       ' instead.
                       Ui.Raise(form.lbltime1, "Click", EventArgs.Empty)
                       Assert.True(form.TextBox1.Visible)
                       form.TextBox1.Text = "23:59:58"
                       ' KeyUp on the edit box copies its text into lbltime1.
                       Ui.Raise(form.TextBox1, "KeyUp", New KeyEventArgs(Keys.D8))
                       Assert.Equal("23:59:58", form.lbltime1.Text)
                       form.txtdb.Text = "Shop7"
                       form.lblpath.Text = folder
                       ' The click saves the settings and hides the edit box. The second form
                       ' reads them back from the HKCU key that Finally deletes.
                       form.btncancel.PerformClick()
                       Assert.False(form.TextBox1.Visible)
                       form.Close()

                       ' My.Forms gives a new instance once the old one is closed and disposed, so
                       ' these values must come from the saved settings.
                       form = Global.ufiledownload.My.MyProject.Forms.ufiledownloaddb
                       form.Show()
                       Assert.Equal({"Shop7", folder, "23:59:58", "23:59:58"}, {form.txtdb.Text, form.lblpath.Text, form.lbltime1.Text, form.TextBox1.Text})
                       form.Close()
                   End Sub)
        Finally
            ' False stops DeleteSubKeyTree from throwing when the key was never created.
            Registry.CurrentUser.DeleteSubKeyTree("Software\ufiledownloaddb", False)
        End Try
    End Sub

    <Fact>
    Public Sub AtTheSetTimeTheCacheZipIsDownloadedIntoTheFolder()
        Ui.Run(Sub(folder)
                   Dim form = OpenScheduled("Itm2023", folder)
                   ' Waits for the set time to pass and a file to appear. On a timeout, the
                   ' current-time label becomes the message.
                   Assert.True(Ui.PumpUntil(Function() form.Timer1.Enabled AndAlso Directory.GetFiles(folder).Length > 0), form.lblTimeNow.Text)
                   Dim saved = Directory.GetFiles(folder)
                   ' The saved name is an eight-digit and a six-digit stamp followed by the cache
                   ' name, for example 12345678_123456_Itm2023.zip.
                   Assert.Matches("^\d{8}_\d{6}_Itm2023\.zip$", Path.GetFileName(saved(0)))
                   Assert.Equal(File.ReadAllBytes(Path.Combine(Caches, "Itm2023.zip")), File.ReadAllBytes(saved(0)))
                   Assert.Equal("0.0 to 0.0Mb", form.lblvalue.Text)
                   Assert.Equal(0, form.prgbar.Value)
                   ' The account comes from the CacheFtp settings of the config file.
                   Assert.Equal("YOUR_FTP_USER", Global.ufiledownload.mvariable.ftpstruser)
                   form.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ANameTheServerLacksWritesNoFileShowsTheErrorAndKeepsTicking()
        Ui.Run(Sub(folder)
                   Dim form = OpenScheduled("NoSuchCache", folder)
                   Dim setTime = form.lbltime1.Text
                   ' The clock label reaching the set time means the scheduled attempt has been
                   ' made.
                   Assert.True(Ui.PumpUntil(Function() form.lblTimeNow.Text = setTime))
                   ' The failed attempt leaves the timer enabled, so the schedule keeps running.
                   Assert.True(form.Timer1.Enabled)
                   Assert.Empty(Directory.GetFiles(folder))
                   ' The error text goes to the size label instead of a message box, and no
                   ' partial file is written.
                   Assert.StartsWith("Error: ", form.lblvalue.Text)
                   form.Close()
               End Sub)
    End Sub

    ''' <summary>Opens the screen with the cache name, the folder and a time two seconds from now.</summary>
    Private Shared Function OpenScheduled(name As String, folder As String) As Global.ufiledownload.ufiledownloaddb
        Dim form = Global.ufiledownload.My.MyProject.Forms.ufiledownloaddb
        form.Show()
        form.txtdb.Text = name
        form.lblpath.Text = folder
        ' HH gives the 24-hour form used above (e.g. "23:59:58"). Setting the time two seconds
        ' ahead makes it pass soon after opening.
        form.lbltime1.Text = DateTime.Now.AddSeconds(2).ToString("HH:mm:ss")
        Return form
    End Function
End Class
