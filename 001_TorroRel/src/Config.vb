Imports Newtonsoft.Json
''' <summary>
''' The settings read from config.json beside the executable.
''' </summary>
Public Class Config
    <JsonProperty(PropertyName:="uploadEndpoint")>
    Public uploadEndpoint As String
    <JsonProperty(PropertyName:="attachRedirect")>
    Public attachRedirect As String
End Class
