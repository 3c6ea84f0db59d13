' Holds application-wide globals: a single SQL connection, command, adapter, data set and reader,
' plus string settings. checkdomain fills the FTP fields and STRUPOSSERVER from the remote
' service, downloaddb overwrites the FTP fields from the config file, and NgrokdPOS sets DRICTORY.
Imports System.Data
Imports System.Data.SqlClient

Module mvariable



    Public cnn As New SqlConnection()
    Public cmd As New SqlCommand()
    Public da As New SqlDataAdapter()
    Public ds As New DataSet()
    Public dr As SqlDataReader
    Public DRICTORY, STRSERVER, STRCOMBOBOX, strip, struser, strpass, strid As String
    Public strdata As String
    Public strdisk As String
    Public strdisk2 As String

    Public strime1 As String
    Public strime2 As String
    Public strime3 As String
    Public strime21 As String
    Public strime22 As String
    Public strime23 As String

    Public strstring As String

    ''' <summary>
    ''' checkdomain also uses this host as the SQL data source in STRUPOSSERVER.
    ''' </summary>
    Public ftpstrip As String
    Public STRUPOSSERVER As String
    Public ftpstrport As String
    Public ftpstruser As String
    Public ftpstrpass As String
    Public shoppingport As String



End Module
