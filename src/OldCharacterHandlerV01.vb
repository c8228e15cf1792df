''' <summary>
''' Rebuilds a character from an early line-based save by reading records in strict sequence and
''' matching them by name or index onto the loaded database. OpenCharacterRXGC1 resets the shared
''' warnings list through CreateCharacterFromRXGC1, which peeks at the first line to pick a reader,
''' then replaces the character list with the result. The file carries no tags, so each Read routine
''' and its Skip twin must consume exactly the same lines, or every later record shifts.
''' </summary>
Friend Module OldCharacterHandlerV01
    ''' <summary>
    ''' Shared by every routine in this module and recreated at the start of each load, so the list
    ''' returned belongs to the latest import only.
    ''' </summary>
    Private warnings As List(Of String)
    ''' <summary>
    ''' Clears the character list and installs the import only when a character object came back;
    ''' otherwise the current characters are left as they were. The warnings are returned for the
    ''' caller to show.
    ''' </summary>
    Public Function OpenCharacterRXGC1(savePath As String) As List(Of String)
        Dim oldCharacter As RMXGEN_Character = CreateCharacterFromRXGC1(savePath)
        If oldCharacter IsNot Nothing Then
            characters.Clear()
            SetCurrentCharacter(oldCharacter)
        End If
        Return warnings
    End Function

    ''' <summary>
    ''' The file is opened once only to peek at its first line and is closed before the chosen
    ''' reader reopens it from the start. A first character of "v" selects the _006 reader; anything
    ''' else selects _005.
    ''' </summary>
    Private Function CreateCharacterFromRXGC1(savePath As String) As RMXGEN_Character
        ' Reset here so both branches append to a fresh list.
        warnings = New List(Of String)
        Dim isv005 As Boolean = True
        Using reader As New IO.StreamReader(savePath)
            Dim tempText As String = reader.ReadLine
            ' Mid is 1-based, so (1, 1) is the first character of the line.
            If Mid(tempText, 1, 1) = "v" Then
                isv005 = False
            End If
        End Using
        If isv005 Then
            Return CreateCharacterFromRXGC1_005(savePath)
        Else
            Return CreateCharacterFromRXGC1_006(savePath)
        End If
    End Function

    Private Function CreateCharacterFromRXGC1_005(savePath As String) As RMXGEN_Character
        Dim oldCharacter As RMXGEN_Character
        Return oldCharacter
    End Function

    'There is no tag in the text file so no way to check if the data allign. It is computed on assumption.
    Private Function CreateCharacterFromRXGC1_006(savePath As String) As RMXGEN_Character
        ' These three warnings are added on every import through this path, even when every record
        ' matches.
        warnings.Add("Since the oldest character system was index based, there is no guarantee of proper reconstruction.")
        warnings.Add("The software will try to assigne categories and parts based on the indexes.")
        warnings.Add("Colors cannot be calculated as they were indexed dependant and do not match the current configuration.")
        Dim oldCharacter As New RMXGEN_Character
        oldCharacter.InitializePropagatedMasks()
        Using streamReader As New IO.StreamReader(savePath)
            ' The first line holds the marker already checked by CreateCharacterFromRXGC1 and is
            ' discarded.
            streamReader.ReadLine()
            ' Val gives 0 for blank or non-numeric text, so a damaged count produces a character
            ' with no layers rather than an error.
            Dim numberOfLayers As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
            For i = 1 To numberOfLayers
                ' Each pass consumes one whole layer: a category line, a part line, a file index,
                ' a color block and an offset block.
                ReadCategoryData(oldCharacter, streamReader)
            Next
        End Using
        Return oldCharacter
    End Function

    ''' <summary>
    ''' The category line is matched against both keys and display names. The loop has no early
    ''' exit, so when several categories match, the last one enumerated wins.
    ''' </summary>
    Private Sub ReadCategoryData(character As RMXGEN_Character, strm As IO.StreamReader)
        Dim categoryName As String = strm.ReadLine
        Dim categoryKey As String = Nothing
        For Each category In database.categories
            If category.Key = categoryName OrElse category.Value.Name = categoryName Then
                categoryKey = category.Key
            End If
        Next
        If categoryKey IsNot Nothing Then
            ReadPartData(character, strm, categoryKey)
        Else
            warnings.Add($"Category {categoryName} is unknown. Data skipped.")
            ' The part line and the resource data must still be read so the next layer starts on
            ' its category line.
            SkipPartData(strm)
        End If
    End Sub

    Private Sub ReadPartData(character As RMXGEN_Character, strm As IO.StreamReader, categoryKey As String)
        Dim partName As String = strm.ReadLine
        Dim partKey As String = Nothing
        ' Part names are compared directly with the Details values. As with categories, the last
        ' match wins.
        For Each part In database.Parts.Details
            If part.Key = partName OrElse part.Value = partName Then
                partKey = part.Key
            End If
        Next
        If partKey IsNot Nothing Then
            ReadResourceData(character, strm, categoryKey, partKey)
        Else
            warnings.Add($"Part {partName} is unknown. Data skipped.")
            SkipResourceData(strm)
        End If
    End Sub

    ''' <summary>
    ''' Consumes the part line, then the same lines SkipResourceData reads.
    ''' </summary>
    Private Sub SkipPartData(strm As IO.StreamReader)
        strm.ReadLine()
        SkipResourceData(strm)
    End Sub

    ''' <summary>
    ''' Candidates are resources listing this category whose part equals partKey. Among them, a key
    ''' containing "_p" followed by the old index plus one is preferred. For example, with fileIdx
    ''' 2, the key "hair_p3_x" splits to "3_x", then to "3", and Val gives 3 = 2+1, so it is chosen.
    ''' </summary>
    Private Sub ReadResourceData(character As RMXGEN_Character, strm As IO.StreamReader, categoryKey As String, partKey As String)
        Dim fileIdx As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
        Dim possibleResourceKeys As New List(Of String)
        For Each resource In database.resources
            If resource.Value.categories.Contains(categoryKey) And
                resource.Value.part = partKey Then
                possibleResourceKeys.Add(resource.Key)
            End If
        Next
        If possibleResourceKeys.Count = 0 Then
            warnings.Add($"No matching resource found for fileId {fileIdx}. Data skipped.")
            ' Even with nothing to add, the color and offset blocks are read through to keep the
            ' reader aligned.
            SkipColorData(strm)
            SkipOffsetData(strm)
        Else
            Dim resourceKey As String = ""
            For Each key As String In possibleResourceKeys
                If InStr(key, "_p") > 0 Then
                    ' Split on "_p" followed by Last uses the text after the final "_p", so an
                    ' earlier "_p" in the key does not interfere.
                    Dim computedId As Integer = Microsoft.VisualBasic.Val(Split(Split(key, "_p").Last, "_").First)
                    If computedId = fileIdx + 1 Then 'Note that this is because old ID was 0 based and the new one is 1 based. That's why 1 has to be added here.
                        resourceKey = key
                        Exit For
                    End If
                End If
            Next
            If resourceKey = "" Then
                ' With no index match, the first candidate in the dictionary's enumeration order
                ' is used.
                resourceKey = possibleResourceKeys.First
            End If
            ' The element must be added before ReadOffsetData, which writes to Elements.Last.
            character.AddElementFromResource(database.OrganizedResources(resourceKey))
            ' Colors come before offsets in this layout, so they must be skipped first.
            SkipColorData(strm)
            ReadOffsetData(character, strm)
        End If
    End Sub

    ''' <summary>
    ''' A resource block is a file-index line, then a color block, then an offset block.
    ''' </summary>
    Private Sub SkipResourceData(strm As IO.StreamReader)
        strm.ReadLine()
        SkipColorData(strm)
        SkipOffsetData(strm)
    End Sub

    ''' <summary>
    ''' A color block is a count line followed by one line per mask.
    ''' </summary>
    Private Sub SkipColorData(strm As IO.StreamReader)
        Dim numberOfMasks As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
        For j = 1 To numberOfMasks
            strm.Readline
        Next
    End Sub

    ''' <summary>
    ''' Each offset is a triplet of template key, x and y. The full triplet is read even for an
    ''' unknown template so alignment holds. The indexer adds the offset or overwrites an existing
    ''' one.
    ''' </summary>
    Private Sub ReadOffsetData(character As RMXGEN_Character, strm As IO.StreamReader)
        Dim numberOfOffsets As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
        For j = 1 To numberOfOffsets
            Dim templateKey As String = strm.ReadLine
            Dim x As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
            Dim y As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
            If database.Templates.ContainsKey(templateKey) Then
                character.Elements.Last.Offsets(templateKey) = New RMXGEN_XY(x, y)
            Else
                warnings.Add($"Unknown template Key {templateKey}. Offset data skipped.")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads three lines per offset to match ReadOffsetData.
    ''' </summary>
    Private Sub SkipOffsetData(strm As IO.StreamReader)
        Dim numberOfOffsets As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
        For j = 1 To numberOfOffsets
            strm.ReadLine()
            strm.ReadLine()
            strm.ReadLine()
        Next
    End Sub
End Module
