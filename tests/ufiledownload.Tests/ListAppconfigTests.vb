Imports System.Configuration
Imports System.IO
Imports System.Reflection

Public Class ListAppconfigTests
    <Fact>
    Public Sub OpeningDownloadsTheServiceWithTheApiKey()
        Ui.Run(Sub(folder)
                   ' Showing the form starts the download. The single box reports a Windows-style
                   ' path, and the file is then found under a "C:" folder inside the working
                   ' folder.
                   Dim messages = Ui.AnswerMessageBoxes(Sub() Global.ufiledownload.My.MyProject.Forms.listAppconfig.Show())
                   Assert.Equal({"Download success: C:\Caches\oposservice.exe"}, messages)
                   Assert.Equal(File.ReadAllBytes(Path.Combine(Ui.Stubs, "www", "pos-api.example", "oposservice.exe")), File.ReadAllBytes(Path.Combine(folder, "C:", "Caches", "oposservice.exe")))
                   Global.ufiledownload.My.MyProject.Forms.listAppconfig.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub AnUnreachableCheckHostSaysThereIsNoConnection()
        ' When the check host cannot be reached, the form stops before downloading: there is one
        ' box and the working folder stays empty.
        Dim host = SetCheckHost("unreachable.invalid")
        Try
            Ui.Run(Sub(folder)
                       Dim messages = Ui.AnswerMessageBoxes(Sub() Global.ufiledownload.My.MyProject.Forms.listAppconfig.Show())
                       Assert.Equal({"No internet connection. กรุณาตรวจสอบการเชื่อมต่ออินเทอร์เน็ต"}, messages)
                       Assert.Empty(Directory.GetFileSystemEntries(folder))
                       Global.ufiledownload.My.MyProject.Forms.listAppconfig.Close()
                   End Sub)
        Finally
            ' The old host is restored in Finally, because the loaded configuration is shared by
            ' every later test in the process.
            SetCheckHost(host)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the check host in the configuration that the program reads and returns the old one.
    ''' Mono's RefreshSection reloads nothing, so the loaded configuration itself is changed.
    ''' </summary>
    Private Shared Function SetCheckHost(host As String) As String
        ' This reads Mono's private configSystem field and Configuration property, so the helper
        ' depends on those internal names.
        Dim system = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim config = CType(system.GetType().GetProperty("Configuration", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(system), Configuration)
        Dim setting = config.AppSettings.Settings("InternetCheckHost")
        Dim old = setting.Value
        ' Only the in-memory setting changes; nothing is saved back to the config file.
        setting.Value = host
        Return old
    End Function
End Class
