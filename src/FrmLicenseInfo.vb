''' <summary>
''' Declares a class whose body here defines no members.
''' </summary>
Public Class FrmLicenseInfo

End Class
