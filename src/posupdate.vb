Imports Newtonsoft.Json.Linq ' ใช้ Newtonsoft.Json (install via NuGet หากยังไม่ได้ติดตั้ง)
Public Class posupdate
    ''' <summary>
    ''' Saves the value under "posupdate" only when SQL Server runs on this machine. Any exception,
    ''' including a failed connection, is swallowed.
    ''' </summary>
    Public Async Function RunBackupAsync(value) As Task
        Try
            If Await IsLocalSqlServerAsync() Then
                Dim setting As New SettingToRegistry()
                setting.SaveSettingToRegistry("posupdate", value)
            End If
        Catch ex As Exception
        End Try
    End Function
End Class
