''' <summary>
''' Pairs a file name with its size as a Long.
''' </summary>
Public Class FtpFileInfo
    Public Property FileName As String
    Public Property Size As Long

    Public Sub New(fileName As String, size As Long)
        Me.FileName = fileName
        Me.Size = size
    End Sub
End Class
