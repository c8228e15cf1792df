Public Class RMXGEN_Layer
    Implements ICloneable
    ''' <summary>
    ''' Represents a layer from which data should be extracted.
    ''' </summary>
    ''' <param name="key">The ini key/char representing the layer.</param>
    ''' <param name="description">To be shown to the end-user.</param>
    ''' <param name="associatedPart">The value that the key will represent in the strategy.ini file.</param>
    Public Property Key As String
    Public Property Description As String
    Public Property AssociatedPart As String

    ''' <summary>
    ''' associatedPart is an empty string when omitted.
    ''' </summary>
    Public Sub New(ByVal key As String, ByVal description As String, Optional ByVal associatedPart As String = "")
        Me.Key = key
        Me.Description = description
        Me.AssociatedPart = associatedPart
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' All three properties are immutable strings, so passing the same references gives an
        ' independent copy.
        Dim copy As New RMXGEN_Layer(Key, Description, AssociatedPart)
        Return copy
    End Function
End Class
