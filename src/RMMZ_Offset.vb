''' <summary>
''' Integer X and Y values bound by Newtonsoft.Json to JSON keys of the same name.
''' </summary>
Public Class RMMZ_Offset
    <Newtonsoft.Json.JsonPropertyAttribute("X")>
    Public Property X As Integer

    <Newtonsoft.Json.JsonPropertyAttribute("Y")>
    Public Property Y As Integer
End Class
