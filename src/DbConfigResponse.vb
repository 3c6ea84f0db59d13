' JSON deserialization target whose "list" property holds ConfigItem entries.
Imports Newtonsoft.Json

Public Class DbConfigResponse

    <JsonProperty("list")>
    Public Property list As List(Of ConfigItem)

End Class
