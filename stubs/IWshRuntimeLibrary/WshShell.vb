' Stand-in for the Windows Script Host object model (COM "Windows Script Host Object Model"),
' which can't be had off Windows. Only the members that the program calls are here; Save writes
' the shortcut as plain text, one Name=Value line per property.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace IWshRuntimeLibrary

    <ProgId("WScript.Shell")>
    Public Class WshShell
        Public Function CreateShortcut(PathLink As String) As Object
            Return New IWshShortcut(PathLink)
        End Function
    End Class

    Public Class IWshShortcut
        Private ReadOnly FullName As String
        Public Property TargetPath As String = ""
        Public Property WorkingDirectory As String = ""
        Public Property Description As String = ""
        Public Property IconLocation As String = ""

        Public Sub New(path As String)
            FullName = path
        End Sub

        Public Sub Save()
            File.WriteAllLines(FullName, {
                "TargetPath=" & TargetPath,
                "WorkingDirectory=" & WorkingDirectory,
                "Description=" & Description,
                "IconLocation=" & IconLocation})
        End Sub
    End Class

End Namespace
