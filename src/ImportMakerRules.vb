''' <summary>
''' Holds plain auto-properties, mostly text plus one Boolean flag, with no logic of its own.
''' </summary>
Public Class ImportMakerRules
    Property Key As String
    Property Name As String
    Property Generator As Boolean
    Property Prefix As String
    Property Tags As String
    Property Authors As String
    Property Notes As String
End Class
