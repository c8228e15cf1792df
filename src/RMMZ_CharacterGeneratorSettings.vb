''' <summary>
''' Holds generator settings deserialized by Newtonsoft.Json, each property bound to the JSON key of
''' the same name: identity, version and gender text, string patterns, integer colors and an
''' RMMZ_Offset per key.
''' </summary>
Public Class RMMZ_CharacterGeneratorSettings
    <Newtonsoft.Json.JsonPropertyAttribute("Identity")>
    Public Property Identity As String

    <Newtonsoft.Json.JsonPropertyAttribute("Version")>
    Public Property Version As String

    <Newtonsoft.Json.JsonPropertyAttribute("Gender")>
    Public Property Gender As String

    <Newtonsoft.Json.JsonPropertyAttribute("Patterns")>
    Public Property Patterns As Dictionary(Of String, String)

    <Newtonsoft.Json.JsonPropertyAttribute("Colors")>
    Public Property Colors As Dictionary(Of String, Integer)

    <Newtonsoft.Json.JsonPropertyAttribute("Offsets")>
    Public Property Offsets As Dictionary(Of String, RMMZ_Offset)
End Class
