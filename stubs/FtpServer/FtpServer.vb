' Stand-in for the FTP servers that the program downloads from (updates.example, files-host.example
' and the server that service_log.php names). It serves one folder, checks USER and PASS against the
' accounts given on the command line, and answers only the commands that Mono's FtpWebRequest,
' WebClient and curl send for a listing, a size and a download, in passive mode. Listings are in the
' MS-DOS (IIS) style that the program parses.
' Usage: mono FtpServer.exe <folder> <port> <user:password> [<user:password> ...]
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module FtpServer
    Private root As String
    Private ReadOnly accounts As New Dictionary(Of String, String)

    Sub Main(args As String())
        root = Path.GetFullPath(args(0))
        For Each account In args.Skip(2)
            Dim parts = account.Split({":"c}, 2)
            accounts(parts(0)) = parts(1)
        Next
        Dim listener As New TcpListener(IPAddress.Any, Integer.Parse(args(1)))
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            session.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Dim reader As New StreamReader(stream, Encoding.UTF8)
            Dim writer As New StreamWriter(stream, New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbCrLf}
            Dim user As String = Nothing
            Dim loggedIn As Boolean = False
            Dim current As String = "/"
            Dim passive As TcpListener = Nothing
            writer.WriteLine("220 FTP stand-in ready")
            Try
                Do
                    Dim line = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim space = line.IndexOf(" "c)
                    Dim command = If(space < 0, line, line.Substring(0, space)).ToUpperInvariant()
                    Dim argument = If(space < 0, "", line.Substring(space + 1))
                    If Not loggedIn AndAlso command <> "USER" AndAlso command <> "PASS" AndAlso command <> "QUIT" Then
                        writer.WriteLine("530 Not logged in")
                        Continue Do
                    End If
                    Select Case command
                        Case "USER"
                            user = argument
                            writer.WriteLine("331 Password required")
                        Case "PASS"
                            Dim expected As String = Nothing
                            loggedIn = user IsNot Nothing AndAlso accounts.TryGetValue(user, expected) AndAlso expected = argument
                            writer.WriteLine(If(loggedIn, "230 Logged in", "530 Login incorrect"))
                        Case "PWD"
                            writer.WriteLine("257 """ & current & """")
                        Case "CWD"
                            Dim target = Resolve(current, argument)
                            If target IsNot Nothing AndAlso Directory.Exists(LocalPath(target)) Then
                                current = target
                                writer.WriteLine("250 OK")
                            Else
                                writer.WriteLine("550 No such folder")
                            End If
                        ' TYPE and OPTS get 200 but change nothing, because every transfer sends
                        ' the file's bytes unchanged. A standard FTP server under TYPE A would
                        ' convert line endings to CRLF.
                        Case "TYPE", "OPTS"
                            writer.WriteLine("200 OK")
                        Case "PASV"
                            If passive IsNot Nothing Then passive.Stop()
                            Dim address = CType(client.Client.LocalEndPoint, IPEndPoint).Address
                            passive = New TcpListener(address, 0)
                            passive.Start()
                            Dim port = CType(passive.LocalEndpoint, IPEndPoint).Port
                            writer.WriteLine("227 Entering Passive Mode (" & String.Join(",", address.GetAddressBytes()) & "," & (port \ 256) & "," & (port Mod 256) & ")")
                        Case "SIZE"
                            Dim target = Resolve(current, argument)
                            If target IsNot Nothing AndAlso File.Exists(LocalPath(target)) Then
                                writer.WriteLine("213 " & New FileInfo(LocalPath(target)).Length)
                            Else
                                writer.WriteLine("550 No such file")
                            End If
                        Case "RETR"
                            Dim target = Resolve(current, argument)
                            If target Is Nothing OrElse Not File.Exists(LocalPath(target)) Then
                                writer.WriteLine("550 No such file")
                            ElseIf passive Is Nothing Then
                                writer.WriteLine("425 Use PASV first")
                            Else
                                Dim data = File.ReadAllBytes(LocalPath(target))
                                SendData(writer, passive, data)
                                passive = Nothing
                            End If
                        Case "LIST"
                            Dim target = Resolve(current, argument)
                            If target Is Nothing OrElse Not Directory.Exists(LocalPath(target)) Then
                                writer.WriteLine("550 No such folder")
                            ElseIf passive Is Nothing Then
                                writer.WriteLine("425 Use PASV first")
                            Else
                                SendData(writer, passive, Encoding.UTF8.GetBytes(Listing(LocalPath(target))))
                                passive = Nothing
                            End If
                        Case "QUIT"
                            writer.WriteLine("221 Bye")
                            Exit Do
                        Case Else
                            writer.WriteLine("502 Command not implemented")
                    End Select
                Loop
            Catch ex As IOException
            Finally
                If passive IsNot Nothing Then passive.Stop()
            End Try
        End Using
    End Sub

    Private Sub SendData(writer As StreamWriter, passive As TcpListener, data As Byte())
        writer.WriteLine("150 Opening data connection")
        Using connection = passive.AcceptTcpClient()
            connection.GetStream().Write(data, 0, data.Length)
        End Using
        passive.Stop()
        writer.WriteLine("226 Transfer complete")
    End Sub

    ''' <summary>The folder's entries, one per line: "MM-dd-yy  hh:mmtt" then "&lt;DIR&gt;" or the size, then the name.</summary>
    Private Function Listing(folder As String) As String
        Dim text As New StringBuilder()
        For Each entry In New DirectoryInfo(folder).GetFileSystemInfos().OrderBy(Function(info) info.Name, StringComparer.Ordinal)
            Dim stamp = entry.LastWriteTime.ToString("MM-dd-yy  hh:mmtt", CultureInfo.InvariantCulture)
            Dim sizeColumn = If(TypeOf entry Is DirectoryInfo, "<DIR>".PadRight(14), CType(entry, FileInfo).Length.ToString().PadLeft(20))
            text.Append(stamp & "       " & sizeColumn & " " & entry.Name & vbCrLf)
        Next
        Return text.ToString()
    End Function

    ''' <summary>The server path of argument seen from current, or Nothing when it leaves the root.</summary>
    Private Function Resolve(current As String, argument As String) As String
        Dim parts As New List(Of String)
        If Not argument.StartsWith("/") Then parts.AddRange(current.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries))
        For Each part In argument.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            If part = "." Then Continue For
            If part = ".." Then
                If parts.Count = 0 Then Return Nothing
                parts.RemoveAt(parts.Count - 1)
            Else
                parts.Add(part)
            End If
        Next
        Return "/" & String.Join("/", parts)
    End Function

    Private Function LocalPath(serverPath As String) As String
        Return Path.Combine(root, serverPath.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
    End Function
End Module
