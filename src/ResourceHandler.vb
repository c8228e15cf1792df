Imports System.Collections.Concurrent
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Serilog

''' <summary>
''' Imports a folder of part pictures. Each file is parsed into a resource in the database and
''' copied to destinationPath\&lt;resource name&gt;.
''' </summary>
Class ResourceHandler

    Private ReadOnly progressBar As ProgressBar
    Private ReadOnly rules As ImportMakerRules

    Private ReadOnly sourcePath As String
    Private ReadOnly destinationPath As String

    Private ReadOnly database As RMXGEN_Database

    ''' <summary>
    ''' Paths being handled right now. A path already present is skipped, so one file is never
    ''' processed twice at the same time.
    ''' </summary>
    Private processingFiles As New ConcurrentDictionary(Of String, Boolean)

    Public Sub New(rules As ImportMakerRules, sourcePath As String,
                   destinationPath As String, progressBar As ProgressBar,
                   ByRef database As RMXGEN_Database)
        Me.progressBar = progressBar
        Me.database = database
        Me.rules = rules
        processingFiles = New ConcurrentDictionary(Of String, Boolean)
        Me.sourcePath = sourcePath
        Me.destinationPath = destinationPath
    End Sub

    ''' <summary>
    ''' The entry is removed once the work is done, so a later run can handle the same path again.
    ''' </summary>
    Private Sub ProcessAndCopyFileAsync(ByVal filePath As String)
        ' Attempt to add the file to the dictionary as "processed"
        If processingFiles.TryAdd(filePath, True) Then
            ' If successful, process and copy the file
            ProcessAndCopyFile(filePath)
            ' Remove the file from the dictionary since processing is complete
            processingFiles.TryRemove(filePath, Nothing)
        End If
    End Sub

    Private Function GetAllFiles() As List(Of String)

        Dim files As New List(Of String)
        ' AllDirectories lists every nested folder once, so each file is collected once. Files
        ' lying directly in sourcePath are not included.
        Dim subdirs() As String = Directory.GetDirectories(sourcePath, "*", SearchOption.AllDirectories)

        ' Process each file in the subdirectories (essentially treating this as a root directory sort)
        For Each subdir In subdirs
            files.AddRange(Directory.GetFiles(subdir))
        Next

        Return files 'Will always return valid file list
    End Function

    Private Sub ProcessAndCopyFile(filePath As String)
        Dim identifier As String = Path.GetFileNameWithoutExtension(filePath)
        ' Example: ...\Art\Variation\Hair\Body_Hair_p2.png gives category "Variation" and
        ' variation "Hair". For a first-level folder, the category is the name of sourcePath
        ' itself.
        Dim categories As String() = Path.GetDirectoryName(filePath).Split(Path.DirectorySeparatorChar)

        If categories.Length >= 2 Then
            Dim category As String = categories(categories.Length - 2)
            Dim variation As String = categories(categories.Length - 1)

            ' Order matters. The regexes are unanchored, and each later pattern also matches names
            ' meant for an earlier one (_c2_m1 also fits _c2, _c and _p), so they run from most to
            ' least specific.
            Dim resourceName As String = ""
            'Is main item pattern matched
            If Not category = "Variation" Then
                'Icon for main items
                If IsParsedFiledResourceWithMask(variation, identifier, resourceName) Then
                    Log.Debug($"Imported Filed Resource picture with Mask Id : {filePath}")
                ElseIf IsParsedFiledResourceNoMask(variation, identifier, resourceName) Then
                    Log.Debug($"Imported Filed Resource picture with no Mask Id : {filePath}")
                ElseIf IsParsedMaskedResourceMask(variation, identifier, resourceName) Then
                    Log.Debug($"Imported Masked Resource mask picture : {filePath}")
                ElseIf IsParsedMaskedResourceRegular(variation, identifier, resourceName) Then
                    Log.Debug($"Imported Masked Resource picture : {filePath}")
                Else
                    Log.Warning($"File {identifier} has been skipped as it doesn't follow any known pattern.")
                End If
            Else
                ' Variation folders accept only the plain _p<id> form. A trailing suffix after the
                ' id still matches, because the pattern is unanchored.
                If IsParsedMaskedResourceRegular(variation, identifier, resourceName) Then
                    Log.Debug($"Imported Variation Resource icon picture : {filePath}")
                Else
                    Log.Warning($"Variation file {identifier} has been skipped as it doesn't follow any known pattern.")
                End If
            End If

            ' A skipped file leaves resourceName empty and is not copied.
            If resourceName = "" Then Exit Sub
            ' Combine path for new destination & make the directory if it doesn't exist
            Dim fileName As String = Path.GetFileName(filePath)
            Dim targetResourcePath As String = Path.Combine(destinationPath, resourceName)
            Directory.CreateDirectory(targetResourcePath)
            'Copy to the target resource folder path
            Dim targetPath As String = Path.Combine(targetResourcePath, fileName)
            ' Overwrite is on, so rerunning the import replaces earlier copies with the same file
            ' name.
            File.Copy(filePath, targetPath, True)
        Else
            Log.Warning($"File {identifier} has been skipped as it doesn't follow any known pattern.")
        End If
    End Sub

    ''' <summary>
    ''' \w also matches '_', so the greedy template keeps every segment but the last one before _p.
    ''' For example, "A_B_Front_p03" gives template "A_B" and layer "Front".
    ''' </summary>
    Private Sub MatchStandardGroups(matched As Match, category As String, ByRef template As String, ByRef layer As String, ByRef name As String)
        template = matched.Groups("template").Value
        layer = matched.Groups("layer").Value

        'Check database
        Dim assignedPart As String = layer
        ' Falls back to the layer name when the template or the layer is not in the database.
        If database.Templates.ContainsKey(template) Then
            If database.Template(template).Layers.ContainsKey(layer) Then
                assignedPart = database.Template(template).Layers(layer).AssociatedPart
            End If
        End If

        ' Example: Prefix "Gen", category "Hair", layer "Front" with no database part, and id "03"
        ' give "Gen_Hair_Front_p03". The id stays text, so "p3" and "p03" become separate
        ' resources.
        name = $"{rules.Prefix}_{category}_{assignedPart}_p{matched.Groups("resourceID").Value}"
    End Sub

    ''' <summary>
    ''' Only the first file with a given resource name creates the resource. Part comes from the
    ''' first file whose template and layer give one (an icon file has no template), and later files
    ''' only join Files. A second file with the same name without extension is not added. Blank
    ''' author and tag entries are dropped, so an empty rule string yields an empty list.
    ''' </summary>
    Private Sub AddNewMakerResource(resourceName As String, fileName As String, category As String, file As RMXGEN_ResourceFile)

        ' Split the input string by comma
        Dim parts() As String = rules.Authors.Split(",")
        Dim strippedAuthors As New List(Of String)
        Dim tags As New List(Of String)

        ' Trim whitespace from each part and add to the list if not empty
        For Each part In parts
            Dim trimmedPart As String = Trim(part)
            If Not String.IsNullOrEmpty(trimmedPart) Then
                strippedAuthors.Add(trimmedPart)
            End If
        Next

        ' Split the input string by comma
        parts = rules.Tags.Split(",")

        ' Trim whitespace from each part and add to the list if not empty
        For Each part In parts
            Dim trimmedPart As String = Trim(part)
            If Not String.IsNullOrEmpty(trimmedPart) Then
                tags.Add(trimmedPart)
            End If
        Next

        'Create the resource and add the file to it
        Dim filePart As String = database.PartAssociatedWithLayerTemplate(file.Template, file.Layer)
        database.Resources.TryAdd(resourceName, New RMXGEN_Resource(resourceName) With {
                                           .Categories = New List(Of String) From {category},
                                           .Authors = strippedAuthors,
                                           .Notes = rules.Notes,
                                           .Tags = tags,
                                           .Part = filePart
                                           })
        If filePart <> "" AndAlso database.Resources(resourceName).Part = "" Then database.Resources(resourceName).Part = filePart
        'Add the file to the resource createed
        database.Resources(resourceName).Files.TryAdd(fileName, file)
    End Sub

    Private Function IsParsedFiledResourceWithMask(category As String, fileName As String, ByRef resourceName As String) As Boolean
        ' Define the regex pattern
        Dim pattern As New Regex("(?<template>\w+)_(?<layer>\w+)_p(?<resourceID>\d+)_c(?<fileNumber>\d+)_m(?<maskID>\d+)")

        ' Match the file name against the pattern
        Dim matched As Match = pattern.Match(fileName)

        ' Check if the file is a match
        If matched.Success Then
            Dim template As String = ""
            Dim layer As String = ""

            'Looks up the template and layer in the database and builds the resource name
            MatchStandardGroups(matched, category, template, layer, resourceName)

            'Add the new resource
            AddNewMakerResource(resourceName, fileName, category, New RMXGEN_ResourceFile With {
                .Template = template,
                .Layer = layer,
                .Name = resourceName,
                .MaskID = MaskKeyFromId(matched.Groups("maskID").Value),
                .IsMaskFile = False,
                .FileNumber = CInt(Val(matched.Groups("fileNumber").Value))
                })
            Return True
        Else
            Return False 'Did not match pattern
        End If
    End Function

    Private Function IsParsedFiledResourceNoMask(category As String, fileName As String, ByRef resourceName As String) As Boolean
        ' Define the regex pattern
        Dim pattern As New Regex("(?<template>\w+)_(?<layer>\w+)_p(?<resourceID>\d+)_c(?<fileNumber>\d+)")

        ' Match the file name against the pattern
        Dim matched As Match = pattern.Match(fileName)

        ' Check if the file is a match
        If matched.Success Then
            Dim template As String = ""
            Dim layer As String = ""

            'Looks up the template and layer in the database and builds the resource name
            MatchStandardGroups(matched, category, template, layer, resourceName)

            'Add the new resource
            AddNewMakerResource(resourceName, fileName, category, New RMXGEN_ResourceFile With {
                .Template = template,
                .Layer = layer,
                .Name = resourceName,
                .MaskID = "",
                .IsMaskFile = False,
                .FileNumber = CInt(Val(matched.Groups("fileNumber").Value))
                })
            Return True
        Else
            Return False 'Did not match pattern
        End If
    End Function

    ''' <summary>
    ''' Form template_layer_p&lt;id&gt;. The file number is fixed at 1.
    ''' </summary>
    Private Function IsParsedMaskedResourceRegular(category As String, fileName As String, ByRef resourceName As String) As Boolean
        ' Define the regex pattern
        Dim pattern As New Regex("(?<template>\w+)_(?<layer>\w+)_p(?<resourceID>\d+)")

        ' Match the file name against the pattern
        Dim matched As Match = pattern.Match(fileName)

        ' Check if the file is a match
        If matched.Success Then
            Dim template As String = ""
            Dim layer As String = ""

            'Looks up the template and layer in the database and builds the resource name
            MatchStandardGroups(matched, category, template, layer, resourceName)

            'Add the new resource
            AddNewMakerResource(resourceName, fileName, category, New RMXGEN_ResourceFile With {
                .Template = template,
                .Layer = layer,
                .Name = resourceName,
                .MaskID = "",
                .IsMaskFile = False,
                .FileNumber = 1
                })
            Return True
        Else
            Return False 'Did not match pattern
        End If
    End Function

    ''' <summary>
    ''' Mask picture: _c follows the id. Names with digits after _c have already been taken by the
    ''' earlier checks.
    ''' </summary>
    Private Function IsParsedMaskedResourceMask(category As String, fileName As String, ByRef resourceName As String) As Boolean
        ' Define the regex pattern
        Dim pattern As New Regex("(?<template>\w+)_(?<layer>\w+)_p(?<resourceID>\d+)_c")

        ' Match the file name against the pattern
        Dim matched As Match = pattern.Match(fileName)

        ' Check if the file is a match
        If matched.Success Then
            Dim template As String = ""
            Dim layer As String = ""

            'Looks up the template and layer in the database and builds the resource name
            MatchStandardGroups(matched, category, template, layer, resourceName)

            'Add the new resource
            AddNewMakerResource(resourceName, fileName, category, New RMXGEN_ResourceFile With {
                .Template = template,
                .Layer = layer,
                .Name = resourceName,
                .MaskID = "",
                .IsMaskFile = True,
                .FileNumber = 1
                })
            Return True
        Else
            Return False 'Did not match pattern
        End If
    End Function

    'Checks the database for the new name associated with that id & sets it
    Private Function MaskKeyFromId(idStr As String) As String
        ' Both lists are rebuilt on each call and must stay in the same order, since mask id n
        ' selects entry n-1 in each.
        Dim maskKeyListMV As List(Of String) = ResourceHandler.MaskKeyListMV()
        Dim maskKeyListMZ As List(Of String) = ResourceHandler.MaskKeyListMZ()

        ' Val yields 0 for an empty string, so id 0 means no mask. Example: "03" becomes index 2,
        ' which is MV_Hair1 or MZ_Hair1.
        Dim id As Integer = CInt(Val(idStr)) - 1
        If id = -1 Then
            Return "" 'Skipped key
        End If

        'Check MV candidates
        If id < maskKeyListMV.Count Then
            ' MV wins when its key is in MaskColors. MZ is tried only when it is not.
            If database.MaskColors.ContainsKey(maskKeyListMV(id)) Then
                ' Returns the stored colour's own Key, not the list string.
                Return database.MaskColors(maskKeyListMV(id)).Key
            End If
        End If

        'Check MZ candidates
        If id < maskKeyListMZ.Count Then
            If database.MaskColors.ContainsKey(maskKeyListMZ(id)) Then
                Return database.MaskColors(maskKeyListMZ(id)).Key
            End If
        End If

        ' Reached when the id is above 24 or neither key is in MaskColors.
        Return ""
    End Function

    ''' <summary>
    ''' 24 entries, where the position is the mask id minus 1. Keep this in step with MaskKeyListMZ.
    ''' </summary>
    Private Shared Function MaskKeyListMV() As List(Of String)
        Return New List(Of String) From {"MV_Skin",
                                                    "MV_Eyes",
                                                    "MV_Hair1",
                                                    "MV_Hair2",
                                                    "MV_FMark",
                                                    "MV_BEar",
                                                    "MV_Cloth1",
                                                    "MV_Cloth2",
                                                    "MV_Cloth3",
                                                    "MV_Cloth4",
                                                    "MV_Cloak1",
                                                    "MV_Cloak2",
                                                    "MV_AccA1",
                                                    "MV_AccA2",
                                                    "MV_AccA3",
                                                    "MV_AccB1",
                                                    "MV_AccB2",
                                                    "MV_AccB3",
                                                    "MV_AccB4",
                                                    "MV_Glasses1",
                                                    "MV_Glasses2",
                                                    "MV_Glasses3",
                                                    "MV_Tail",
                                                    "MV_Wing"}
    End Function

    Private Shared Function MaskKeyListMZ() As List(Of String)
        Return New List(Of String) From {"MZ_Skin",
                                                    "MZ_Eyes",
                                                    "MZ_Hair1",
                                                    "MZ_Hair2",
                                                    "MZ_FMark",
                                                    "MZ_BEar",
                                                    "MZ_Cloth1",
                                                    "MZ_Cloth2",
                                                    "MZ_Cloth3",
                                                    "MZ_Cloth4",
                                                    "MZ_Cloak1",
                                                    "MZ_Cloak2",
                                                    "MZ_AccA1",
                                                    "MZ_AccA2",
                                                    "MZ_AccA3",
                                                    "MZ_AccB1",
                                                    "MZ_AccB2",
                                                    "MZ_AccB3",
                                                    "MZ_AccB4",
                                                    "MZ_Glasses1",
                                                    "MZ_Glasses2",
                                                    "MZ_Glasses3",
                                                    "MZ_Tail",
                                                    "MZ_Wing"}
    End Function

    ''' <summary>
    ''' Listing runs on the thread pool, so a missing source folder surfaces at this Await. Each
    ''' file then gets its own task, and an exception from any of them is rethrown by the final
    ''' Await once all tasks end.
    ''' </summary>
    Public Async Function ImportMVMZFolder() As Task

        'Get all files to read in a single organized list
        Dim allFiles As List(Of String) = Await Task.Run(Function() GetAllFiles())
        'Reset processing files dictionary
        processingFiles = New ConcurrentDictionary(Of String, Boolean)
        'Start reset file progress process
        Dim totalFiles As Integer = allFiles.Count
        Dim filesProcessed As Integer = 0

        ' Progress captures the current SynchronizationContext, so building it here after the
        ' Await makes the bar update on the caller's context rather than on worker threads.
        Dim progress As New Progress(Of Integer)(Sub(percentage) progressBar.Value = percentage)

        ' Map each file to a task that processes and copies the file asynchronously
        Dim tasks As Task() = allFiles.Select(Function(file) Task.Run(Sub()
                                                                          ProcessAndCopyFileAsync(file)
                                                                          ' Interlocked keeps the count exact when tasks
                                                                          ' finish at the same moment.
                                                                          Dim done As Integer = Interlocked.Increment(filesProcessed)
                                                                          ' This is floating division before CInt. For
                                                                          ' example, 37 of 200 gives 18.5, which rounds to
                                                                          ' even as 18. With no files no task runs, so
                                                                          ' totalFiles is never 0 here.
                                                                          CType(progress, IProgress(Of Integer)).Report(CInt((done / totalFiles) * 100))
                                                                      End Sub)).ToArray()

        ' Await all tasks to complete
        Await Task.WhenAll(tasks)
        If totalFiles > 0 Then CType(progress, IProgress(Of Integer)).Report(100)

    End Function

End Class
