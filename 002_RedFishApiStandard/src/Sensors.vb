' Holds a Redfish sensor collection deserialized with Newtonsoft.Json, mapping "@odata"-prefixed
' JSON keys onto fields and listing members as references.
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports RestSharp

Imports System

Public Class Sensors
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    <JsonProperty(PropertyName:="@odata.type")>
    Public OdataType As String
    Public Name As String
    Public Members As List(Of RedfishRef)
    ''' <summary>
    ''' The count is read from the JSON as sent, not computed from Members.
    ''' </summary>
    <JsonProperty(PropertyName:="Members@odata.count")>
    Public MembersOdataCount As Long

End Class
