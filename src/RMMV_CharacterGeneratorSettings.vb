' Describes a JSON shape for Newtonsoft.Json through JsonProperty key names: settings with Male,
' Female and Kid lists of parts, each part holding named gradient colors, layer names, a name and
' a variation number.
Imports Newtonsoft.Json

Public Class RMMV_CharacterGeneratorSettings
    <JsonProperty("Male")>
    Property Male As List(Of RMMV_CharacterPart)
    <JsonProperty("Female")>
    Property Female As List(Of RMMV_CharacterPart)
    <JsonProperty("Kid")>
    Property Kid As List(Of RMMV_CharacterPart)
    <JsonProperty("Identity")>
    Property Identity As String
    <JsonProperty("Version")>
    Property Version As String

End Class

Public Class RMMV_CharacterPart
    <JsonProperty("Gradient")>
    Property Gradient As Dictionary(Of String, RMMV_GradientColor)
    <JsonProperty("Layer")>
    Property Layer As List(Of String)
    <JsonProperty("Name")>
    Property Name As String
    <JsonProperty("Variation")>
    Property Variation As Integer
End Class

Public Class RMMV_GradientColor
    <JsonProperty("B")>
    Property B As Integer
    <JsonProperty("G")>
    Property G As Integer
    <JsonProperty("R")>
    Property R As Integer
    <JsonProperty("Index")>
    Property Index As Integer
End Class
