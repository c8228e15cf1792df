''' <summary>
''' Holds a character as an ordered list of parts, each built from an organized resource, plus mask
''' colors shared by all parts. Color lookups and changes check the shared map first and fall back
''' to the chosen part's own map; changing a shared color marks the redraw state of every part.
''' Clone gives an independent copy whose parts point back at the new character. Reload rebuilds the
''' parts from the current database and carries their colors, offsets and tile rotations across by
''' key. Credits, Notes and AllLayerPictures gather per-part data across all parts.
''' </summary>
Public Class RMXGEN_Character
    Implements ICloneable

    Public Enum CHARACTER_SAVE_TYPE
        CharacterSave = 1
        SetSave = 2
    End Enum

    Public Property SavePath As String
    Public Property SaveType As CHARACTER_SAVE_TYPE
    Public Property Elements As List(Of RMXGEN_CharacterElement)
    Public Property PropagatedMaskColors As Dictionary(Of String, String)
    Public Property Preview As RMXGEN_CharacterPreview

    Public Sub New()
        Logger.DebugStart("RMXGEN_Character.New()", False)

        SavePath = ""
        SaveType = CHARACTER_SAVE_TYPE.CharacterSave
        Elements = New List(Of RMXGEN_CharacterElement)
        PropagatedMaskColors = New Dictionary(Of String, String)

        Logger.DebugEnd("RMXGEN_Character.New()", False)
    End Sub

    ''' <summary>
    ''' Writes the shared colors as key : value lines, then each part's own text in list order.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As New Text.StringBuilder
        result.AppendLine("PropagatedMaskColors :")
        For Each mas In PropagatedMaskColors
            result.AppendLine($"- {mas.Key} : {mas.Value}")
        Next
        result.AppendLine("Elements :")
        For Each element In Elements
            result.AppendLine(element.ToString())
        Next

        Return result.ToString()
    End Function

    ''' <summary>
    ''' Disposes every part before emptying the list; the shared colors are cleared too, so the
    ''' object is left with no parts and no shared colors.
    ''' </summary>
    Public Sub Dispose()
        Logger.DebugStart("RMXGEN_Character.Dispose()", False)

        PropagatedMaskColors.Clear()
        For Each Element In Elements
            Element.Dispose()
        Next
        Elements.Clear()

        Logger.DebugEnd("RMXGEN_Character.Dispose()", False)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Logger.DebugStart("RMXGEN_Character.Clone()", False)

        Dim res As New RMXGEN_Character
        With res
            .SavePath = Me.SavePath
            .SaveType = Me.SaveType

            ' A new map is filled entry by entry, so later changes to the copy's shared colors
            ' leave the source's map untouched.
            .PropagatedMaskColors = New Dictionary(Of String, String)
            For Each color In PropagatedMaskColors
                .PropagatedMaskColors.Add(color.Key, color.Value)
            Next

            .Elements = New List(Of RMXGEN_CharacterElement)
            For Each CharacterElement In Elements
                ' Each part is cloned and then re-parented to the new character; without setting
                ' Parent the copied part would still refer to the source character.
                Dim copy As RMXGEN_CharacterElement = CharacterElement.Clone
                copy.Parent = res
                .Elements.Add(copy)
            Next
        End With

        Logger.DebugEnd("RMXGEN_Character.Clone()", False)
        Return res
    End Function

    Public Sub Reload()
        ' The current parts are kept aside before the list is replaced, so their colors and offsets
        ' can be copied onto the rebuilt parts. They are not cloned: a clone needs every template
        ' of the parts to still exist, which a changed database may not have.
        Dim __origColor As New RMXGEN_Character With {.Elements = Me.Elements}
        Me.Elements = New List(Of RMXGEN_CharacterElement)

        ' Parts whose resource name is missing from the database are dropped; the others are
        ' re-added in their original order. The shared mask colors are not touched here.
        For Each ce As RMXGEN_CharacterElement In __origColor.Elements
            If database.OrganizedResources.ContainsKey(ce.Resource.Name) Then
                AddElementFromResource(database.OrganizedResources(ce.Resource.Name))
                ' AddElementFromResource appends, so Last is the part just built for ce.
                Dim newCe As RMXGEN_CharacterElement = Elements.Last

                ' Only keys the rebuilt part still has are copied; keys new to the resource keep
                ' the values the new part was built with, and keys the resource no longer has are
                ' discarded.
                For Each mas In ce.MaskColors
                    If newCe.MaskColors.ContainsKey(mas.Key) Then newCe.MaskColors(mas.Key) = mas.Value
                Next

                For Each offset In ce.Offsets
                    ' Each offset goes through its own Clone call, so the new part gets its own
                    ' offset object rather than the old part's.
                    If newCe.Offsets.ContainsKey(offset.Key) Then newCe.Offsets(offset.Key) = offset.Value.Clone()
                Next

                ' Tile offsets are keyed by template, then by direction; both keys must exist on
                ' the new part before a value is copied.
                For Each templateKVP In ce.TileOffsets
                    If newCe.TileOffsets.ContainsKey(templateKVP.Key) Then
                        For Each direction In templateKVP.Value
                            If newCe.TileOffsets(templateKVP.Key).ContainsKey(direction.Key) Then newCe.TileOffsets(templateKVP.Key)(direction.Key) = direction.Value.Clone()
                        Next
                    End If
                Next

                ' Rotations use the same two-level key match, but their values are assigned as
                ' they are, with no Clone call.
                For Each templateKVP In ce.TileRotation
                    If newCe.TileRotation.ContainsKey(templateKVP.Key) Then
                        For Each direction In templateKVP.Value
                            If newCe.TileRotation(templateKVP.Key).ContainsKey(direction.Key) Then newCe.TileRotation(templateKVP.Key)(direction.Key) = direction.Value
                        Next
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Authors from all parts are de-duplicated, sorted and joined with a comma and space; parts
    ''' with authors B, A and A give "A, B".
    ''' </summary>
    Public Function Credits() As String
        Logger.DebugStart("RMXGEN_Character.Credits()", False)

        Dim resultAuthors As New HashSet(Of String)
        For Each element In Me.Elements
            For Each resource In element.Resource.Authors
                resultAuthors.Add(resource)
            Next
        Next

        Dim resultAuthorsList As List(Of String) = resultAuthors.ToList()
        resultAuthorsList.Sort()
        Logger.DebugEnd("RMXGEN_Character.Credits()", False)
        Return String.Join(", ", resultAuthorsList)
    End Function

    ''' <summary>
    ''' Identical notes are kept once and joined with line breaks; unlike Credits, they are not
    ''' sorted.
    ''' </summary>
    Public Function Notes() As String
        Logger.DebugStart("RMXGEN_Character.Notes()", False)

        Dim resultNotes As New HashSet(Of String)
        For Each element In Me.Elements
            resultNotes.Add(element.Resource.Notes)
        Next

        Logger.DebugEnd("RMXGEN_Character.Notes()", False)
        Return String.Join(ControlChars.NewLine, resultNotes)
    End Function

    ''' <summary>
    ''' Replaces the shared map with one entry per propagated mask color from the database, each
    ''' holding Nothing until a color is set, so earlier shared choices are lost. A key repeated in
    ''' that list would make Add throw.
    ''' </summary>
    Public Sub InitializePropagatedMasks()
        Logger.DebugStart("RMXGEN_Character.InitializePropagatedMasks()", False)

        Dim propagated As List(Of RMXGEN_MaskColor) = database.PropagatedMaskColorList()
        Me.PropagatedMaskColors = New Dictionary(Of String, String)
        For Each mas As RMXGEN_MaskColor In propagated
            Me.PropagatedMaskColors.Add(mas.Key, Nothing)
        Next

        Logger.DebugEnd("RMXGEN_Character.InitializePropagatedMasks()", False)
    End Sub

    ''' <summary>
    ''' The new part is built with this character as its parent and goes to the end of the list.
    ''' </summary>
    Public Sub AddElementFromResource(resource As RMXGEN_OrganizedResource)
        Logger.DebugStart($"RMXGEN_Character.AddElementFromResource(resource={resource.Name})", False)
        Me.Elements.Add(New RMXGEN_CharacterElement(Me, resource))
        Logger.DebugEnd($"RMXGEN_Character.AddElementFromResource(resource={resource.Name})", False)
    End Sub

    ''' <summary>
    ''' The new part is built from an existing part through the part constructor, with this
    ''' character as its parent, and appended.
    ''' </summary>
    Public Sub AddElementFromElement(element As RMXGEN_CharacterElement)
        Logger.DebugStart($"RMXGEN_Character.AddElementFromResource(element={element.Resource.Name})", False)
        Me.Elements.Add(New RMXGEN_CharacterElement(Me, element))
        Logger.DebugEnd($"RMXGEN_Character.AddElementFromResource(element={element.Resource.Name})", False)
    End Sub

    ''' <summary>
    ''' The new part takes the old one's position and is built fresh from the resource, so the old
    ''' part's colors and offsets are not carried over. currentElement must be in the list: IndexOf
    ''' returns -1 otherwise and RemoveAt throws.
    ''' </summary>
    Public Sub ReplaceElementFromResource(currentElement As RMXGEN_CharacterElement, resource As RMXGEN_OrganizedResource)
        Logger.DebugStart($"RMXGEN_Character.ReplaceElementFromResource(currentResource={currentElement.Resource.Name},resource={resource.Name})", False)
        Dim index As Integer = Me.Elements.IndexOf(currentElement)
        Me.Elements.RemoveAt(index)
        Me.Elements.Insert(index, New RMXGEN_CharacterElement(Me, resource))
        Logger.DebugEnd($"RMXGEN_Character.ReplaceElementFromResource(currentResource={currentElement.Resource.Name},resource={resource.Name})", False)
    End Sub

    ''' <summary>
    ''' The element must be in the list, because IndexOf returns -1 otherwise and RemoveAt throws.
    ''' </summary>
    Public Sub RemoveElement(element As RMXGEN_CharacterElement)
        Logger.DebugStart($"RMXGEN_Character.RemoveElement(resource={element.Resource.Name})", False)
        Dim index As Integer = Me.Elements.IndexOf(element)
        Me.Elements.RemoveAt(index)
        Logger.DebugEnd($"RMXGEN_Character.RemoveElement(resource={element.Resource.Name})", False)
    End Sub

    ''' <summary>
    ''' The shared map takes precedence: when the key is shared, the part's own map and elementIndex
    ''' are not consulted. A shared key not yet set returns Nothing. An unknown key logs a warning
    ''' and returns an empty string.
    ''' </summary>
    Public Function GetColor(elementIndex As Integer, maskColorKey As String) As String
        Logger.DebugStart($"RMXGEN_Character.GetColor(elementIndex={elementIndex}, maskColorKey={maskColorKey})", False)
        Dim result As String = ""

        If Me.PropagatedMaskColors.ContainsKey(maskColorKey) Then
            result = Me.PropagatedMaskColors(maskColorKey)
        ElseIf Me.Elements(elementIndex).MaskColors.ContainsKey(maskColorKey) Then
            result = Me.Elements(elementIndex).MaskColors(maskColorKey)
        Else
            Logger.Warn($"Unknown maskColor {maskColorKey} for element {elementIndex}.")
        End If

        Logger.DebugEnd($"RMXGEN_Character.GetColor(elementIndex={elementIndex}, maskColorKey={maskColorKey}) -> {result}", False)
        Return result
    End Function

    ''' <summary>
    ''' Uses the same precedence as GetColor. A shared change resets the redraw state of every part
    ''' for that key, since any part may use it. A part-level change flags only the part at
    ''' elementIndex for redraw.
    ''' </summary>
    Public Sub SetColor(elementIndex As Integer, maskColorKey As String, gradientKey As String)
        Logger.DebugStart($"RMXGEN_Character.SetColor(elementIndex={elementIndex}, maskColorKey={maskColorKey}, gradientKey={gradientKey})", False)
        If Me.PropagatedMaskColors.ContainsKey(maskColorKey) Then
            Logger.Debug($"Changing propagated color {gradientKey} to maskColor {maskColorKey}.")
            Me.PropagatedMaskColors(maskColorKey) = gradientKey

            For Each element In Me.Elements
                element.SetRedrawStateAfterPropagated(maskColorKey)
            Next
        ElseIf Me.Elements(elementIndex).MaskColors.ContainsKey(maskColorKey) Then
            Logger.Debug($"Changing color {gradientKey} to maskColor {maskColorKey} for element {elementIndex}.")
            Me.Elements(elementIndex).MaskColors(maskColorKey) = gradientKey
            Me.Elements(elementIndex).NeedsRedraw = True
        Else
            Logger.Warn($"Impossible to add color {gradientKey} to maskColor {maskColorKey} for element {elementIndex}.")
        End If
        Logger.DebugEnd($"RMXGEN_Character.SetColor(elementIndex={elementIndex}, maskColorKey={maskColorKey}, gradientKey={gradientKey})", False)
    End Sub

    ''' <summary>
    ''' Merges each part's pictures by key, keeping part order inside each list; parts P1 with keys
    ''' a, b and P2 with key a give a → [P1's a, P2's a] and b → [P1's b].
    ''' </summary>
    Public Function AllLayerPictures(templateKey As String) As Dictionary(Of String, List(Of Bitmap))
        Logger.DebugStart($"RMXGEN_Character.AllLayerPictures(templateKey={templateKey})", False)

        Dim res As New Dictionary(Of String, List(Of Bitmap))

        For Each element In Elements
            For Each mask In element.AllLayerPictures(templateKey)
                Dim masks As New List(Of Bitmap)
                ' When the key is absent, TryGetValue leaves masks as Nothing, so a fresh list is
                ' created and stored in the result for later parts to append to.
                If Not res.TryGetValue(mask.Key, masks) Then
                    masks = New List(Of Bitmap)
                    res(mask.Key) = masks
                End If
                masks.Add(mask.Value)
            Next
        Next

        Logger.DebugEnd($"RMXGEN_Character.AllLayerPictures(templateKey={templateKey})", False)
        Return res
    End Function

End Class
