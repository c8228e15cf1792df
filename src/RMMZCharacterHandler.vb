' Imports a character saved as generator settings JSON into the program's character model.
' OpenCharacterRMMZ first has ReadCharacterJSON load and version-check the file, then maps its
' gender to a database category. Each pattern entry becomes a resource key built from category,
' part name and pattern value. Each color entry becomes a gradient, set either on a propagated
' mask or on the elements that carry that mask. Problems that don't stop the load are collected in
' the module-level warnings list and returned, and the finished character replaces every loaded
' character.
Imports System.IO

Module RMMZCharacterHandler
    Private warnings As List(Of String)

    Public Function OpenCharacterRMMZ(savePath As String) As List(Of String)
        ' Recreated on each call so warnings from an earlier import never appear in a later one's
        ' result.
        warnings = New List(Of String)

        Dim newChar As New RMXGEN_Character
        ' Runs before any element is added, because the color loop below looks in
        ' PropagatedMaskColors before falling back to per-element masks.
        newChar.InitializePropagatedMasks()

        Dim jsonData As RMMZ_CharacterGeneratorSettings = ReadCharacterJSON(savePath)
        ' ReadCharacterJSON has already shown its own message box, so the caller gets an empty
        ' warning list here, while a missing category below returns Nothing.
        If jsonData Is Nothing Then Return New List(Of String)

        Dim category As String = ConvertGenderToCategory(jsonData.Gender)
        ' An unknown gender, or a category missing from the database, stops the whole load, unlike
        ' the per-part and per-color problems below, which only add warnings.
        If category Is Nothing Then
            MessageBox.Show($"Category {jsonData.Gender} doesn't exist inside the database. The character cannot be loaded.", "Missing category to load character", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End If

        ' JSON offsets are written only into each element's "FG" offset entry, so without that
        ' template key all offsets are skipped while the parts still load.
        Dim compatibleTemplate As Boolean = True
        If Not Program.database.Templates.ContainsKey("FG") Then
            compatibleTemplate = False
            warnings.Add($"Template Face (FG) is not found inside the generator. Character offsets will be ignored.")
        End If

        For Each p In jsonData.Patterns
            ' An empty pattern value marks an unused part and is skipped without a warning.
            If p.Value = "" Then
                Continue For
            Else
                Dim partName As String = ConvertPartName(p.Key)
                If partName Is Nothing Then
                    warnings.Add($"Part {p.Key} association not found inside the generator.")
                    Continue For
                End If

                ' For example, gender "female", key "fronthair" and value "3" give
                ' "MZ_Female_FrontHair_3".
                Dim searchFile As String = $"MZ_{category}_{partName}_{p.Value}"

                If Program.database.OrganizedResources.ContainsKey(searchFile) Then
                    newChar.AddElementFromResource(Program.database.OrganizedResources(searchFile))
                Else
                    warnings.Add($"Resource {searchFile} not found inside the generator.")
                    Continue For
                End If

                ' Elements.Last is the element just added above, because a missing resource
                ' continues the loop before reaching this point.
                If compatibleTemplate Then
                    If jsonData.Offsets.ContainsKey(p.Key) Then
                        newChar.Elements.Last.Offsets("FG").X = jsonData.Offsets(p.Key).X
                        newChar.Elements.Last.Offsets("FG").Y = jsonData.Offsets(p.Key).Y
                    End If
                End If
            End If
        Next

        For Each p In jsonData.Colors
            ' The color key is parsed as an HTML color and matched to a database mask by RGB.
            Dim RMXGENColor As String = GetMaskFromColor(p.Key)
            If RMXGENColor Is Nothing Then
                warnings.Add($"No mask color found for color {p.Key}.")
                Continue For
            End If

            ' The JSON value is an index, so an eye key with value 0 gives "RMMZ Eye Color 1". An
            ' empty name means no gradient is wanted, and is skipped silently. Nothing means the
            ' key is not in the known list.
            Dim gradientName As String = ConvertGradientName(p.Key, p.Value)
            If gradientName Is Nothing Then
                warnings.Add($"Unexpected color mask ID {p.Key} found.")
                Continue For
            ElseIf gradientName = "" Then
                Continue For
            End If

            If Not Program.database.Gradients.ContainsKey(gradientName) Then
                warnings.Add($"Expected color {gradientName} not found inside the database.")
                Continue For
            End If

            ' A propagated mask takes the gradient once for the whole character. Otherwise every
            ' element carrying that mask takes it, and a warning is added only if none does.
            If newChar.PropagatedMaskColors.ContainsKey(RMXGENColor) Then
                newChar.PropagatedMaskColors(RMXGENColor) = gradientName
            Else
                Dim shownInside As Boolean = False
                For Each r In newChar.Elements
                    If r.MaskColors.ContainsKey(RMXGENColor) Then
                        r.MaskColors(RMXGENColor) = gradientName
                        shownInside = True
                    End If
                Next
                If Not shownInside Then warnings.Add($"In the database, mask color {RMXGENColor} isn't used by any resource of the character.")
            End If
        Next

        If newChar IsNot Nothing Then
            ' The imported character replaces all loaded characters instead of being added beside
            ' them.
            Program.characters.Clear()
            SetCurrentCharacter(newChar)
        End If

        Return warnings
    End Function

    ''' <summary>
    ''' Every failure shows a message and returns Nothing. Only versions starting with "2." are
    ''' accepted, and "1." gets its own message. A missing Version field, or any exception while
    ''' loading, gives the generic wrong-format message.
    ''' </summary>
    Private Function ReadCharacterJSON(savePath) As RMMZ_CharacterGeneratorSettings
        Try
            ' The path is split because LoadJSONFile takes the directory and the file name
            ' separately.
            Dim JSONSavePath As String = Path.GetDirectoryName(savePath)
            Dim JSONFilename As String = Path.GetFileName(savePath)

            Dim characterData As RMMZ_CharacterGeneratorSettings = RMXGEN_Json.LoadJSONFile(Of RMMZ_CharacterGeneratorSettings)(JSONSavePath, JSONFilename)
            If characterData.Version Is Nothing Then
                MessageBox.Show("The selected JSON file isn't a RPG Maker MZ generated JSON file.", "Wrong JSON File Format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            ElseIf characterData.Version.StartsWith("2.") = False Then
                If characterData.Version.StartsWith("1.") Then
                    MessageBox.Show($"The selected JSON file isn't a RPG Maker MZ generated JSON file. Version {characterData.Version} corresponds to RPG Maker MV.", "Wrong JSON File Format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show($"The selected JSON file isn't a RPG Maker MZ generated JSON file. Unknown version {characterData.Version}.", "Wrong JSON File Format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Return Nothing
            Else
                Return characterData
            End If
        Catch ex As Exception
            MessageBox.Show("The selected JSON file isn't a RPG Maker MZ generated JSON file.", "Wrong JSON File Format", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only R, G and B are compared, so alpha is ignored. The first database mask with matching RGB
    ''' wins, and Nothing means no mask matched.
    ''' </summary>
    Private Function GetMaskFromColor(colorString As String) As String
        Dim color As Color = ColorTranslator.FromHtml(colorString)
        For Each m In Program.database.MaskColors
            If m.Value.Color.R = color.R And m.Value.Color.G = color.G And m.Value.Color.B = color.B Then
                Return m.Key
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps lowercase gender values to capitalized category keys, but only when that category
    ''' exists in the database. Any other value falls through to Nothing.
    ''' </summary>
    Private Function ConvertGenderToCategory(gender As String) As String
        Select Case gender
            Case "male"
                If Program.database.Categories.ContainsKey("Male") Then Return "Male"
            Case "female"
                If Program.database.Categories.ContainsKey("Female") Then Return "Female"
            Case "kid"
                If Program.database.Categories.ContainsKey("Kid") Then Return "Kid"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Eye, skin and hair keys add 1 to the index. Clothing keys use the index as is, with 0
    ''' meaning no gradient, so a clothing value of 2 gives "RMMZ Clothing Color 2".
    ''' </summary>
    Private Function ConvertGradientName(colorKey As String, index As Integer) As String
        Select Case colorKey
            Case "#2C80CB"
                Return $"RMMZ Eye Color {index + 1}"

            Case "#F9C19D"
                Return $"RMMZ Skin Color {index + 1}"

            Case "#FCCB0A", "#B892C5", "#D3CEC7", "#E6D6BD"
                Return $"RMMZ Hair Color {index + 1}"

            Case "#009296", "#AE8682", "#FE9D1E", "#1C76D0", "#D9A404", "#D8AC00", "#A30708", "#D3CEC2", "#DA346E", "#A4C911", "#C78407", "#C0D3D2", "#4155B6", "#BA3B45", "#999999", "#CCBAD2", "#607E4B", "#A7D6D6"
                If index = 0 Then Return "" Else Return $"RMMZ Clothing Color {index}"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps lowercase JSON part keys to part names. An unlisted key leaves partOrderName as
    ''' Nothing, and the name is returned only if Parts.Order contains it.
    ''' </summary>
    Private Function ConvertPartName(part As String) As String
        Dim partOrderName As String = Nothing
        Select Case part
            Case "body"
                partOrderName = "Body"
            Case "face"
                partOrderName = "Face"
            Case "fronthair"
                partOrderName = "FrontHair"
            Case "rearhair"
                partOrderName = "RearHair"
            Case "beard"
                partOrderName = "Beard"
            Case "ears"
                partOrderName = "Ears"
            Case "eyes"
                partOrderName = "Eyes"
            Case "eyebrows"
                partOrderName = "Eyebrows"
            Case "nose"
                partOrderName = "Nose"
            Case "mouth"
                partOrderName = "Mouth"
            Case "facialmark"
                partOrderName = "FacialMark"
            Case "beastears"
                partOrderName = "BeastEars"
            Case "tail"
                partOrderName = "Tail"
            Case "wing"
                partOrderName = "Wing"
            Case "clothing"
                partOrderName = "Clothing"
            Case "cloak"
                partOrderName = "Cloak"
            Case "acca"
                partOrderName = "AccA"
            Case "accb"
                partOrderName = "AccB"
            Case "glasses"
                partOrderName = "Glasses"
        End Select

        If Program.database.Parts.Order.Contains(partOrderName) Then
            Return partOrderName
        Else
            Return Nothing
        End If
    End Function
End Module
