Imports System.Collections.Generic

''' <summary>
''' Per-platform version data, nested under the opos and oposplus properties of each item.
''' </summary>
Public Class VersionPlatform
    Public Property latest_version As String
    Public Property min_supported_version As String
    Public Property store_url As String
End Class

''' <summary>
''' One entry carries top-level version fields plus a separate set for each platform, so the two
''' levels may differ.
''' </summary>
Public Class VersionItem
    ' ドキュメントID
    Public Property _id As String

    ' どのアプリか
    Public Property app As String

    ' 最新版
    Public Property latest_version As String

    ' 最低利用可能版
    Public Property min_supported_version As String

    ' リリースノート
    Public Property release_notes As String

    ' OPOSプラットフォーム情報
    Public Property opos As VersionPlatform

    ' OPOSPlusプラットフォーム情報
    Public Property oposplus As VersionPlatform
End Class

''' <summary>
''' Holds every returned item in the single version list.
''' </summary>
Public Class VersionResponse
    Public Property version As List(Of VersionItem)
End Class
