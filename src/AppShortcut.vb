Imports Microsoft.VisualBasic
Imports System.IO
Imports IWshRuntimeLibrary ' ใช้สำหรับสร้าง .lnk (ติดตั้งผ่าน NuGet: WshRuntimeLibrary หรือ COM reference "Windows Script Host Object Model")

Public Class AppShortcut

    ''' <summary>
    ''' Builds both executable paths inside the given folder and puts a shortcut for each on the
    ''' current user's desktop. The two calls are independent, so a missing first executable does
    ''' not stop the second shortcut.
    ''' </summary>
    Public Sub CreateOrReplaceShortcuts(DRICTORY)
        Dim appExePath1 As String = Path.Combine(DRICTORY, "OPOS.exe")
        Dim appExePath2 As String = Path.Combine(DRICTORY, "OPOSPlus.exe")
        Dim desktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)

        CreateShortcut(desktopPath, "OPOS.lnk", appExePath1, "OPOS System")
        CreateShortcut(desktopPath, "OPOSPlus.lnk", appExePath2, "OPOS Plus System")
    End Sub

    ''' <summary>
    ''' The old shortcut is deleted before the target is checked. If the executable is missing, the
    ''' desktop is left with no shortcut of that name.
    ''' </summary>
    Private Sub CreateShortcut(desktopPath As String, shortcutName As String, targetPath As String, description As String)
        Dim shortcutPath As String = Path.Combine(desktopPath, shortcutName)

        ' ถ้ามี shortcut เดิม ให้ลบออกเพื่อทับใหม่
        If File.Exists(shortcutPath) Then
            File.Delete(shortcutPath)
        End If

        ' ตรวจสอบว่าไฟล์ exe ที่จะชี้มีอยู่จริง
        If Not File.Exists(targetPath) Then
            MsgBox("ตรวจสอบว่า exe มีจริงไหม Error" & targetPath, vbOKOnly)
            Exit Sub
        End If

        Dim shell As New WshShell()
        ' The Windows Script Host shell returns a shortcut object for this path. Nothing is
        ' written to disk until Save is called.
        Dim shortcut As IWshShortcut = CType(shell.CreateShortcut(shortcutPath), IWshShortcut)

        shortcut.TargetPath = targetPath
        ' Setting the working directory to the executable's own folder makes relative paths used
        ' by the program resolve there.
        shortcut.WorkingDirectory = Path.GetDirectoryName(targetPath)
        shortcut.Description = description
        shortcut.IconLocation = targetPath & ",0" ' 0 = ใช้ icon แรกใน exe
        shortcut.Save()

    End Sub
End Class
