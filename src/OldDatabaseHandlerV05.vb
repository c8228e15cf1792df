''' <summary>
''' Assembles a database from a folder of older .dat files, loading categories and parts, templates,
''' mask colors, gradients and randomizer limits in that order. Each file is optional: when it is
''' absent its section stays empty and no error is raised. Every loader opens its file once,
''' discards the leading version and tag lines, then reads fixed-order line records. Counts are
''' parsed with Val, so a blank or non-numeric count line yields zero records instead of an
''' exception.
''' </summary>
Friend Module OldDatabaseHandlerV05
    ''' <summary>
    ''' Every loader receives the same new database object and adds to it in place.
    ''' </summary>
    Public Function LoadDatabaseV05(databasePath As String) As RMXGEN_Database
        Dim parsedDatabase As New RMXGEN_Database
        Dim parsedPartListFile As String = IO.Path.Combine(databasePath, "category.dat")
        ' A missing file is silently passed over, leaving that section of the database empty.
        If IO.File.Exists(parsedPartListFile) Then
            LoadCategoriesAndPartsV05(parsedDatabase, parsedPartListFile)
        End If

        Dim parsedTemplateFile As String = IO.Path.Combine(databasePath, "template.dat")
        If IO.File.Exists(parsedTemplateFile) Then
            LoadTemplatesV05(parsedDatabase, parsedTemplateFile)
        End If

        Dim parsedMaskColorFile As String = IO.Path.Combine(databasePath, "maskcolors.dat")
        If IO.File.Exists(parsedMaskColorFile) Then
            LoadMaskColorsV05(parsedDatabase, parsedMaskColorFile)
        End If

        Dim parsedGradientFile As String = IO.Path.Combine(databasePath, "gradient.dat")
        If IO.File.Exists(parsedGradientFile) Then
            LoadGradientsV05(parsedDatabase, parsedGradientFile)
        End If

        Dim parsedRandomizerFile As String = IO.Path.Combine(databasePath, "randomizer.dat")
        If IO.File.Exists(parsedRandomizerFile) Then
            LoadRandomizerV05(parsedDatabase, parsedRandomizerFile)
            ' Cleaning runs only when a randomizer file was actually loaded.
            parsedDatabase.CleanRandomizer
        End If

        Return parsedDatabase
    End Function

#Region "Categories and Parts"
    ''' <summary>
    ''' Layout: version, tag, one discarded line, a part count and part keys. Two more discarded
    ''' lines follow, then a category count. Each category has two discarded lines, its key, a part
    ''' count and part keys.
    ''' </summary>
    Public Sub LoadCategoriesAndPartsV05(ByRef database As RMXGEN_Database, file As String)
        Using streamReader As New IO.StreamReader(file)
            streamReader.ReadLine() 'This is the version.
            streamReader.ReadLine() 'This is a tag for categories.
            Dim TemplateConfigurationV05_Name As String = streamReader.ReadLine 'Skipping outdated default part.
            Dim numberOfParts As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
            For i = 1 To numberOfParts
                Dim partKey As String = streamReader.ReadLine
                database.Parts.AddPart(partKey, partKey) 'Name = Key in version before 0.52
            Next

            ' These two lines separate the part list from the category list and are not used.
            streamReader.ReadLine()
            streamReader.ReadLine()
            Dim number As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)

            For j = 1 To number
                streamReader.ReadLine()
                streamReader.ReadLine()
                Dim categoryKey As String = streamReader.ReadLine

                ' The category is created before its parts are attached, since AddPartToCategory
                ' refers to it by key.
                database.AddCategory(categoryKey)
                Dim numberOfParts2 As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)

                For j2 = 1 To numberOfParts2
                    Dim partKey As String = streamReader.ReadLine
                    database.AddPartToCategory(categoryKey, partKey)
                Next
            Next
        End Using
    End Sub
#End Region

