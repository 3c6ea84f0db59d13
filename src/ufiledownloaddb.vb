' Keeps a database name, a folder path and a time in one comma-joined registry value under the
' current user, loading them when the form opens and saving them on cancel. A timer compares the
' current clock, as hours:minutes:seconds, with the stored time and on a match calls downloaddb to
' fetch the file into the chosen folder. A hidden text box edits the time label.
Imports Microsoft.Win32
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports System.Xml.Serialization

Public Class ufiledownloaddb
    Dim apiUrl As String
    Dim value As String = ""
    Private Sub ufiledownloaddb_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            TextBox1.Hide()
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
            mvariable.DRICTORY = System.IO.Path.Combine(Directory.GetCurrentDirectory())
            Application.DoEvents()
            Dim subkeys As String = "Software\ufiledownloaddb"
            Dim keyname As String = "ufiledownloaddb"
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(subkeys)
                If key IsNot Nothing Then
                    Dim value As String = CStr(key.GetValue(keyname))
                    ' Parts are read as name, path, time; with fewer than three parts the index
                    ' fails after the earlier fields are set, and the empty Catch swallows it.
                    Dim splitvalue As String() = value.Substring(0).Split(","c)
                    txtdb.Text = splitvalue(0)
                    lblpath.Text = splitvalue(1)
                    TextBox1.Text = splitvalue(2)
                    lbltime1.Text = splitvalue(2)
                End If
            End Using
        Catch ex As Exception

        End Try


    End Sub

  
    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        Dim subkeys As String = "Software\ufiledownloaddb"
        Dim keyname As String = "ufiledownloaddb"
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(subkeys)
            ' Joined in the same name, path, time order that the load handler splits.
            key.SetValue(keyname, txtdb.Text & "," & lblpath.Text & "," & lbltime1.Text)
        End Using
        TextBox1.Hide()
    End Sub

    Private Sub lbltime1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbltime1.Click
        TextBox1.Show()
        TextBox1.Text = lbltime1.Text
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lblTimeNow.Text = Date.Now.ToString("HH:mm:ss")
        Dim db As downloaddb
        ' Exact text comparison, so the label must read like 07:30:00 to ever match.
        If lblTimeNow.Text = lbltime1.Text Then
            Timer1.Enabled = False
            db = New downloaddb
            db.DownloadFileFromFTP(txtdb.Text, lblpath.Text)
            prgbar.Value = 0
            Timer1.Enabled = True
        End If

    End Sub

    Private Sub lblclickpath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblclickpath.Click
        Dim FBD As New FolderBrowserDialog
        If FBD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sSelectedPath As String = FBD.SelectedPath
            lblpath.Text = sSelectedPath
        End If
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        ' Each key release copies the text into the label, so the saved and compared time follows
        ' edits live.
        lbltime1.Text = TextBox1.Text
    End Sub
    Private Sub TextBox1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        TextBox1.Hide()
    End Sub
End Class
