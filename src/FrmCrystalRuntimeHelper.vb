Imports System.IO
Imports System.Net.Http
Imports Microsoft.Win32

''' <summary>
''' Looks in the registry's uninstall entries for the runtime. If it is missing, the helper either
''' opens the topic page or downloads and launches an installer. Every method path returns True only
''' when the runtime was already installed.
''' </summary>
Public Class FrmCrystalRuntimeHelper
    ' SAP Crystal Reports の VS Community Topic
    Private Const SapCrystalVsTopicUrl As String = "https://pages.community.sap.com/topics/crystal-reports/Opos_Install_CRRuntime.msi"
    ' 判定機能: Control Panel (Uninstall) の DisplayName に含まれていればOK
    Private Const DisplayNameNeedle As String = "SAP Crystal Reports runtime engine for .NET Framework"

    ''' <summary>判定機能: Crystalランタイムのインストール済みバージョンを取得</summary>
    Public Function TryGetInstalledCrystalRuntimeVersion(ByRef version As String) As Boolean
        ' The ByRef output is cleared first, so a False result always leaves version as Nothing.
        version = Nothing
        Dim displayVersion As String = Nothing
        If TryFindInstalledProgram(DisplayNameNeedle, displayVersion) Then
            ' This can be an empty string when the matching entry has no DisplayVersion value, yet
            ' the result is still True.
            version = displayVersion
            Return True
        End If
        Return False
    End Function

    ' ========== 内部処理（ヘルパー） ==========
    Private Function TryFindInstalledProgram(displayNameContains As String, ByRef displayVersion As String) As Boolean
        displayVersion = Nothing

        ' Both registry views of LocalMachine are searched, 64-bit first, because an installer may
        ' register under either one; the first match wins.
        Dim regViews As RegistryKey() = {
            RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64),
            RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
        }

        For Each baseKey In regViews
            Using uninstallKey = baseKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", False)
                If uninstallKey Is Nothing Then Continue For
                For Each subName In uninstallKey.GetSubKeyNames()
                    Using sub0 = uninstallKey.OpenSubKey(subName, False)
                        If sub0 Is Nothing Then Continue For
                        Dim dn = sub0.GetValue("DisplayName")
                        If dn Is Nothing Then Continue For
                        Dim nameStr = dn.ToString()
                        ' The match is a case-insensitive substring test, so a DisplayName with
                        ' extra text after the needle, such as a bitness suffix, still matches.
                        If nameStr.IndexOf(displayNameContains, StringComparison.OrdinalIgnoreCase) >= 0 Then
                            Dim ver = sub0.GetValue("DisplayVersion")
                            ' A missing DisplayVersion is returned as an empty string rather than
                            ' Nothing.
                            displayVersion = If(ver Is Nothing, "", ver.ToString())
                            Return True
                        End If
                    End Using
                Next
            End Using
        Next

        Return False
    End Function

    ''' <summary>メイン関数: インストール済みならOK。未インストールならVSのトピックを開き、直リンク指定時は自動ダウンロード＆実行</summary>
    Public Async Function EnsureCrystalRuntimeAsync(Optional ByVal downloadDirectUrl As String = Nothing) As Task(Of Boolean)
        ' 1) 既にインストール済みかチェック
        Dim installedVersion As String = Nothing
        If TryGetInstalledCrystalRuntimeVersion(installedVersion) Then
            Return True
        End If

        ' With no direct URL, the page opens in the default shell handler and False is returned,
        ' because installation is left to the user.
        If String.IsNullOrWhiteSpace(downloadDirectUrl) Then
            ' 2) 直リンク未指定 → VSトピックを開く（ユーザはそこからMSIを入手→手動インストール）
            Dim psi As New ProcessStartInfo With {
                .FileName = SapCrystalVsTopicUrl,
                .UseShellExecute = True
            }
            Process.Start(psi)
            Return False
        End If

        ' Only the URL path's last segment is used, so a path ending in /dl/CR13.msi with a query
        ' string saves as CR13.msi in the temp folder.
        Dim tempPath = Path.Combine(Path.GetTempPath(), Path.GetFileName(New Uri(downloadDirectUrl).AbsolutePath))
        Await DownloadFileAsync(downloadDirectUrl, tempPath)

        Dim startInfo As New ProcessStartInfo With {
            .FileName = tempPath,
            .UseShellExecute = True
        }
        ' The installer is started without waiting for it, so False is returned and the caller
        ' must check again after it finishes.
        Process.Start(startInfo)

        Return False

    End Function

    Private Async Function DownloadFileAsync(ByVal url As String, ByVal outputPath As String) As Task
        Using httpClient As New HttpClient()
            ' The timeout is raised from HttpClient's 100-second default to allow for a large
            ' installer.
            httpClient.Timeout = TimeSpan.FromMinutes(30)
            ' ResponseHeadersRead lets the body stream to disk instead of being buffered in memory
            ' first.
            Using response = Await httpClient.GetAsync(url, HttpCompletionOption.ResponseHeadersRead)
                ' A non-success status throws before the output file is created.
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    ' FileMode.Create overwrites any earlier download with the same name.
                    Using fileStream = IO.File.Open(outputPath, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
                        Await stream.CopyToAsync(fileStream)
                    End Using
                End Using
            End Using
        End Using
    End Function


End Class
