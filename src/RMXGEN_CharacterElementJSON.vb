''' <summary>
''' Builds a serializable copy of a character element. The resource is stored by name only, and mask
''' colors and offsets are copied entry by entry. In the nested per-tile offset and rotation tables,
''' zero entries are dropped.
''' </summary>
Public Class RMXGEN_CharacterElementJSON
    Public Property MaskColors As New Dictionary(Of String, String)
    Public Property Offsets As New Dictionary(Of String, RMXGEN_XY)
    Public Property Resource As String
    Public Property TileOffsets As New Dictionary(Of String, Dictionary(Of String, RMXGEN_XY))
    Public Property TileRotation As New Dictionary(Of String, Dictionary(Of String, Integer))

    Public Sub New()

    End Sub

    Public Sub New(ByVal element As RMXGEN_CharacterElement)
        Resource = element.Resource.Name
        For Each entry In element.MaskColors
            MaskColors.Add(entry.Key, entry.Value)
        Next
        For Each entry In element.Offsets
            Offsets.Add(entry.Key, New RMXGEN_XY(entry.Value.X, entry.Value.Y))
        Next
        For Each entry In element.TileOffsets
            ' The outer key is added before any filtering, so a group whose tiles are all zero
            ' still appears as an empty dictionary.
            TileOffsets.Add(entry.Key, New Dictionary(Of String, RMXGEN_XY))
            For Each entry2 In entry.Value
                ' A tile is kept if either coordinate is nonzero: (0,3) is copied, but (0,0) is
                ' skipped.
                If entry2.Value.X <> 0 Or entry2.Value.Y <> 0 Then
                    TileOffsets(entry.Key).Add(entry2.Key, New RMXGEN_XY(entry2.Value.X, entry2.Value.Y))
                End If
            Next
        Next
        For Each entry In element.TileRotation
            TileRotation.Add(entry.Key, New Dictionary(Of String, Integer))
            For Each entry2 In entry.Value
                ' A rotation of 0 is left out, so a missing tile key means no rotation.
                If entry2.Value <> 0 Then
                    TileRotation(entry.Key).Add(entry2.Key, entry2.Value)
                End If
            Next
        Next
    End Sub
End Class
