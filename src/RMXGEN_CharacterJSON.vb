''' <summary>
''' Snapshot of a character for JSON, made by copying the shared mask colors into a new map and
''' converting each part in order to its JSON form; save path, save type and preview are not
''' included. The parameterless constructor starts with empty collections.
''' </summary>
Public Class RMXGEN_CharacterJSON
    Public Property PropagatedMaskColors As Dictionary(Of String, String)
    Public Property Elements As List(Of RMXGEN_CharacterElementJSON)


    Public Sub New()
        PropagatedMaskColors = New Dictionary(Of String, String)
        Elements = New List(Of RMXGEN_CharacterElementJSON)
    End Sub

    Public Sub New(character As RMXGEN_Character)
        Me.PropagatedMaskColors = New Dictionary(Of String, String)
        For Each maskColor In character.PropagatedMaskColors
            Me.PropagatedMaskColors.Add(maskColor.Key, maskColor.Value)
        Next

        Me.Elements = New List(Of RMXGEN_CharacterElementJSON)
        For Each element In character.Elements
            Me.Elements.Add(New RMXGEN_CharacterElementJSON(element))
        Next
    End Sub

End Class