#Region "Templates"

    ''' <summary>
    ''' Every template is registered in a single configuration keyed "RMXGEN05". It is created only
    ''' when absent, so a repeated load adds to the existing one.
    ''' </summary>
    Public Sub LoadTemplatesV05(ByRef database As RMXGEN_Database, file As String)
        If Not database.TemplateConfigurations.ContainsKey("RMXGEN05") Then
            database.AddTemplateConfiguration("RMXGEN05", "Configuration Extended Generator v0.50-0.68", "Configuration imported from version 0.50-0.68 of the extended generator.")
        End If
        Using streamReader As New IO.StreamReader(file)
            streamReader.ReadLine() 'This is the version.
            streamReader.ReadLine() 'This is a tag for the templateV05 list.
            Dim TemplateConfigurationV05_Name As String = streamReader.ReadLine 'Skipping outdated default part.
            Dim numberOfTemplates As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
            ' Each record has four discarded lines, then key, name, x, y, width, height, z level,
            ' priority, coloring code, a layer count and that many identifier/x/y triplets.
            For i = 1 To numberOfTemplates
                streamReader.ReadLine() 'Skipping outdated index.
                streamReader.ReadLine() 'Skipping outdated ThumbnailIndex.
                streamReader.ReadLine() 'Skipping outdated DefaultPart.
                streamReader.ReadLine() 'Skipping outdated DefaultColor.
                Dim templateKey As String = streamReader.ReadLine 'Key not computed on old system. The "Part" on old system is vastly synonim to the key on the new one.
                Dim templateName As String = streamReader.ReadLine
                Dim x As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                Dim y As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                Dim width As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                Dim height As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                Dim zLevel As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                Dim priority As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                Dim coloringCode As String = streamReader.ReadLine
                ' Width and height belong to the template itself, while position, z level and
                ' priority go into the configuration entry for the same key.
                Dim v05Template As New RMXGEN_Template(templateKey, templateName, width, height)
                v05Template.SetColoringFromString(coloringCode)
                database.TemplateConfigurations("RMXGEN05").AddTemplate(templateKey, x, y, zLevel, priority)
                v05Template.SetColoringFromString(coloringCode)
                Dim numberOfLayers As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                For j = 1 To numberOfLayers
                    Dim identifier As String = streamReader.ReadLine
                    Dim posX As String = streamReader.ReadLine
                    Dim posY As String = streamReader.ReadLine
                    ' Layer positions are passed on as the raw text read from the file.
                    v05Template.AddLayer(identifier, posX, posY)
                Next
                ' The template is stored only after all of its layers have been read.
                database.AddTemplate(templateKey, v05Template)
            Next
        End Using
    End Sub
#End Region

