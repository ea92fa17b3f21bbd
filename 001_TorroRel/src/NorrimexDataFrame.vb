' JSON-mapped records: OrderData holds one scanned order's id, added quantity and scan count, and
' NorrimexDataFrame pairs a uuid with a list of such orders.
Imports Newtonsoft.Json
Imports System.Collections.Generic
Public Class OrderData
    <JsonProperty(PropertyName:="id")>
    Public id As String
    <JsonProperty(PropertyName:="quantity")>
    Public quantity As Decimal
    <JsonProperty(PropertyName:="scanCount")>
    Public scanCount As Decimal
End Class

Public Class NorrimexDataFrame
    <JsonProperty(PropertyName:="uuid")>
    Public uuid As String
    <JsonProperty(PropertyName:="list")>
    Public list As List(Of OrderData)

End Class
