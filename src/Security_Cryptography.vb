Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json ' ใช้ Newtonsoft.Json (install via NuGet หากยังไม่ได้ติดตั้ง)
Imports System.Net.Http
Imports System.Data.SqlClient

Module Security_Cryptography

    Public ReadOnly ApiKey As String = "YOUR_API_KEY"
    Public apiUrl As String = "https://pos-api.example/apipos"
    Public signature As String = "0AC89930C0963E574F120CFA1D72835E74B0148E698B6748069E1E6B76EE35B6002D32D92F1B9FC2F2AFDAFC29E6E6B41D763769FC2754E351A0588C10C9F5B7E8CBAF1995BEDDD57BAC0ED1E4190437B9191762621693884C296CD101705F4CFC4FBBB3DBC951AC338FD3030D2ACB3675DCDE85BEBC7CA3719574913AC9D6B64D7F28DE507D7A0FF5978B9360F27CB6E98443E37FC3D2209CF07825CE48B18B1137089BDFFE4080D815D5035465EE2DCA132490DA2FA869E524560047E881700EED4CE3CB90DDFE60826204396CDF7CAD6EC3FC49D553248DB3B3291C47404B4B2E4B73E3F50E56A81737BAE9FE0B6983D21B4E4742EC644464B5D85BAB376F" ' ใส่ signature asset สำหรับ manifest.json
    Public ukeyCryptography As String = "YOUR_ENCRYPTION_KEY"
    Public ConnectionString As String = "Server=YOUR_SQL_SERVER;Database=master;User Id=YOUR_USER;Password=YOUR_PASSWORD;" ' ปรับเป็นของคุณ
    Public DatabaseName As String = "YOUR_DATABASE_NAME" ' ปรับเป็นของคุณ
    ''' <summary>
    ''' This is not assigned here. wirtetxtlogerror builds its log folder from it, so it must be set
    ''' before logging.
    ''' </summary>
    Public DRICTORY As String
    ''' <summary>
    ''' These provider instances are shared by Encrypt and Decrypt. Each call resets Key and Mode
    ''' before transforming.
    ''' </summary>
    Dim DES As New TripleDESCryptoServiceProvider
    Dim MD5 As New MD5CryptoServiceProvider
    ''' <summary>
    ''' Hashes the ASCII bytes of the text. MD5 yields 16 bytes, a key length TripleDES accepts.
    ''' </summary>
    Public Function MD5hash(ByVal value As String) As Byte()
        Return MD5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(value))
    End Function
    ''' <summary>
    ''' The output is Base64. Because the input is converted as ASCII, characters outside ASCII,
    ''' such as Thai text, become '?' and do not survive a round trip. Decrypt needs the same key
    ''' string.
    ''' </summary>
    Public Function Encrypt(ByVal Stringinput As String, ByVal keys As String) As String
        DES.Key = MD5hash(keys)
        DES.Mode = CipherMode.ECB
        Dim buffer As Byte() = ASCIIEncoding.ASCII.GetBytes(Stringinput)
        Return Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(buffer, 0, buffer.Length))
    End Function
    ''' <summary>
    ''' Reverses Encrypt: it decodes the Base64, then decrypts with a key derived the same way.
    ''' Malformed Base64 or a wrong key can throw.
    ''' </summary>
    Public Function Decrypt(ByVal lncryptedstring As String, key As String) As String
        DES.Key = MD5hash(key)
        DES.Mode = CipherMode.ECB
        Dim buffer As Byte() = Convert.FromBase64String(lncryptedstring)
        Return ASCIIEncoding.ASCII.GetString(DES.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))
    End Function

    Public Sub wirtetxtlogerror(ByVal value As String)
        Dim folderPath As String = Security_Cryptography.DRICTORY & "\errorlog"
        ' The file name is stamped to the second. Two calls within the same second append to one
        ' file, since the writer opens with append set to True.
        Dim filename As String = "uerror_" & DateTime.Now.ToString("yyyy_MM_dd_HH_mm_ss") & ".txt"

        If Not Directory.Exists(folderPath) Then
            Directory.CreateDirectory(folderPath)
        End If

        Dim fullpath As String = Path.Combine(folderPath, filename)

        Using sw As New StreamWriter(fullpath, True)
            sw.WriteLine(value)
        End Using
    End Sub

    ' ฟังก์ชัน async ใหม่สำหรับตรวจสอบว่าเป็น SQL Server ที่ติดตั้งใน local หรือไม่
    Public Async Function IsLocalSqlServerAsync() As Task(Of Boolean)
        ' Compares the server's MachineName property with this computer's name, ignoring case.
        ' Connection or query failures propagate to the caller.
        Using conn As New SqlConnection(ConnectionString)
            Await conn.OpenAsync()
            Dim cmd As New SqlCommand("SELECT CAST(SERVERPROPERTY('MachineName') AS nvarchar(128))", conn)
            Dim serverName As String = Await cmd.ExecuteScalarAsync()
            Return String.Equals(serverName, Environment.MachineName, StringComparison.OrdinalIgnoreCase)
        End Using
    End Function

End Module
