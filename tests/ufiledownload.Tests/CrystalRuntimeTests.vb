Imports System.IO
Imports Microsoft.Win32
Imports ufiledownload

Public Class CrystalRuntimeTests
    <Fact>
    Public Async Function FindsAnInstalledRuntimeAndOtherwiseDownloadsTheDirectLink() As Task
        Const keyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{CrystalReportsTest}"
        Const directLink As String = "https://files-host.example/downloads/CRRuntime_64bit.msi"
        Dim installer = Path.Combine(Path.GetTempPath(), "CRRuntime_64bit.msi")
        ' The old installer is deleted first, so the final byte comparison can only pass on a
        ' fresh download.
        File.Delete(installer)
        Dim helper As New FrmCrystalRuntimeHelper
        ' A fake uninstall entry under HKLM makes the runtime count as installed, and
        ' TryGetInstalledCrystalRuntimeVersion reports its DisplayVersion.
        Using key = Registry.LocalMachine.CreateSubKey(keyPath)
            key.SetValue("DisplayName", "SAP Crystal Reports runtime engine for .NET Framework (64-bit)")
            key.SetValue("DisplayVersion", "13.0.35.4646")
        End Using
        Try
            Dim version As String = Nothing
            Assert.True(helper.TryGetInstalledCrystalRuntimeVersion(version))
            Assert.Equal("13.0.35.4646", version)
            Assert.True(Await helper.EnsureCrystalRuntimeAsync(directLink))
            ' While the runtime counts as installed, EnsureCrystalRuntimeAsync returns True
            ' without downloading anything into the temp folder.
            Assert.False(File.Exists(installer))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree(keyPath)
        End Try

        ' Mono's shell start runs only executable files and hands none to an opener, so starting
        ' the downloaded installer fails here, after the download.
        Await Assert.ThrowsAsync(Of ComponentModel.Win32Exception)(Function() helper.EnsureCrystalRuntimeAsync(directLink))
        ' Once the key is gone the installer is fetched from the direct link, and its bytes must
        ' match the stub web server's copy even though starting it threw.
        Assert.Equal(File.ReadAllBytes(Path.Combine(Ui.Stubs, "www", "files-host.example", "downloads", "CRRuntime_64bit.msi")), File.ReadAllBytes(installer))
    End Function
End Class
