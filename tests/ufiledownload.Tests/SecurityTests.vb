Imports System.IO
Imports ufiledownload

Public Class SecurityTests
    <Fact>
    Public Sub EncryptDecryptRoundTripsOnlyWithTheSameKeyAndErrorsAreLogged()
        Dim secret = Encrypt("Data Source=pos;Password=x", "key-one")
        Assert.NotEqual("Data Source=pos;Password=x", secret)
        Assert.Equal("Data Source=pos;Password=x", Decrypt(secret, "key-one"))
        Dim other As String = Nothing
        ' A wrong key either throws CryptographicException or yields other text. Either way, other
        ' differs from the plaintext.
        Try
            other = Decrypt(secret, "key-two")
        Catch ex As Security.Cryptography.CryptographicException
        End Try
        Assert.NotEqual("Data Source=pos;Password=x", other)

        Ui.Run(Sub(folder)
                   ' The log is written under DRICTORY, so pointing it at the fresh folder means
                   ' exactly one uerror_ file should appear there.
                   Security_Cryptography.DRICTORY = folder
                   wirtetxtlogerror("download failed")
                   Dim logs = Directory.GetFiles(Path.Combine(folder, "errorlog"), "uerror_*.txt")
                   Assert.Single(logs)
                   Assert.Equal("download failed", File.ReadAllText(logs(0)).Trim())
               End Sub)
    End Sub
End Class
