' Keeps the set of characters being edited and tracks which one is current through a key into the
' shared characters collection. Characters come from three paths: a blank new one, a random build
' from the randomizer settings and database resources, or a load from a JSON character file.
' Loading goes from LoadsRXGC3 to CreateCharacterFromRXGC3, which rebuilds each element against
' the current database and applies saved colors, offsets and tile data. Entries that don't match
' the database are collected as warnings in a module-level list that the open and add functions
' return. Saving writes the current character back to JSON.
Imports System.IO

Module CharacterHandler
    ''' <summary>
    ''' Replaced with a new list at the start of every CreateCharacterFromRXGC3 call, so it only
    ''' ever holds the warnings of the last load, including the character-set load done during
    ''' randomizing.
    ''' </summary>
    Private warnings As List(Of String)
    ''' <summary>
    ''' Starts empty, so CurrentCharacter returns Nothing until CreateNewCharacter sets a key or
    ''' SetCurrentCharacter stores a character under the empty key.
    ''' </summary>
    Private currentKey As String = ""

    ''' <summary>
    ''' Returns the lowest "characterN" key not yet used. With character1 and character2 present it
    ''' returns character3; on an empty collection it returns character1.
    ''' </summary>
    Private Function AvailableCharacterKey() As String
        Dim n = 1
        While characters.ContainsKey($"character{n}")
            n += 1
        End While
        Return $"character{n}"
    End Function

    Sub CreateNewCharacter()

        ' Each value is set to Nothing before the collection is emptied, so only the fresh
        ' character remains afterward.
        For Each key In characters.Keys.ToList()
            characters(key) = Nothing
        Next
        characters.Clear()
        Dim k = AvailableCharacterKey()
        characters.Add(k, New RMXGEN_Character)
        ' The new character gets its propagated mask entries now; later code reads and fills
        ' PropagatedMaskColors.
        Call characters(k).InitializePropagatedMasks()
        currentKey = k
    End Sub

    ''' <summary>
    ''' Builds a whole character and then replaces the current one. A part listed in the loaded
    ''' character set is copied from that set; any other part is added by chance and filled with a
    ''' random resource from category, or from the part's own fixed category.
    ''' </summary>
    Sub RandomizeCharacter(category As String)
        Dim newCharacter As New RMXGEN_Character

        newCharacter.InitializePropagatedMasks()
        database.Randomizer.FixAnomalies()
        Dim tmpChar As New RMXGEN_Character
        Dim charSetExists = False
        ' If the set file fails to load, the error is only logged and every part falls through to
        ' random selection.
        If database.Randomizer.CharacterSetPath <> "" Then
            Try
                Logger.Debug($"Loading set file {database.Randomizer.CharacterSetPath}")
                tmpChar = CreateCharacterFromRXGC3(database.Randomizer.CharacterSetPath)
                charSetExists = tmpChar IsNot Nothing
                Logger.Debug("Loading successful.")
            Catch ex As Exception
                Logger.Warn("Error while loading character set.")
                Logger.Debug($"Loading failed : {ex.Message}")
            End Try
        End If

        For Each kvp In database.Randomizer.PartProbabilities
            Logger.Debug($"Part {kvp.Key}")
            If charSetExists AndAlso database.Randomizer.CharacterSetParts.Contains(kvp.Key) Then
                Logger.Debug($"Character set uses part {kvp.Key}.")
                For Each element In tmpChar.Elements
                    If element.Resource.Part = kvp.Key Then
                        Logger.Debug($"Adding resource {element.Resource} from set.")
                        newCharacter.AddElementFromElement(element)
                    End If
                Next
            Else
                Randomize()
                ' Rnd returns a value from 0 up to but not including 1, so score lies in [0, 100).
                ' With a part probability of 30, a score of 42.5 skips the part and 12.0 adds it.
                ' A probability of 100 always adds the part.
                Dim score = Rnd() * 100
                If score > kvp.Value Then
                    Logger.Debug($"Probability score {score} > {kvp.Value} : Part {kvp.Key} will not be added ")
                    Continue For
                Else
                    Logger.Debug($"Probability score {score} <= {kvp.Value} : Part {kvp.Key} will be added ")
                    Dim partCategory = category
                    If database.Randomizer.PartCategories.ContainsKey(kvp.Key) Then
                        ' An empty fixed category counts as no fixed category, so the category
                        ' argument is used.
                        If database.Randomizer.PartCategories(kvp.Key) <> "" Then
                            partCategory = database.Randomizer.PartCategories(kvp.Key)
                            Logger.Debug($"Using fixed category for part {kvp.Key} : {partCategory}")
                        Else
                            Logger.Debug($"Using default category for part {kvp.Key} : {category}")
                        End If
                    Else
                        Logger.Debug($"Using default category for part {kvp.Key} : {category}")
                    End If
                    Dim lst = database.FilteredResources(partCategory, kvp.Key, database.FullTagList(), True).Keys.ToList

                    If lst.Count > 0 Then
                        ' Scales to a valid index from 0 to Count - 1. For example, with 4
                        ' resources and Rnd = 0.73, the product is 2.92, Int gives 2, and the
                        ' third key is picked.
                        Dim randomItem = CType(Int(Rnd() * lst.Count), Integer)
                        Dim randomRes = lst(randomItem)
                        newCharacter.AddElementFromResource(database.OrganizedResources(randomRes))
                        ' The element just added is the last one. Each of its mask colors is
                        ' replaced by a random gradient drawn from that mask's own categories.
                        For Each kvp2 In newCharacter.Elements.Last.MaskColors.ToList()
                            Dim randomGrad = database.GetRandomGradientAmongstCategories(database.MaskColors(kvp2.Key).Categories)
                            newCharacter.Elements.Last.MaskColors(kvp2.Key) = randomGrad
                        Next
                    End If
                End If
            End If
        Next

        ' Propagated masks get random gradients for the whole character. Set values below may then
        ' override them.
        For Each kvp In newCharacter.PropagatedMaskColors.ToList()
            Dim randomgrad = database.GetRandomGradientAmongstCategories(Database.MaskColors(kvp.Key).Categories)
            newCharacter.PropagatedMaskColors(kvp.Key) = randomgrad
        Next

        If charSetExists Then
            For Each kvp In tmpChar.PropagatedMaskColors
                If kvp.Value Is Nothing Then
                    Continue For
                End If
                ' A set color is used only if the mask is propagated on this character and the
                ' gradient still exists; otherwise the random color stays.
                If newCharacter.PropagatedMaskColors.ContainsKey(kvp.Key) And database.Gradients.ContainsKey(kvp.Value) Then
                    newCharacter.PropagatedMaskColors(kvp.Key) = kvp.Value
                End If
            Next
        End If

        CharacterHandler.SetCurrentCharacter(newCharacter)

    End Sub

    Function CurrentCharacter() As RMXGEN_Character
        ' Gives Nothing when no character is stored under currentKey.
        If characters.ContainsKey(currentKey) Then
            Return characters(currentKey)
        End If
        Return Nothing
    End Function

    Sub ReloadCharacter()
        If characters.ContainsKey(currentKey) Then
            characters(currentKey).Reload()
        End If
    End Sub

    Sub SetCurrentCharacter(character As RMXGEN_Character)
        ' Writes under the current key, adding or replacing the entry. currentKey itself never
        ' changes here.
        characters(currentKey) = character
    End Sub

    Sub SaveCurrentCharacter(savePath As String)
        Dim extension = Path.GetExtension(savePath)
        ' The ".rxgs3" extension marks a set save; every other extension is saved as a full
        ' character.
        CurrentCharacter.SaveType = If(extension = ".rxgs3", RMXGEN_Character.CHARACTER_SAVE_TYPE.SetSave, RMXGEN_Character.CHARACTER_SAVE_TYPE.CharacterSave)
        Dim charaJson As New RMXGEN_CharacterJSON(CurrentCharacter())
        Dim directoryPath = Path.GetDirectoryName(savePath)
        Dim filePath = Path.GetFileName(savePath)
        Try
            RMXGEN_Json.SaveJSONFile(directoryPath, filePath, charaJson)
            ' The save path, recent-file list, modified flag and window title are updated only
            ' after the write succeeds. On failure the error is logged, shown to the user, and the
            ' character is left unchanged.
            CurrentCharacter.SavePath = savePath
            MainFormManager.AddRecentFile(savePath)
            MainFormManager.CharacterModified = False

            MainFormManager.RefreshMainFormTitle()
        Catch ex As Exception
            Logger.Err($"Error while saving character file: {ex.Message}")
            MessageBox.Show($"Error while saving character file: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing after showing an error box on any failure. JSON parse errors get a
    ''' file-format message and other errors a generic one, so callers must check for Nothing.
    ''' </summary>
    Function LoadsRXGC3(savePath As String) As RMXGEN_CharacterJSON
        Try
            Dim directoryPath = Path.GetDirectoryName(savePath)
            Dim filePath = Path.GetFileName(savePath)

            Return RMXGEN_Json.LoadJSONFile(Of RMXGEN_CharacterJSON)(directoryPath, filePath)
        Catch ex As Newtonsoft.Json.JsonReaderException

            Logger.Err($"Unrecognized file format: {ex.Message}")
            MessageBox.Show("Unrecognized file format. Please make sure to import a RXGC3 file.", "Error while opening file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Catch ex As Exception

            Logger.Err($"Error while opening character file: {ex.Message}")
            MessageBox.Show($"Error while opening character file: {ex.GetType},{ex.Message}")
            Return Nothing
        End Try
    End Function

    Function CreateCharacterFromRXGC3(savePath As String) As RMXGEN_Character
        ' Reset before the file is read, so a failed load returns an empty warning list rather
        ' than one from an earlier load.
        warnings = New List(Of String)
        Dim extension = Path.GetExtension(savePath)
        Dim characterJson = LoadsRXGC3(savePath)
        If characterJson Is Nothing Then
            Return Nothing
        End If

        Dim newCharacter = New RMXGEN_Character With {
            .SavePath = savePath,
            .SaveType = If(extension = ".rxgs3", RMXGEN_Character.CHARACTER_SAVE_TYPE.SetSave, RMXGEN_Character.CHARACTER_SAVE_TYPE.CharacterSave)
            }
        newCharacter.InitializePropagatedMasks()

        If characterJson.Elements.Count > 0 Then
            ' Gathers every template key used by any element in the file across offsets, tile
            ' offsets and rotations. Keys that match a database template are removed; those left
            ' over are unknown. Example: file keys A, B, X against database templates A, B, C warn
            ' that C is absent and X doesn't exist.
            Dim templateKeys As New HashSet(Of String)(characterJson.Elements.SelectMany(Function(element) element.Offsets.Keys) _
                .Union(characterJson.Elements.SelectMany(Function(element) element.TileOffsets.Keys)) _
                                                 .Union(characterJson.Elements.SelectMany(Function(element) element.TileRotation.Keys)))
            For Each templateKey In Database.Templates.Keys
                If templateKeys.Contains(templateKey) Then
                    templateKeys.Remove(templateKey)
                Else
                    warnings.Add($"Template {templateKey} is absent from the character file. Offsets and rotations set to zero.")
                End If
            Next
            For Each templateKey In templateKeys
                warnings.Add($"Template {templateKey} doesn't exist. Importation skipped.")
            Next
        End If

        ' Snapshot of the propagated mask keys that InitializePropagatedMasks created. Only file
        ' entries for these keys are applied.
        Dim propagatedColors As New List(Of String)
        For Each propaTemplateKey In newCharacter.PropagatedMaskColors.Keys
            propagatedColors.Add(propaTemplateKey)
        Next

        For Each kvp In characterJson.PropagatedMaskColors
            If kvp.Value Is Nothing Then
                Continue For
            End If
            If propagatedColors.Contains(kvp.Key) Then
                ' A gradient name missing from the database leaves the initialized value in place
                ' and records a warning.
                If database.Gradients.ContainsKey(kvp.Value) Then
                    newCharacter.PropagatedMaskColors(kvp.Key) = kvp.Value
                Else
                    warnings.Add($"Gradient color {kvp.Value} doesn't exist. Set to default.")
                End If
            End If
        Next

        ' Elements are rebuilt from the file, one per resource found in the database. Each gets
        ' the resource's defaults first, then the saved colors, offsets and tile data override
        ' them where the keys still match.
        newCharacter.Elements = New List(Of RMXGEN_CharacterElement)
        'Read elements from json.
        For Each element In characterJson.Elements
            If Database.OrganizedResources.ContainsKey(element.Resource) Then
                newCharacter.AddElementFromResource(Database.OrganizedResources(element.Resource))
                Dim newElement = newCharacter.Elements.Last
                UpdateElementColors(newElement, element, characterJson, warnings)
                UpdateElementOffsets(newElement, element)
                UpdateElementTileOffsets(newElement, element, warnings)
                UpdateElementTileRotation(newElement, element, warnings)

            Else
                warnings.Add($"Resource {element.Resource} doesn't exist. Skipped.")
            End If
        Next
        Return newCharacter
    End Function

    Function OpenCharacterRXGC3(savePath As String) As List(Of String)
        Dim newCharacter = CreateCharacterFromRXGC3(savePath)
        If newCharacter IsNot Nothing Then
            ' The collection is emptied, and the loaded character is stored under the unchanged
            ' currentKey. A failed load keeps the existing character.
            characters.Clear()
            SetCurrentCharacter(newCharacter)
        End If
        Return warnings
    End Function

    Function AddCharacterRXGC3(savePath As String) As List(Of String)
        Dim activeCharacter = CurrentCharacter()
        Dim addedCharacter = CreateCharacterFromRXGC3(savePath)
        If addedCharacter IsNot Nothing Then
            ' Merges the file's elements into the current character. The file's propagated colors
            ' are not applied here except where UpdateElementColors writes to the new elements'
            ' parent.
            For Each element In addedCharacter.Elements
                activeCharacter.AddElementFromElement(element)
            Next
        End If

        Return warnings
    End Function

    ''' <summary>
    ''' Applies saved per-element mask colors while allowing for masks whose propagated status
    ''' changed between the file and the database. A mask the file colored per element but the
    ''' database now propagates goes to the parent's propagated colors, so a later element
    ''' overwrites an earlier one. A mask the file propagated but the database keeps per element is
    ''' copied from the file's propagated colors.
    ''' </summary>
    Private Sub UpdateElementColors(newElement As RMXGEN_CharacterElement, element As RMXGEN_CharacterElementJSON, elementParent As RMXGEN_CharacterJSON, warnings As List(Of String))
        ' Starts with all of the element's masks. Each mask the file colors for this element is
        ' removed, leaving those the file only had as propagated.
        Dim masksNotInElement As List(Of String) = newElement.MaskColors.Keys.ToList()
        For Each maskColor In element.MaskColors
            If maskColor.Value Is Nothing Then
                Continue For
            End If
            If newElement.MaskColors.ContainsKey(maskColor.Key) Then
                masksNotInElement.Remove(maskColor.Key)
                If Database.Gradients.ContainsKey(maskColor.Value) Then
                    newElement.MaskColors(maskColor.Key) = maskColor.Value
                Else
                    warnings.Add($"Gradient color {maskColor.Value} doesn't exist. Set to default.")
                End If
            ElseIf newElement.Parent.PropagatedMaskColors.ContainsKey(maskColor.Key) Then
                If Database.Gradients.ContainsKey(maskColor.Value) Then
                    warnings.Add($"Mask color {maskColor.Key} is set to propagated in the current database. All corresponding elements will receive that color.")
                    newElement.Parent.PropagatedMaskColors(maskColor.Key) = maskColor.Value
                Else
                    warnings.Add($"Mask color {maskColor.Key} is set to propagated in the current database, and gradient color {maskColor.Value} doesn't exist. All corresponding elements will be set to default color.")
                End If
            Else
                warnings.Add($"Unknown Mask Color {maskColor.Key}. Data skipped.")
            End If
        Next

        For Each maskKey In masksNotInElement
            ' Masks absent from both the element entry and the file's propagated colors keep their
            ' resource defaults without a warning.
            If elementParent.PropagatedMaskColors.ContainsKey(maskKey) Then
                If elementParent.PropagatedMaskColors(maskKey) Is Nothing Then
                    Continue For
                End If
                If Database.Gradients.ContainsKey(elementParent.PropagatedMaskColors(maskKey)) Then
                    warnings.Add($"Mask color {maskKey} is not set to propagated in the current database. Setting color manually.")
                    newElement.MaskColors(maskKey) = elementParent.PropagatedMaskColors(maskKey)
                Else
                    warnings.Add($"Mask color {maskKey} is not set to propagated in the current database, and gradient color {elementParent.PropagatedMaskColors(maskKey)} doesn't exist. Setting color to default.")
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only templates the element already has are written, so unknown template keys are skipped
    ''' here silently; they were already reported during the template check. A new RMXGEN_XY is
    ''' built from the saved X and Y.
    ''' </summary>
    Private Sub UpdateElementOffsets(newElement As RMXGEN_CharacterElement, element As RMXGEN_CharacterElementJSON)
        For Each offset In element.Offsets

            If newElement.Offsets.ContainsKey(offset.Key) Then
                newElement.Offsets(offset.Key) = New RMXGEN_XY(offset.Value.X, offset.Value.Y)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Two-level lookup by template, then tile. An unknown template is skipped silently, while a
    ''' tile missing from a known template is recorded as out of bounds.
    ''' </summary>
    Private Sub UpdateElementTileOffsets(newElement As RMXGEN_CharacterElement, element As RMXGEN_CharacterElementJSON, warnings As List(Of String))
        For Each tileOffset In element.TileOffsets

            If newElement.TileOffsets.ContainsKey(tileOffset.Key) Then
                For Each offsetXY In tileOffset.Value
                    If newElement.TileOffsets(tileOffset.Key).ContainsKey(offsetXY.Key) Then
                        newElement.TileOffsets(tileOffset.Key)(offsetXY.Key) = New RMXGEN_XY(offsetXY.Value.X, offsetXY.Value.Y)
                    Else
                        warnings.Add($"Tile ({offsetXY.Key}) is out of bounds for template {tileOffset.Key}. Data skipped.")
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same template-then-tile matching as the tile offsets, but the stored rotation value is
    ''' assigned directly.
    ''' </summary>
    Private Sub UpdateElementTileRotation(newElement As RMXGEN_CharacterElement, element As RMXGEN_CharacterElementJSON, warnings As List(Of String))
        For Each tileRotation In element.TileRotation

            If newElement.TileRotation.ContainsKey(tileRotation.Key) Then
                For Each rot In tileRotation.Value
                    If newElement.TileRotation(tileRotation.Key).ContainsKey(rot.Key) Then
                        newElement.TileRotation(tileRotation.Key)(rot.Key) = rot.Value
                    Else
                        warnings.Add($"Tile ({rot.Key}) is out of bounds for template {tileRotation.Key}. Data skipped.")
                    End If
                Next
            End If
        Next
    End Sub
End Module
