Imports System.IO
Imports ufiledownload

Public Class AppShortcutTests
    <Fact>
    Public Sub ReplacesTheShortcutOfAnInstalledExeAndReportsAMissingOne()
        Dim opos = Path.Combine(Ui.Desktop, "OPOS.lnk")
        Dim oposPlus = Path.Combine(Ui.Desktop, "OPOSPlus.lnk")
        Try
            Ui.Run(Sub(folder)
                       Dim exe = Path.Combine(folder, "OPOS.exe")
                       File.WriteAllText(exe, "")
                       File.WriteAllText(opos, "older")
                       File.WriteAllText(oposPlus, "older")
                       ' Only OPOS.exe exists in the folder. The one message box names the missing
                       ' OPOSPlus.exe path, OPOS.lnk is rewritten in the stub's Name=Value form,
                       ' and the old OPOSPlus.lnk is deleted rather than left in place.
                       Dim messages = Ui.AnswerMessageBoxes(Sub() Call New AppShortcut().CreateOrReplaceShortcuts(folder))
                       Assert.Equal({"ตรวจสอบว่า exe มีจริงไหม Error" & Path.Combine(folder, "OPOSPlus.exe")}, messages)
                       Assert.Equal({"TargetPath=" & exe, "WorkingDirectory=" & folder, "Description=OPOS System", "IconLocation=" & exe & ",0"}, File.ReadAllLines(opos))
                       Assert.False(File.Exists(oposPlus))
                   End Sub)
        Finally
            ' These shortcuts are on the real desktop, outside the per-test folder, so they are
            ' removed here even when an assertion fails.
            File.Delete(opos)
            File.Delete(oposPlus)
        End Try
    End Sub
End Class
