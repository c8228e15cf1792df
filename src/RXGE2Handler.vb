' Reads a binary RXGE2 package file into an RXGEPackage, reporting percentage progress while it
' reads. The stream is read strictly in order: header strings, then a counted list of templates
' with their layers, then a counted list of resources with categories, part, authors, tags, an
' optional icon and file entries. Duplicate template and layer keys are skipped and recorded as
' warnings. Duplicate resource and file names are renamed with a _Copy suffix. Images are not
' decoded while loading: only their stream offsets are kept, and ExtractImageFromImageData can
' later seek back to them.
Imports System.IO
Imports System.Security

Module RXGE2Handler
    ''' <summary>
    ''' Returns Nothing when the file is missing, so callers must check the result before using it.
    ''' </summary>
    Public Function LoadRXGE2(path As String, progress As IProgress(Of Tuple(Of Integer, String))) As RXGEPackage
        If IO.File.Exists(path) Then
            Return ReadRXGE2(path, progress)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Every field must be consumed even when its value is discarded, because the format has no
    ''' markers and any skipped read would misalign everything after it.
    ''' </summary>
    Private Function ReadRXGE2(path As String, progress As IProgress(Of Tuple(Of Integer, String))) As RXGEPackage
        Dim rxge As New RXGEPackage(2)

        ' The stream opens with two length-prefixed strings, which are read to move the reader
        ' past the header.
        Using strmRXGE As New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))
            Dim title As String = strmRXGE.ReadString()
            Dim version As String = strmRXGE.ReadString()

            ' Every imported template is registered under this single configuration key.
            rxge.TemplateConfigurations.Add("RXGE2", New RMXGEN_TemplateConfiguration("RXGE Imported", "Imported from RXGE file."))

            Dim templateNumber As Integer = strmRXGE.ReadInt32()

            Dim templateKeys As New List(Of String)

            For i = 1 To templateNumber
                ' Percentage uses floating division then truncates: i=1 of 3 gives 33.33, reported
                ' as 33.
                progress.Report(Tuple.Create(CInt(Int(i * 100 / templateNumber)), "Template reading"))
                Dim t_key As String = strmRXGE.ReadString
                Dim t_name As String = strmRXGE.ReadString
                Dim t_cat As Integer = strmRXGE.ReadInt32
                Dim t_subcat As Integer = strmRXGE.ReadInt32
                Dim t_x As Integer = strmRXGE.ReadInt32
                Dim t_y As Integer = strmRXGE.ReadInt32
                Dim t_setx As Integer = strmRXGE.ReadInt32
                Dim t_sety As Integer = strmRXGE.ReadInt32
                Dim t_color As Byte = strmRXGE.ReadByte()

                Dim t_template As New RMXGEN_Template(t_key, t_name, t_x, t_y)
                ' A stored byte of 1 selects Files; any other value selects Mask.
                t_template.Coloring = If(t_color = 1, RMXGEN_Template.COLOR_MODE.Files, RMXGEN_Template.COLOR_MODE.Mask)
                t_template.Tiles = New RMXGEN_XY(1, 1)

                Dim t_layernumber As Integer = strmRXGE.ReadInt32

                For j = 1 To t_layernumber
                    Dim t_layerkey As String = strmRXGE.ReadString
                    Dim t_layername As String = strmRXGE.ReadString
                    Dim t_layervar As String = strmRXGE.ReadString
                    ' Layer fields are already read before the duplicate check, so skipping a
                    ' layer keeps the stream aligned.
                    If t_template.Layers.ContainsKey(t_layerkey) Then
                        rxge.Warnings.Add($"Layer key {t_layerkey} has been found duplicated in template {t_key}. Skipping.")
                    Else
                        t_template.AddLayer(t_layerkey, t_layername, t_layervar)
                    End If
                Next

                ' A duplicate template's layers were still consumed above; only its registration
                ' is dropped, keeping the first occurrence.
                If Not rxge.Templates.ContainsKey(t_key) Then
                    rxge.Templates.Add(t_key, t_template)
                    rxge.TemplateConfigurations("RXGE2").AddTemplate(t_name, t_cat, t_subcat, t_setx, t_sety)
                    ' Each accepted template gets an empty nested bitmap dictionary here; nothing
                    ' in this reader fills it.
                    rxge.ResourceBitmaps.Add(t_key, New Dictionary(Of String, Dictionary(Of String, RXGEPackage.ImageData)))
                    templateKeys.Add(t_key)
                Else
                    rxge.Warnings.Add($"Template key {t_key} has been found duplicated. Skipping.")
                End If
            Next

            Dim resourceNumber As Integer = strmRXGE.ReadInt32
            For i = 1 To resourceNumber
                progress.Report(Tuple.Create(CInt(Int(i * 100 / resourceNumber)), "Resource reading"))
                Dim r_type As String = strmRXGE.ReadString
                Dim r_name As String = strmRXGE.ReadString

                ' The key joins type and name with trailing separators: type "A", name "B" gives
                ' "A|B|". If that key is taken, it becomes "A|B|_Copy1", then "A|B|_Copy2".
                Dim new_r_name = r_type + "|" + r_name + "|"
                Dim new_r_prev = new_r_name
                Dim contadorR As Integer = 0
                While rxge.Resources.ContainsKey(new_r_name)
                    contadorR += 1
                    new_r_name = $"{new_r_prev}_Copy{contadorR}"
                End While
                Dim r_resource As New RMXGEN_Resource(new_r_name) With {
                        .Authors = New List(Of String),
                        .Categories = New List(Of String),
                        .Name = new_r_name,
                        .Part = "",
                        .Tags = New List(Of String),
                        .Notes = "",
                        .Files = New Concurrent.ConcurrentDictionary(Of String, RMXGEN_ResourceFile)
                    }

                ' The icon flag comes before categories in the stream, but the icon bytes
                ' themselves come after the tags.
                Dim iconExists As Boolean = strmRXGE.ReadBoolean

                Dim categoryCount As Integer = strmRXGE.ReadInt32
                For j = 1 To categoryCount
                    Dim category As String = strmRXGE.ReadString
                    r_resource.Categories.Add(category)
                Next

                Dim partName As String = strmRXGE.ReadString
                r_resource.Part = partName

                Dim authorNumber As Integer = strmRXGE.ReadInt32
                For j = 1 To authorNumber
                    Dim author As String = strmRXGE.ReadString
                    r_resource.Authors.Add(author)
                Next

                Dim tagNumber As Integer = strmRXGE.ReadInt32
                For j = 1 To tagNumber
                    Dim tag As String = strmRXGE.ReadString
                    r_resource.Tags.Add(tag)
                Next

                If iconExists Then
                    rxge.ResourceIcons.Add(new_r_name, ExtractImageFromStream(strmRXGE))
                End If

                ' For each file entry, type 1 carries a mask ID string, while other types carry a
                ' mask-file Boolean instead.
                Dim bitmapNumber As Integer = strmRXGE.ReadInt32

                Dim bitmapStored As Integer = 0

                For j = 1 To bitmapNumber
                    Dim b_name As String = strmRXGE.ReadString
                    Dim b_type As Byte = strmRXGE.ReadByte
                    Dim b_template = strmRXGE.ReadString
                    Dim b_layer = strmRXGE.ReadString

                    Dim b_maskfile = CBool(False)
                    Dim b_maskid = ""
                    If b_type = 1 Then
                        b_maskid = strmRXGE.ReadString
                        ' Only type-1 entries are counted, so the first gets FileNumber 1 and the
                        ' second 2; all other entries get 0.
                        bitmapStored += 1
                    Else
                        b_maskfile = strmRXGE.ReadBoolean
                    End If

                    ' Renaming uses the same _Copy scheme as resources, but within this resource's
                    ' file dictionary only.
                    Dim new_b_prev = b_name
                    Dim contadorB As Integer = 0
                    While r_resource.Files.ContainsKey(b_name)
                        contadorB += 1
                        b_name = $"{new_b_prev}_Copy{contadorB}"
                    End While
                    ' TryAdd cannot fail here, since the loop above already guaranteed the key is
                    ' unused.
                    r_resource.Files.TryAdd(b_name, New RMXGEN_ResourceFile() With {
                        .IsMaskFile = b_maskfile,
                        .MaskID = b_maskid,
                        .Name = b_name,
                        .Layer = b_layer,
                        .Template = b_template,
                        .FileNumber = If(b_type = 1, bitmapStored, 0)
                    })
                Next

                rxge.Resources.Add(new_r_name, r_resource)
            Next
        End Using

        Return rxge
    End Function

    ''' <summary>
    ''' Records the position of the Int32 length prefix, not of the image bytes, then skips the
    ''' bytes. A size of 0 marks the image Empty and reads nothing more.
    ''' </summary>
    Private Function ExtractImageFromStream(strmB As BinaryReader) As RXGEPackage.ImageData
        Dim offset = strmB.BaseStream.Position
        Dim mSize As Integer = strmB.ReadInt32
        If mSize > 0 Then
            strmB.ReadBytes(mSize)
        End If

        Return New RXGEPackage.ImageData With {
            .Empty = (mSize = 0),
            .Offset = offset
        }
    End Function

    ''' <summary>
    ''' Seeks to the stored prefix offset and rereads the length, so the reader must be on the same
    ''' file the offsets came from. It returns Nothing for empty images. The bitmap is built from a
    ''' MemoryStream that is disposed on return.
    ''' </summary>
    Private Function ExtractImageFromImageData(strmB As BinaryReader, data As RXGEPackage.ImageData) As Bitmap
        strmB.BaseStream.Seek(data.Offset, SeekOrigin.Begin)
        Dim mSize As Integer = strmB.ReadInt32
        If mSize > 0 Then
            Using mStr As New MemoryStream(strmB.ReadBytes(mSize))
                Return New Bitmap(mStr)
            End Using
        Else
            Return Nothing
        End If
    End Function
End Module