#Region "Colors and Masks"

    ''' <summary>
    ''' Layout: version, tag, a default gradient line and a mask count. Each mask has a discarded
    ''' index, a discarded grouping line, key, name, a packed ARGB integer, a shadow flag, and a
    ''' count of template keys followed by those keys.
    ''' </summary>
    Public Sub LoadMaskColorsV05(ByRef database As RMXGEN_Database, file As String)
        Using streamReader As New IO.StreamReader(file)
            streamReader.ReadLine() 'This is the version.
            streamReader.ReadLine() 'This is the tag for mask color.
            Dim defaultGradient As String = streamReader.ReadLine
            Dim numberOfMasks As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
            For i = 1 To numberOfMasks
                streamReader.ReadLine() 'This is the index. Not used anymore and skipped.
                streamReader.ReadLine() 'Skipping the grouping value since it is now embeded in the key.
                Dim key As String = streamReader.ReadLine
                Dim name As String = streamReader.ReadLine
                ' The single-argument FromArgb overload reads the number as packed alpha, red,
                ' green and blue.
                Dim defaultColor As Color = Color.FromArgb(Microsoft.VisualBasic.Val(streamReader.ReadLine))
                ' The line converts to Boolean implicitly, so it is expected to hold text such as
                ' "True" or "False"; text that does not convert raises InvalidCastException.
                Dim isExcludingShadows As Boolean = streamReader.ReadLine
                Dim propagatedTemplate As New List(Of String)
                Dim number As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                For j = 1 To number
                    propagatedTemplate.Add(streamReader.ReadLine)
                Next
                Dim newMaskColor As New RMXGEN_MaskColor(key, name, New RMXGEN_Color(defaultColor), isExcludingShadows)
                ' The propagation template keys are handed over separately from the mask color
                ' object.
                database.AddMaskColor(key, newMaskColor, propagatedTemplate)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Layout: version, tag, a default category line, one discarded line, a category count and
    ''' category keys. A tag and a discarded line follow, then the gradient count. Each gradient has
    ''' two discarded lines, key, name, data and a type line.
    ''' </summary>
    Public Sub LoadGradientsV05(ByRef database As RMXGEN_Database, file As String)
        Using streamReader As New IO.StreamReader(file)
            streamReader.ReadLine() 'This is the version.
            streamReader.ReadLine() 'This is the tag. Skipped
            Dim DefaultGradientCategory As String = streamReader.ReadLine
            streamReader.ReadLine()
            Dim numberOfCategories As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
            For i = 1 To numberOfCategories
                Dim categoryKey As String = streamReader.ReadLine
                ' Old categories have no separate name, so the key is used as the name.
                database.AddGradientCategory(categoryKey, categoryKey) 'Category name is key in V05.
            Next
            ' Guarantees an "Other" category exists even if the file listed none.
            If Not database.GradientCategories.ContainsKey("Other") Then
                database.AddGradientCategory("Other", "Category for unsorted gradients.")
            End If
            streamReader.ReadLine() 'This is a tag. Skipped.
            streamReader.ReadLine() 'This is the number of gradients. Skipped.
            Dim numberOfGradients As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
            For i = 1 To numberOfGradients
                streamReader.ReadLine() 'This is the index. Not used anymore. Skipped
                streamReader.ReadLine() 'Name is name key for imported gradient.
                Dim gradientKey As String = streamReader.ReadLine
                Dim gradientName As String = streamReader.ReadLine
                Dim gradientData As String = streamReader.ReadLine
                Dim typeOfGradient As String = streamReader.ReadLine
                ' "Imported" builds the gradient from the data line. "Generated" reads a count and
                ' byte/color pairs and ignores the data line. Any other type adds an empty
                ' gradient and reads no further lines.
                If typeOfGradient = "Imported" Then
                    database.AddImportedGradient(gradientKey, gradientName, gradientData)
                ElseIf typeOfGradient = "Generated" Then
                    Dim ioNumberOfColors As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                    Dim ioColorData As New Dictionary(Of Byte, Color)
                    For j = 1 To ioNumberOfColors
                        Dim ioByte As Byte = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                        Dim ioColor As Color = Color.FromArgb(Microsoft.VisualBasic.Val(streamReader.ReadLine))
                        ' A repeated position byte overwrites the color stored earlier for that
                        ' position.
                        ioColorData(ioByte) = ioColor
                    Next
                    database.AddGeneratedGradient(gradientKey, gradientName, ioColorData)
                Else
                    database.AddGradient(gradientKey, gradientName, New Dictionary(Of Byte, RMXGEN_Color))
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Layout: version, tag, an old configuration line, one discarded line and a count, then key
    ''' and limit pairs passed to SetPartToRandomizer in file order.
    ''' </summary>
    Public Sub LoadRandomizerV05(ByRef database As RMXGEN_Database, file As String)
        Using streamReader As New IO.StreamReader(file)
            streamReader.ReadLine() 'This is the version.
            streamReader.ReadLine() 'This is the tag.
            Dim OldRandomConfiguration As String = streamReader.ReadLine
            streamReader.ReadLine()
            Dim number As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
            For i = 1 To number
                Dim categoryKey As String = streamReader.ReadLine
                ' Val gives 0 for a blank limit line, and that 0 is still passed on as the limit.
                Dim randomLimit As Integer = Microsoft.VisualBasic.Val(streamReader.ReadLine)
                database.SetPartToRandomizer(categoryKey, randomLimit)
            Next
        End Using
    End Sub
#End Region
End Module
