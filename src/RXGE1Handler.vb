' Loads an RXGE1 package file into an RXGEPackage. LoadRXGE1 opens the file once so
' GetRXGE1Version can read the header, then reopens it with the reader that version selects.
' ReadRXGE1Newest parses a template section and then a resource section. Each resource's icon and
' per-template image files are stored as ImageData offsets into the file, not as decoded bitmaps.
' ExtractImageFromStream skips a length-prefixed image while recording where it starts, and
' ExtractImageFromImageData later seeks back to that offset to decode the Bitmap. Progress is
' reported as a percentage together with a phase label.
Imports System.IO
Imports System.IO.Compression

Module RXGE1Handler

    ''' <summary>
    ''' Version assigned to files that lack the marker-and-"RXGE" header; LoadRXGE1 compares against
    ''' it to pick the oldest-format reader.
    ''' </summary>
    Private Const DefaultOldestVersion = "0.05"

    Private Const RXGEVersion As Integer = 1

    ''' <summary>
    ''' Returns Nothing if the file doesn't exist, or after a message if the header can't be read or
    ''' the reader gives no package (the oldest format's reader reads none).
    ''' </summary>
    Public Function LoadRXGE1(path As String, progress As IProgress(Of Tuple(Of Integer, String))) As RXGEPackage
        ' A missing file returns Nothing with no message, unlike the other failures below.
        If File.Exists(path) = False Then Return Nothing

        Dim rxgeVersion As String = Nothing
        ' The header is read in its own Using block, so this stream is closed before the chosen
        ' reader opens the file again.
        Using strmB As New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))
            rxgeVersion = GetRXGE1Version(strmB)
        End Using

        Dim package As RXGEPackage = Nothing
        If rxgeVersion IsNot Nothing Then
            ' A Nothing version, from an unreadable header, skips both readers, so the error
            ' message below is shown.
            If rxgeVersion = DefaultOldestVersion Then package = ReadRXGE1Oldest(path, progress) Else package = ReadRXGE1Newest(path, progress)
        End If
        If package Is Nothing Then
            MessageBox.Show("There was an error while reading the RXGE1 file. Please make sure you've selected a file with the appropriate format.", "Error while reading RXGE1", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return package
    End Function

    ''' <summary>
    ''' Header layout: a UInt32.MaxValue marker, the length-prefixed string "RXGE", a second marker,
    ''' then the version string. A mismatch at any of these steps means the file is treated as the
    ''' oldest format. An exception, such as a file shorter than four bytes, returns Nothing.
    ''' </summary>
    Private Function GetRXGE1Version(strmB As BinaryReader) As String
        Try
            Dim marker = strmB.ReadUInt32
            If marker = UInt32.MaxValue Then
                Dim str = strmB.ReadString
                If str = "RXGE" Then
                    marker = strmB.ReadUInt32
                    If marker = UInt32.MaxValue Then Return strmB.ReadString
                End If
            End If
            Return DefaultOldestVersion
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function ReadRXGE1Oldest(path As String, progress As IProgress(Of Tuple(Of Integer, String))) As RXGEPackage
        Using strmB As New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))
        End Using


        Return Nothing
    End Function

    Private Function ReadRXGE1Newest(path As String, progress As IProgress(Of Tuple(Of Integer, String))) As RXGEPackage
        'Generate package object
        Dim package As New RXGEPackage(1)

        Dim additionallyIgnoredIDs As New List(Of Integer)

        Using strmB As New System.IO.BinaryReader(New System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read))
            'Check initial version
            strmB.ReadUInt32()
            ' These four reads repeat the header layout only to move the stream past it; the
            ' values are discarded because the caller already chose this reader.
            strmB.ReadString()
            'Check real config
            strmB.ReadUInt32()
            strmB.ReadString()

            'Aqui se asumirá que es un RXGE1

            'To differentiate from the vMV config
            package.TemplateConfigurations.Add("RXGE1", New RMXGEN_TemplateConfiguration("RXGE Imported", "Imported from RXGE file."))

            'Template list
            'Capture of templates
            Dim amount As Integer = strmB.ReadInt32
            ' Holds one entry per template in file order, with Nothing for duplicates. This keeps
            ' it aligned with the per-template blocks inside each resource, which are indexed by
            ' position.
            Dim readedTemplates As New List(Of String)
            For m As Integer = 1 To amount
                ' The percentage restarts for each phase; for example m = 1 of 3 gives Int(33.33)
                ' = 33. An amount of 0 skips the loop, so there is no division by zero.
                progress.Report(Tuple.Create(CInt(Int((m * 100) / amount)), "Template reading"))

                Dim templateKey As String = strmB.ReadString
                Dim tKPath As String = strmB.ReadString
                ' Record order per template: key, path, offset X and Y, box X and Y, two integers
                ' for the configuration, then the layer list and mask key count.
                Dim offX As Integer = strmB.ReadInt32
                Dim offY As Integer = strmB.ReadInt32
                Dim boxX As Integer = strmB.ReadInt32
                Dim boxY As Integer = strmB.ReadInt32
                Dim mVar, mCo As Integer
                mVar = strmB.ReadInt32
                mCo = strmB.ReadInt32

                Dim layerKey As New List(Of String)
                Dim layersC As Integer = strmB.ReadInt32
                For l As Integer = 1 To layersC
                    layerKey.Add(strmB.ReadString)
                Next

                Dim maskKeys As Integer = strmB.ReadInt32

                ' Only the mask key count is used here: 0 selects file coloring and any other
                ' value selects mask coloring.
                Dim template As New RMXGEN_Template(tKPath, templateKey, boxX, boxY) With {.Coloring = If(maskKeys = 0, RMXGEN_Template.COLOR_MODE.Files, RMXGEN_Template.COLOR_MODE.Mask), .Tiles = New RMXGEN_XY(1, 1)}
                'Lectura inversa
                For l As Integer = layerKey.Count - 1 To 0 Step -1
                    ' Layers are added from the last one read back to the first.
                    template.AddLayer(layerKey.Item(l), layerKey.Item(l), "")
                Next
                'Checks if exists the same template key, or if not included
                If package.Templates.ContainsKey(tKPath) = False Then
                    ' Templates and bitmap groups are keyed by path, while the configuration entry
                    ' uses the template key.
                    package.Templates.Add(tKPath, template)
                    package.TemplateConfigurations("RXGE1").AddTemplate(templateKey, offX, offY, mVar, mCo)
                    package.ResourceBitmaps.Add(tKPath, New Dictionary(Of String, Dictionary(Of String, RXGEPackage.ImageData)))
                    readedTemplates.Add(tKPath)
                Else
                    package.Warnings.Add($"Template key {tKPath} has been found duplicated. Skipping.")
                    ' The Nothing placeholder keeps indexes aligned, so a duplicate's blocks are
                    ' still read to advance the stream but their data is dropped.
                    readedTemplates.Add(Nothing)
                End If
            Next

            'Capture of files
            Dim amountR As Integer = strmB.ReadInt32
            For m As Integer = 1 To amountR
                progress.Report(Tuple.Create(CInt(Int((m * 100) / amountR)), "Resource reading"))

                'RXGE1 format was alike RMXGEN one, with a relation
                'between RXGEResource and RMXGEN_Resource
                Dim RSrcC As String = strmB.ReadString
                ' Record order per resource: category, a flag not used below, file name, author,
                ' part, then the mask colors.
                Dim RSrcR1F As Boolean = strmB.ReadBoolean
                Dim RSrcF1N As String = strmB.ReadString
                Dim RSrcAuth As String = strmB.ReadString
                Dim RSrcP As String = strmB.ReadString
                'RXGE 1 Color Linkage not imported
                Dim amountC As Integer = strmB.ReadInt32
                For n As Integer = 1 To amountC 'Mask colors
                    Dim RSrcCLC As Integer = strmB.ReadInt32
                    ' A negative first value ends the entry, with no further color data read. Only
                    ' the first occurrence of each color ID is kept, so later RGB values for it
                    ' are ignored.
                    If RSrcCLC > -1 Then
                        'Read color info
                        Dim RSrcCID As String = strmB.ReadString
                        Dim RSrcCNP As Boolean = strmB.ReadBoolean
                        Dim RSrcCR As Byte = strmB.ReadByte
                        Dim RSrcCG As Byte = strmB.ReadByte
                        Dim RSrcCB As Byte = strmB.ReadByte
                        If package.MaskColors.ContainsKey(RSrcCID) = False Then
                            'Add new color
                            Dim newCol As New RMXGEN_MaskColor With {.Categories = New List(Of String) From {"RXGE1"}, .Key = RSrcCID, .Name = RSrcCID, .Propagates = RSrcCNP, .Color = New RMXGEN_Color(RSrcCR, RSrcCG, RSrcCB)}
                            package.MaskColors.Add(RSrcCID, newCol)
                        End If
                    End If
                Next

                ' Name collisions get numbered suffixes: if "Male_Hair" exists, the next becomes
                ' "Male_Hair_Copy1", then "Male_Hair_Copy2".
                Dim suggestedName = $"{RSrcC}_{RSrcF1N}"
                Dim autoName As String = suggestedName
                Dim autoNameNum As Integer = 0
                While package.Resources.ContainsKey(suggestedName)
                    autoNameNum += 1
                    suggestedName = $"{autoName}_Copy{autoNameNum}"
                End While

                Dim newResource As New RMXGEN_Resource(suggestedName) With {.Authors = New List(Of String) From {RSrcAuth}, .Categories = New List(Of String) From {RSrcC}, .Name = suggestedName, .Part = RSrcP, .Tags = New List(Of String) From {RSrcAuth}, .Notes = "", .Files = New Concurrent.ConcurrentDictionary(Of String, RMXGEN_ResourceFile)}
                ' The icon comes right after the mask colors and is stored only as an offset.
                package.ResourceIcons.Add(suggestedName, ExtractImageFromStream(strmB))

                ' There is one block per template in the header, duplicates included, always in
                ' the same order, so amount is reused from the template section.
                For v As Integer = 0 To amount - 1
                    Dim vTemplate As String = readedTemplates(v)
                    If vTemplate IsNot Nothing Then package.ResourceBitmaps(vTemplate).Add(suggestedName, New Dictionary(Of String, RXGEPackage.ImageData))
                    Dim ifC = strmB.ReadInt32
                    For f As Integer = 1 To ifC 'Image files per layer
                        Dim rF1mf As Boolean = strmB.ReadBoolean 'Mask
                        Dim rF1mv As Integer = strmB.ReadInt32
                        Dim rF1n As String = strmB.ReadString
                        Dim rF1lay As String = strmB.ReadString
                        Dim rF1tp As String = strmB.ReadString

                        ' Both images are consumed before the duplicate-template check, so a
                        ' skipped block still leaves the stream positioned at the next record. The
                        ' mask image exists only when the flag is set; otherwise an Empty
                        ' placeholder is used without reading.
                        Dim rF1 As RXGEPackage.ImageData = ExtractImageFromStream(strmB)
                        Dim rF1mk As RXGEPackage.ImageData = If(rF1mf, ExtractImageFromStream(strmB), New RXGEPackage.ImageData With {.Empty = True})

                        If vTemplate Is Nothing Then Continue For

                        Dim suggestedFName As String = rF1n
                        Dim autoFNum As Integer = 0
                        ' File names are made unique within the resource in the same way as
                        ' resource names.
                        While newResource.Files.ContainsKey(rF1n)
                            autoFNum += 1
                            rF1n = $"{suggestedFName}_Copy{autoFNum}"
                        End While

                        ' FileNumber is the 1-based position within this template block, and the
                        ' mask integer is stored as its string form.
                        newResource.Files.TryAdd(rF1n, New RMXGEN_ResourceFile With {.IsMaskFile = False, .MaskID = CStr(rF1mv), .Name = rF1n, .Layer = rF1lay, .Template = rF1tp, .FileNumber = f})
                        package.ResourceBitmaps(vTemplate)(suggestedName).Add(rF1n, rF1)
                        If rF1mf Then
                            ' The mask companion is named with a "_c" suffix and stored with
                            ' FileNumber 1 and an empty MaskID.
                            Dim idmf As String = $"{rF1n}_c"
                            newResource.Files.TryAdd(idmf, New RMXGEN_ResourceFile With {.IsMaskFile = True, .MaskID = "", .Name = idmf, .Layer = rF1lay, .Template = rF1tp, .FileNumber = 1})
                            package.ResourceBitmaps(vTemplate)(suggestedName).Add(idmf, rF1mk)
                        End If
                    Next
                Next

                ' The resource is added only after all its blocks are read, so the naming loop
                ' above only sees earlier resources.
                package.Resources.Add(suggestedName, newResource)
            Next
        End Using

        Return package
    End Function

    Private Function ExtractImageFromStream(strmB As BinaryReader) As RXGEPackage.ImageData
        ' The position of the length prefix is recorded, not the data's, because
        ' ExtractImageFromImageData reads the prefix again after seeking.
        Dim pos As Long = strmB.BaseStream.Position
        Dim itemLength As Integer = strmB.ReadInt32
        ' A length larger than the remaining bytes throws instead of yielding a truncated image. A
        ' zero length marks the ImageData as Empty.
        If itemLength > strmB.BaseStream.Length - strmB.BaseStream.Position Then Throw New EndOfStreamException()
        If itemLength > 0 Then strmB.ReadBytes(itemLength)
        Return New RXGEPackage.ImageData With {.Empty = itemLength = 0, .Offset = pos}
    End Function

    Private Function ExtractImageFromImageData(strmB As BinaryReader, data As RXGEPackage.ImageData) As Bitmap
        ' The offset points at the length prefix written by ExtractImageFromStream. A zero length
        ' returns Nothing; otherwise the bytes are copied into a MemoryStream for the Bitmap to
        ' decode.
        strmB.BaseStream.Seek(data.Offset, SeekOrigin.Begin)
        Dim itemLength As Integer = strmB.ReadInt32
        If itemLength > strmB.BaseStream.Length - strmB.BaseStream.Position Then Throw New EndOfStreamException()
        If itemLength > 0 Then
            Using ms As New MemoryStream(strmB.ReadBytes(itemLength))
                Return New Bitmap(ms)
            End Using
        Else
            Return Nothing
        End If
    End Function

End Module
