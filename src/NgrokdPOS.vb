' Fixes the form's border on load and stores the process working directory in mvariable.DRICTORY.
Imports System.IO

Public Class NgrokdPOS

    Private Sub NgrokdPOS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        mvariable.DRICTORY = Path.Combine({Directory.GetCurrentDirectory})


    End Sub



End Class
