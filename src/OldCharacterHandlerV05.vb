''' <summary>
''' Rebuilds a character from a later line-based save whose elements name their resources directly
''' by key. OpenCharacterRXGC2 resets the module's warnings through CreateCharacterFromRXGC2, skips
''' a six-line header, and reads one element block per counted element. Each block adds an element,
''' then fills its offsets and colors; ReadColorData and ReadOffsetData write to the character's
''' last element, so the element must be added first. Unknown resources are passed over with Skip
''' routines that consume exactly the lines their Read twins would.
''' </summary>
Friend Module OldCharacterHandlerV05
    ''' <summary>
    ''' Separate from the V01 module's list. It is recreated on each load and returned to the
    ''' caller.
    ''' </summary>
    Private warnings As List(Of String)
    ''' <summary>
    ''' Replaces the character list only when a character was built; the warnings come back either
    ''' way.
    ''' </summary>
    Public Function OpenCharacterRXGC2(savePath As String) As List(Of String)
        Dim oldCharacter As RMXGEN_Character = CreateCharacterFromRXGC2(savePath)
        If oldCharacter IsNot Nothing Then
            characters.Clear()
            SetCurrentCharacter(oldCharacter)
        End If
        Return warnings
    End Function

    Private Function CreateCharacterFromRXGC2(savePath As String) As RMXGEN_Character
        warnings = New List(Of String)
        Dim oldCharacter As New RMXGEN_Character
        ' Called before any color is read, since ReadColorData checks PropagatedMaskColors for
        ' mask keys.
        oldCharacter.InitializePropagatedMasks()
        Using streamReader As New IO.StreamReader(savePath)
            ' The six header lines are discarded without being inspected.
            streamReader.ReadLine()
            streamReader.ReadLine()
            streamReader.ReadLine()
            streamReader.ReadLine()
            streamReader.ReadLine()
            streamReader.ReadLine()
            Dim numberOfElements As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
            For i = 1 To numberOfElements
                ReadElementData(oldCharacter, streamReader)
            Next
        End Using
        Return oldCharacter
    End Function

    ''' <summary>
    ''' An element block has two discarded lines, a part line and a resource key line, then an
    ''' offset block and a color block, in that order.
    ''' </summary>
    Private Sub ReadElementData(character As RMXGEN_Character, strm As IO.StreamReader)
        strm.ReadLine()
        strm.ReadLine()
        Dim elementPart As String = strm.ReadLine
        Dim elementResource As String = strm.ReadLine
        ' Fallback key: "Hair Long" is tried first as written, then as "HairLong". An exact match
        ' takes precedence.
        Dim elementResourceClean As String = Replace(elementResource, " ", "")
        If database.OrganizedResources.ContainsKey(elementResource) Then
            character.AddElementFromResource(database.OrganizedResources(elementResource))
            ReadOffsetData(character, strm)
            ReadColorData(character, strm)
        ElseIf database.OrganizedResources.ContainsKey(elementResourceClean) Then
            character.AddElementFromResource(database.OrganizedResources(elementResourceClean))
            ReadOffsetData(character, strm)
            ReadColorData(character, strm)
        Else
            ' Both blocks are still consumed, in the same offset-then-color order as the read
            ' branches.
            warnings.Add($"Unknown resource {elementResource}. Data skipped.")
            SkipOffsetData(strm)
            SkipColorData(strm)
        End If
    End Sub

    ''' <summary>
    ''' The first line of the offset block is a discarded tag, followed by a count and then key/x/y
    ''' triplets.
    ''' </summary>
    Private Sub ReadOffsetData(character As RMXGEN_Character, strm As IO.StreamReader)
        strm.ReadLine()
        Dim numberOfOffsets As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
        For j = 1 To numberOfOffsets
            Dim templateKey As String = strm.ReadLine
            Dim x As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
            Dim y As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
            If database.Templates.ContainsKey(templateKey) Then
                ' Elements.Last is the element just added by ReadElementData.
                character.Elements.Last.Offsets(templateKey) = New RMXGEN_XY(x, y)
            Else
                warnings.Add($"Unknown template Key {templateKey}. Offset data skipped.")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors ReadOffsetData line for line: a tag, a count, then three lines per offset.
    ''' </summary>
    Private Sub SkipOffsetData(strm As IO.StreamReader)
        strm.ReadLine()
        Dim numberOfOffsets As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
        For j = 1 To numberOfOffsets
            strm.ReadLine()
            strm.ReadLine()
            strm.ReadLine()
        Next
    End Sub

    ''' <summary>
    ''' Each color entry has a mask key and a color category key, plus a gradient data line unless
    ''' the category is "-1". The gradient is found by comparing color data among gradients of that
    ''' category; the loop does not exit, so the last equal one wins.
    ''' </summary>
    Private Sub ReadColorData(character As RMXGEN_Character, strm As IO.StreamReader)
        strm.ReadLine()
        Dim numberOfColors As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
        For j = 1 To numberOfColors
            Dim maskKey As String = strm.ReadLine
            Dim colorCategoryKey As String = strm.ReadLine
            ' A "-1" entry has no data line, so continuing here keeps the reader aligned.
            If colorCategoryKey = "-1" Then
                Continue For
            End If
            Dim propagatedColorGradientData As String = strm.ReadLine
            ' A throwaway gradient with an empty key and name, built only to compare its parsed
            ' data against database gradients.
            Dim TestGradient As New RMXGEN_Gradient("", "", propagatedColorGradientData)
            Dim colorGradientKey As String = Nothing
            For Each gradient In database.Gradients
                If gradient.Value.Category <> colorCategoryKey Then
                    Continue For
                ElseIf gradient.Value.IsColorEqualToColor(TestGradient.Data) Then
                    colorGradientKey = gradient.Key
                End If
            Next

            ' A key in the character's propagated masks takes precedence over an element mask with
            ' the same key.
            If character.PropagatedMaskColors.ContainsKey(maskKey) Then
                If colorGradientKey Is Nothing Then
                    ' The mask's existing value is left untouched.
                    warnings.Add($"Unknown color gradient found. Color reset to default.")
                Else
                    character.PropagatedMaskColors(maskKey) = colorGradientKey
                End If
            ElseIf character.Elements.Last.MaskColors.ContainsKey(maskKey) Then
                If colorGradientKey Is Nothing Then
                    warnings.Add($"Unknown color gradient found. Color reset to default.")
                Else
                    character.Elements.Last.MaskColors(maskKey) = colorGradientKey
                End If
            Else
                warnings.Add($"Unknown mask color key {maskKey}. This color has been ignored.")
            End If
        Next
    End Sub

    Private Sub SkipColorData(strm As IO.StreamReader)
        strm.ReadLine()
        Dim numberOfColors As Integer = Microsoft.VisualBasic.Val(strm.ReadLine)
        For j = 1 To numberOfColors
            strm.ReadLine()
            ' The ReadLine inside the condition consumes the category line; the data line is read
            ' only when that line is not "-1", matching ReadColorData.
            If strm.ReadLine <> "-1" Then
                strm.ReadLine()
            End If
        Next
    End Sub
End Module
