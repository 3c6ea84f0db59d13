Imports ufiledownload

Public Class ScreenTests
    <Fact>
    Public Sub NgrokdPOSTakesTheWorkingFolderAndLicenseInfoOpens()
        Ui.Run(Sub(folder)
                   ' DRICTORY is cleared first, so the assertion proves that showing NgrokdPOS set
                   ' it, rather than an earlier test.
                   mvariable.DRICTORY = Nothing
                   Dim ngrok = Global.ufiledownload.My.MyProject.Forms.NgrokdPOS
                   ngrok.Show()
                   Assert.Equal(folder, mvariable.DRICTORY)
                   ngrok.Close()
                   Dim licenseInfo = Global.ufiledownload.My.MyProject.Forms.FrmLicenseInfo
                   licenseInfo.Show()
                   Assert.True(licenseInfo.Visible)
                   licenseInfo.Close()
               End Sub)
    End Sub
End Class
