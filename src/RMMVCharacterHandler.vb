''' <summary>
''' Imports a character from an RPG Maker MV character generator JSON file. The file is loaded and
''' version-checked, and each of its Male, Female and Kid part lists is built into a character. The
''' user then picks one in a dialog, and that character becomes the current one. Each generator part
''' maps to a database resource named from category, part and variation, and each of its gradient
''' colors is bound to a database gradient through a mask color. Problems are not fatal: they
''' collect per category in the shared warnings dictionary, which each load resets and
''' OpenCharacterRMMV returns for the chosen category.
''' </summary>
Module RMMVCharacterHandler
    ''' <summary>
    ''' Warning lists keyed "Male", "Female" and "Kid". They are rebuilt on each
    ''' CreateCharactersFromRMMV call and filled while parts and colors are converted, so they hold
    ''' only the latest load.
    ''' </summary>
    Private warnings As Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Returns the chosen category's warnings after an import, or an empty list when the file is
    ''' rejected or the dialog is not confirmed with OK.
    ''' </summary>
    Public Function OpenCharacterRMMV(ByVal savePath As String) As List(Of String)
        Dim characters As Dictionary(Of String, RMXGEN_Character) = CreateCharactersFromRMMV(savePath)
        If characters IsNot Nothing Then
            Dim characterForm As New RPGMakerCharacterForm
            If characterForm.ShowDialog = DialogResult.OK Then
                Dim selectedCharacter As String = characterForm.SelectedCharacter
                If characters(selectedCharacter) IsNot Nothing Then
                    ' The existing character list is cleared only when the chosen character
                    ' exists, right before it is made current.
                    program.characters.Clear()
                    Characterhandler.SetCurrentCharacter(characters(selectedCharacter))
                End If
                Return warnings(characterForm.SelectedCharacter)
            Else
                Return New List(Of String)
            End If
        Else
            Return New List(Of String)
        End If
    End Function

    Private Function CreateCharactersFromRMMV(ByVal savePath As Object) As Dictionary(Of String, RMXGEN_Character)
        warnings = New Dictionary(Of String, List(Of String)) From {
            {"Male", New List(Of String)},
            {"Female", New List(Of String)},
            {"Kid", New List(Of String)}
        }
        Try
            ' The loader takes the directory and the file name separately, so the full path is
            ' split here.
            Dim settings As RMMV_CharacterGeneratorSettings = RMXGEN_Json.LoadJSONFile(Of RMMV_CharacterGeneratorSettings)(IO.Path.GetDirectoryName(savePath), IO.Path.GetFileName(savePath))
            ' A missing Version means the file is not an MV file. Versions starting with "1." are
            ' accepted, "2." is reported as MZ, and anything else is reported as unknown; for
            ' example "1.6.2" passes and "2.0" is rejected.
            If settings.Version Is Nothing Then
                MessageBox.Show("The selected JSON file isn't a RPG Maker MV generated JSON file.", "Wrong JSON File Format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            ElseIf Not settings.Version.StartsWith("1.") Then
                If settings.Version.StartsWith("2.") Then
                    MessageBox.Show($"The selected JSON file isn't a RPG Maker MV generated JSON file. Version {settings.Version} corresponds to RPG Maker MZ.", "Wrong JSON File Format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show($"The selected JSON file isn't a RPG Maker MV generated JSON file. Unknown version {settings.Version}.", "Wrong JSON File Format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Return Nothing
            Else
                Dim characters As New Dictionary(Of String, RMXGEN_Character) From {
                    {"Male", CreateCharacterFromRMMV("Male", settings.Male)},
                    {"Female", CreateCharacterFromRMMV("Female", settings.Female)},
                    {"Kid", CreateCharacterFromRMMV("Kid", settings.Kid)}
                }
                Return characters
            End If
        Catch ex As Exception
            MessageBox.Show("The selected JSON file isn't a RPG Maker MV generated JSON file.", "Wrong JSON File Format", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the parts in list order. A failing part only adds a warning, so the character is still
    ''' returned when some parts are missing.
    ''' </summary>
    Private Function CreateCharacterFromRMMV(ByVal category As String, ByVal parts As List(Of RMMV_CharacterPart)) As RMXGEN_Character
        Dim character As New RMXGEN_Character
        character.InitializePropagatedMasks()
        For Each part In parts
            AddPartToCharacter(character, category, part)
        Next
        Return character
    End Function

    Private Sub AddPartToCharacter(ByVal character As RMXGEN_Character, ByVal category As String, ByVal part As RMMV_CharacterPart)
        ' Variation -1 marks an unused part, which is skipped without a warning.
        If part.Variation = -1 Then
            Return
        End If
        Dim partName As String = ConvertPartName(part.Name)
        If partName Is Nothing Then
            warnings(category).Add($"Part {part.Name} association not found inside the generator.")
            Return
        End If
        Dim partNumber As Integer = RealPartNumber(category, part.Name, part.Variation)
        ' For example, Male, frontHair and variation 4 give FrontHair and number 5, so the name is
        ' MV_Male_FrontHair_p05; D2 pads the number to at least two digits.
        Dim resourceName As String = $"MV_{category}_{partName}_p{partNumber:D2}"
        If program.Database.OrganizedResources.ContainsKey(resourceName) Then
            AddResourceToCharacter(character, category, resourceName, part.Gradient)
        Else
            warnings(category).Add($"Resource {resourceName} not found inside the generator.")
        End If
    End Sub

    Private Sub AddResourceToCharacter(ByVal character As RMXGEN_Character, ByVal category As String, ByVal resourceName As String, ByVal gradients As Dictionary(Of String, RMMV_GradientColor))
        character.AddElementFromResource(program.Database.OrganizedResources(resourceName))
        ' Gradients with index -1 are skipped. For each other gradient, the first failing check
        ' (gradient name, database entry, mask color) adds a warning and moves on to the next
        ' gradient.
        For Each gradient In gradients.Values
            If gradient.Index = -1 Then
                Continue For
            End If
            Dim gradientName As String = ConvertGradientName(gradient.Index)
            Dim gradientColor As String = GetMaskFromColor(gradient)
            If gradientName Is Nothing Then
                warnings(category).Add($"Unexpected color ID {gradient.Index} found.")
                Continue For
            ElseIf Not program.Database.Gradients.ContainsKey(gradientName) Then
                warnings(category).Add($"Expected color {gradient.Index} not found inside the database.")
                Continue For
            ElseIf gradientColor Is Nothing Then
                warnings(category).Add($"No mask color found for color ({gradient.R},{gradient.G},{gradient.B}.")
                Continue For
            ElseIf character.PropagatedMaskColors.ContainsKey(gradientColor) Then
                character.PropagatedMaskColors(gradientColor) = gradientName
                Continue For
            ElseIf character.Elements.Last.MaskColors.ContainsKey(gradientColor) Then
                character.Elements.Last.MaskColors(gradientColor) = gradientName
                Continue For
            Else
                warnings(category).Add($"Mask color {gradientColor} isn't used by resource {resourceName} in the database.")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the key of the first mask color whose R, G and B match exactly, in dictionary order,
    ''' or Nothing when none matches.
    ''' </summary>
    Private Function GetMaskFromColor(ByVal gradientMaskColor As RMMV_GradientColor) As String
        For Each maskColor In program.Database.MaskColors
            If maskColor.Value.Color.R = gradientMaskColor.R And maskColor.Value.Color.G = gradientMaskColor.G And maskColor.Value.Color.B = gradientMaskColor.B Then
                Return maskColor.Key
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps a color index by range: 0 gives Hair Color 1, 23 Unused Color 1, 24 Eye Color 1, 36
    ''' Skin Color 1, 53 Clothing Color 1 and 69 Clothing Color 17. Negative indexes and 70 or more
    ''' give Nothing.
    ''' </summary>
    Private Function ConvertGradientName(ByVal index As Integer) As String
        If index >= 0 And index <= 22 Then
            Return $"RMMV Hair Color {index + 1}"
        ElseIf index = 23 Then
            Return "RMMV Unused Color 1"
        ElseIf index >= 24 And index <= 35 Then
            Return $"RMMV Eye Color {index - 23}"
        ElseIf index >= 36 And index <= 52 Then
            Return $"RMMV Skin Color {index - 35}"
        ElseIf index >= 53 And index <= 69 Then
            Return $"RMMV Clothing Color {index - 52}"
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Unknown keys leave partName Nothing. A name is returned only when Parts.Order also lists it;
    ''' otherwise Nothing, so the caller warns.
    ''' </summary>
    Private Function ConvertPartName(ByVal part As String) As String
        Dim partName As String = Nothing
        Select Case part
            Case "body"
                partName = "Body"
            Case "face"
                partName = "Face"
            Case "frontHair"
                partName = "FrontHair"
            Case "rearHair"
                partName = "RearHair"
            Case "beard"
                partName = "Beard"
            Case "ears"
                partName = "Ears"
            Case "eyes"
                partName = "Eyes"
            Case "eyebrows"
                partName = "Eyebrows"
            Case "nose"
                partName = "Nose"
            Case "mouth"
                partName = "Mouth"
            Case "tattoo"
                partName = "FacialMark"
            Case "kemono"
                partName = "BeastEars"
            Case "tail"
                partName = "Tail"
            Case "wing"
                partName = "Wing"
            Case "cloth"
                partName = "Clothing"
            Case "cloak"
                partName = "Cloak"
            Case "accessoryA"
                partName = "AccA"
            Case "accessoryB"
                partName = "AccB"
            Case "glasses"
                partName = "Glasses"
        End Select
        If program.Database.Parts.Order.Contains(partName) Then
            Return partName
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Outside Kid, the resource number is the zero-based variation plus one; for example, 0 gives
    ''' 1.
    ''' </summary>
    Private Function RealPartNumber(ByVal category As String, ByVal part As String, ByVal index As Integer) As Integer
        If Not category = "Kid" Then
            Return index + 1
        End If
        ' For Kid, the listed parts keep the index up to a threshold and add one above it, so one
        ' number is skipped. For example, cloth 13 gives 13 and 14 gives 15, and ears 0 gives 0
        ' while 1 gives 2.
        Select Case part
            Case "cloth"
                Return If(index <= 13, index, index + 1)
            Case "ears"
                Return If(index <= 0, index, index + 1)
            Case "eyebrows"
                Return If(index <= 12, index, index + 1)
            Case "eyes"
                Return If(index <= 9, index, index + 1)
            Case "frontHair"
                Return If(index <= 13, index, index + 1)
            Case "mouth"
                Return If(index <= 6, index, index + 1)
            Case "nose"
                Return If(index <= 1, index, index + 1)
            Case "rearHair"
                Return If(index <= 14, index, index + 1)
            Case Else
                Return index + 1
        End Select
    End Function

End Module
