' Manages the on-disk JSON store behind the program's database: seeding it from bundled defaults,
' loading and version-checking it, saving it, and moving it in and out of zip archives. Every
' initialization path ends in LoadDatabase, which checks that all ten store files exist before
' reading any and otherwise falls back to a fresh RMXGEN_Database. SaveDatabase writes the same
' ten files that IsDatabaseComplete checks and LoadDatabaseVersion1 reads, so those three lists
' must change together. Archive import builds a separate RMXGEN_ImportedDatabaseData whose
' resources are rebuilt from the live Program.database and pruned against the imported data.
' RefreshDatabaseFromImported then moves that result into Program.database and saves it.
Imports System.IO
Imports System.IO.Compression
Imports Serilog

Module DatabaseHandler
    ''' <summary>
    ''' The only value of info.json that LoadDatabase accepts; it compares it with the integer that
    ''' SaveDatabase writes from the database's Version property.
    ''' </summary>
    Private Const Version_1_00 As Integer = 1

    ''' <summary>
    ''' Seeds the store from defaults/&lt;makerVersion&gt;, which is resolved against the
    ''' executable's folder and not the current working directory. If that folder is absent,
    ''' Directory.GetFiles throws before anything is loaded.
    ''' </summary>
    Public Function InitializeDatabaseForMaker(makerVersion As String) As RMXGEN_Database
        Log.Information($"Initializing database for RPG Maker {makerVersion}.")

        ' This instance only supplies DatabaseDirectory; LoadDatabase builds and returns its own
        ' instance.
        Dim newDatabase As New RMXGEN_Database
        Dim defaultsPath As String = Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "defaults"), makerVersion)

        Dim targetDirectory As String = newDatabase.DatabaseDirectory
        If (Not Directory.Exists(targetDirectory)) Then
            Directory.CreateDirectory(targetDirectory)
        End If

        ' Only *.json files are copied, and target files that have no counterpart in the defaults
        ' folder are left in place. A defaults folder missing some of the ten files can therefore
        ' still pass IsDatabaseComplete when older files remain from an earlier run.
        Dim filesToCopy As String() = Directory.GetFiles(defaultsPath, "*.json")
        For Each filePath In filesToCopy
            Dim fileName As String = Path.GetFileName(filePath)
            Dim targetFilePath As String = Path.Combine(targetDirectory, fileName)

            Log.Debug($"Copying {filePath} -> {targetFilePath}")
            ' The overwrite flag replaces existing store files, so re-initializing discards the
            ' user's edits to every file the defaults folder provides.
            File.Copy(filePath, targetFilePath, True)
        Next

        Return LoadDatabase()
    End Function

    ''' <summary>
    ''' Unlike InitializeDatabaseForMaker, nothing is copied. An empty folder fails
    ''' IsDatabaseComplete, so LoadDatabase saves a fresh database and writes all ten files. An
    ''' already complete folder is loaded as it stands.
    ''' </summary>
    Public Function InitializeCustomDatabase() As RMXGEN_Database
        Log.Information("Initializing custom database.")
        Dim newDatabase As New RMXGEN_Database
        Dim targetDirectory As String = newDatabase.DatabaseDirectory
        If (Not Directory.Exists(targetDirectory)) Then
            Directory.CreateDirectory(targetDirectory)
        End If

        Return LoadDatabase()
    End Function

    ''' <summary>
    ''' Four outcomes. A complete store with version 1 is loaded. An unknown version or a failed
    ''' load gives a fresh database and leaves the files on disk untouched. A missing file gives a
    ''' fresh database that is saved. The read of info.json sits outside the Try, so its failures
    ''' reach the caller.
    ''' </summary>
    Public Function LoadDatabase() As RMXGEN_Database
        Log.Information("Loading Database.")
        Dim newDatabase As New RMXGEN_Database

        If (IsDatabaseComplete(newDatabase.DatabaseDirectory)) Then
            ' Read only after the completeness check, so a missing info.json never reaches this
            ' call.
            Dim databaseVersion As Integer = RMXGEN_Json.LoadIntegerFile(newDatabase.DatabaseDirectory, "info.json")

            Try
                Select Case databaseVersion
                    Case Version_1_00
                        newDatabase = LoadDatabaseVersion1(newDatabase)
                    Case Else
                        Log.Warning($"Unknown database version {databaseVersion}. Resetting database.")
                        MessageBox.Show($"Unknown database version {databaseVersion}", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        newDatabase = New RMXGEN_Database()
                End Select
            Catch ex As Exception
                Log.Error($"Exception: {ex.Message}")
                MessageBox.Show($"Exception: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' As for an unknown version, this result is not saved, so the files that failed to
                ' load survive until the next SaveDatabase.
                newDatabase = New RMXGEN_Database()
            End Try
        Else
            Log.Warning($"Incomplete data files. Resetting database.")
            ' Writes the fresh database, which replaces any of the ten files that did exist with
            ' default content.
            SaveDatabase(newDatabase)
        End If

        ' Runs on all four outcomes, including the fresh databases, so callers always receive
        ' organized resources.
        newDatabase.OrganizeResources()

        Return newDatabase
    End Function

    ''' <summary>
    ''' True only if all ten files exist; existence alone is checked, so an empty or corrupt file
    ''' passes here and fails later inside LoadDatabase's Try.
    ''' </summary>
    Public Function IsDatabaseComplete(databasePath As String) As Boolean
        Return File.Exists(Path.Combine(databasePath, "info.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "part.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "category.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "template.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "templateconfiguration.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "gradientcategory.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "gradient.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "maskcolors.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "randomizer.json")) AndAlso
        File.Exists(Path.Combine(databasePath, "resource.json"))
    End Function

    ''' <summary>
    ''' Fills the instance passed in and returns that same instance, so LoadDatabase's assignment of
    ''' the result keeps the same object.
    ''' </summary>
    Private Function LoadDatabaseVersion1(ByRef database As RMXGEN_Database) As RMXGEN_Database
        With database
            Dim gradients As New Dictionary(Of String, RMXGEN_Gradient_JSON)

            .Parts = RMXGEN_Json.LoadJSONFile(Of RMXGEN_Parts)(.DatabaseDirectory, "part.json")
            .Categories = RMXGEN_Json.LoadJSONFile(Of Dictionary(Of String, RMXGEN_Category))(.DatabaseDirectory, "category.json")
            .Templates = RMXGEN_Json.LoadJSONFile(Of Dictionary(Of String, RMXGEN_Template))(.DatabaseDirectory, "template.json")
            .TemplateConfigurations = RMXGEN_Json.LoadJSONFile(Of Dictionary(Of String, RMXGEN_TemplateConfiguration))(.DatabaseDirectory, "templateconfiguration.json")
            .GradientCategories = RMXGEN_Json.LoadJSONFile(Of Dictionary(Of String, String))(.DatabaseDirectory, "gradientcategory.json")
            ' Gradients are stored on disk in their JSON form and converted below; the empty
            ' dictionary created above is replaced here.
            gradients = RMXGEN_Json.LoadJSONFile(Of Dictionary(Of String, RMXGEN_Gradient_JSON))(.DatabaseDirectory, "gradient.json")
            .MaskColors = RMXGEN_Json.LoadJSONFile(Of Dictionary(Of String, RMXGEN_MaskColor))(.DatabaseDirectory, "maskcolors.json")
            .Randomizer = RMXGEN_Json.LoadJSONFile(Of RMXGEN_Randomizer)(.DatabaseDirectory, "randomizer.json")
            .Resources = RMXGEN_Json.LoadJSONFile(Of Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource))(.DatabaseDirectory, "resource.json")

            .Gradients = New Dictionary(Of String, RMXGEN_Gradient)
            For Each kvp In gradients
                .Gradients.Add(kvp.Key, New RMXGEN_Gradient(kvp.Value))
            Next

            ' Must follow the conversion loop, because the icons are built from the converted
            ' Gradients dictionary.
            .RegenerateGradientIcons()
        End With
        Return database
    End Function

    ''' <summary>
    ''' Files are written one after another in this order. If a write throws partway, the earlier
    ''' files already hold new data while the later ones keep old data, which LoadDatabase cannot
    ''' detect.
    ''' </summary>
    Public Sub SaveDatabase(database As RMXGEN_Database)
        With database
            Dim gradients As New Dictionary(Of String, RMXGEN_Gradient_JSON)
            ' Gradients are converted to their JSON form with the same keys, the reverse of the
            ' conversion in LoadDatabaseVersion1.
            For Each kvp In .Gradients
                gradients.Add(kvp.Key, New RMXGEN_Gradient_JSON(kvp.Value))
            Next

            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "info.json", .Version)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "part.json", .Parts)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "category.json", .Categories)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "template.json", .Templates)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "templateconfiguration.json", .TemplateConfigurations)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "gradientcategory.json", .GradientCategories)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "gradient.json", gradients)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "maskcolors.json", .MaskColors)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "randomizer.json", .Randomizer)
            RMXGEN_Json.SaveJSONFile(.DatabaseDirectory, "resource.json", .Resources)
        End With
    End Sub

    Public Function LoadRXGR3File(filePath As String) As RMXGEN_Randomizer
        ' Splits the full path because RMXGEN_Json takes a directory and a file name separately;
        ' the same holds for SaveRXGR3File.
        Return RMXGEN_Json.LoadJSONFile(Of RMXGEN_Randomizer)(Path.GetDirectoryName(filePath), Path.GetFileName(filePath))
    End Function

    Public Sub SaveRXGR3File(filePath As String, randomizer As RMXGEN_Randomizer)
        RMXGEN_Json.SaveJSONFile(Path.GetDirectoryName(filePath), Path.GetFileName(filePath), randomizer)
    End Sub

    ''' <summary>
    ''' Packs the store files as they currently exist on disk, so changes held only in
    ''' Program.database and not yet saved are not exported.
    ''' </summary>
    Public Sub ExportDatabaseRXGD3(filePath As String)
        Logger.DebugStart($"DatabaseHandler.ExportDatabaseRXGD3(filePath={filePath})", False)

        ' Nine files: resource.json is not included. On import, resources are instead rebuilt from
        ' the live database by CheckAndAlterResourcesWithNewDatabase.
        Dim databaseFilesToExport As New List(Of String) From {
            Path.Combine(Program.database.DatabaseDirectory, "info.json"),
            Path.Combine(Program.database.DatabaseDirectory, "part.json"),
            Path.Combine(Program.database.DatabaseDirectory, "category.json"),
            Path.Combine(Program.database.DatabaseDirectory, "template.json"),
            Path.Combine(Program.database.DatabaseDirectory, "templateconfiguration.json"),
            Path.Combine(Program.database.DatabaseDirectory, "gradientcategory.json"),
            Path.Combine(Program.database.DatabaseDirectory, "gradient.json"),
            Path.Combine(Program.database.DatabaseDirectory, "maskcolors.json"),
            Path.Combine(Program.database.DatabaseDirectory, "randomizer.json")
        }

        ' FileMode.Create truncates an existing archive at this path, so the export replaces it
        ' instead of adding to it.
        Using fs As New FileStream(filePath, FileMode.Create)
            Using archive As New ZipArchive(fs, ZipArchiveMode.Update)
                For Each fileToExport In databaseFilesToExport
                    Logger.Debug($"Adding file {fileToExport} to archive.")
                    ' Entries are stored flat under the bare file name, which is what
                    ' ImportDatabaseRXGD3 matches on.
                    Dim targetFilePath As String = Path.GetFileName(fileToExport)
                    Dim entry As ZipArchiveEntry = ZipFileExtensions.CreateEntryFromFile(archive, fileToExport, targetFilePath)
                Next
            End Using
        End Using

        Logger.DebugEnd($"DatabaseHandler.ExportDatabaseRXGD3(filePath={filePath})", False)
    End Sub

    Public Function ImportDatabaseRXGD3(filePath As String) As RMXGEN_ImportedDatabaseData
        Logger.DebugStart($"DatabaseHandler.ImportDatabaseRXGD3(filePath={filePath})", False)
        ' Builds a standalone result; Program.database is only read, not changed, until
        ' RefreshDatabaseFromImported is called.
        Dim newDatabase As New RMXGEN_ImportedDatabaseData
        With newDatabase
            .database = New RMXGEN_Database
            ' A HashSet, so the same message raised by many resources appears once; for example, a
            ' missing category shared by five resources yields one warning.
            .warnings = New HashSet(Of String)

            Dim newGradients As New Dictionary(Of String, RMXGEN_Gradient_JSON)
            Dim versionNumber As Integer

            Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                Using archive As New ZipArchive(fs, ZipArchiveMode.Read)
                    For Each entry As ZipArchiveEntry In archive.Entries
                        ' entry.Name is the file-name part of the entry path, so a file stored
                        ' inside a folder in the archive still matches. If two entries share a
                        ' name, the later one wins.
                        Select Case entry.Name
                            Case "info.json"
                                versionNumber = RMXGEN_Json.LoadIntegerFileFromZip(entry)
                            Case "part.json"
                                .database.Parts = RMXGEN_Json.LoadJSONFileFromZip(Of RMXGEN_Parts)(entry)
                            Case "category.json"
                                .database.Categories = RMXGEN_Json.LoadJSONFileFromZip(Of Dictionary(Of String, RMXGEN_Category))(entry)
                            Case "template.json"
                                .database.Templates = RMXGEN_Json.LoadJSONFileFromZip(Of Dictionary(Of String, RMXGEN_Template))(entry)
                            Case "templateconfiguration.json"
                                .database.TemplateConfigurations = RMXGEN_Json.LoadJSONFileFromZip(Of Dictionary(Of String, RMXGEN_TemplateConfiguration))(entry)
                            Case "gradientcategory.json"
                                .database.GradientCategories = RMXGEN_Json.LoadJSONFileFromZip(Of Dictionary(Of String, String))(entry)
                            Case "gradient.json"
                                newGradients = RMXGEN_Json.LoadJSONFileFromZip(Of Dictionary(Of String, RMXGEN_Gradient_JSON))(entry)
                            Case "maskcolors.json"
                                .database.MaskColors = RMXGEN_Json.LoadJSONFileFromZip(Of Dictionary(Of String, RMXGEN_MaskColor))(entry)
                            Case "randomizer.json"
                                .database.Randomizer = RMXGEN_Json.LoadJSONFileFromZip(Of RMXGEN_Randomizer)(entry)
                            ' Unknown entries are skipped instead of failing the import. Any known
                            ' file missing from the archive leaves that part of the new database
                            ' as RMXGEN_Database's constructor set it.
                            Case Else
                                Logger.Warn($"Unknown entry {entry.Name} found in file. Ignored.")
                        End Select
                    Next
                End Using
            End Using

            ' Conversion happens after the archive is closed, because gradient.json may appear at
            ' any position among the entries.
            .database.Gradients = New Dictionary(Of String, RMXGEN_Gradient)
            For Each kvp In newGradients
                .database.Gradients.Add(kvp.Key, New RMXGEN_Gradient(kvp.Value))
            Next

            ' Must run after Categories, Parts, Templates and MaskColors are loaded, because every
            ' check compares against them.
            CheckAndAlterResourcesWithNewDatabase(newDatabase)
        End With
        Logger.DebugEnd($"DatabaseHandler.ImportDatabaseRXGD3(filePath={filePath})", False)
        Return newDatabase
    End Function

    Public Sub RefreshDatabaseFromImported(newDatabase As RMXGEN_ImportedDatabaseData)
        ' Each part is assigned from the imported database's Clone members. The order matters for
        ' the last steps: OrganizeResources needs the new Resources, and RegenerateGradientIcons
        ' needs the new Gradients.
        Program.database.Categories = newDatabase.database.CloneCategories
        Program.database.GradientCategories = newDatabase.database.CloneGradientCategories
        Program.database.Gradients = newDatabase.database.CloneGradients
        Program.database.MaskColors = newDatabase.database.CloneMaskColors
        Program.database.Parts = newDatabase.database.CloneParts
        Program.database.Randomizer = newDatabase.database.CloneRandomizer
        Program.database.Templates = newDatabase.database.CloneTemplates
        Program.database.TemplateConfigurations = newDatabase.database.CloneTemplateConfigurations
        Program.database.Resources = newDatabase.database.CloneResources
        Program.database.OrganizeResources()

        Program.database.RegenerateGradientIcons()

        ' Persists the swapped-in data, so the next LoadDatabase reads the imported state.
        SaveDatabase(Program.database)
    End Sub

    Public Function ImportDatabaseRXGD2(filePath As String) As RMXGEN_ImportedDatabaseData
    End Function

    ''' <summary>
    ''' Empties both folders but keeps the folders themselves and does not reset the in-memory
    ''' Program.database.
    ''' </summary>
    Public Sub DeleteWholeDatabase()
        DeleteFolderContents(Program.database.DatabaseDirectory)
        DeleteFolderContents(Program.database.ResourceDirectory)
    End Sub

    ''' <summary>
    ''' Files are deleted first, then each subdirectory recursively. The first exception stops the
    ''' remaining deletions and is only logged, so contents can be partly removed. A missing folder
    ''' also just logs the error from Directory.GetFiles.
    ''' </summary>
    Public Sub DeleteFolderContents(folderPath As String)
        Try
            For Each filePath As String In Directory.GetFiles(folderPath)
                Logger.Debug($"Deleting {filePath}")
                File.Delete(filePath)
            Next

            For Each directoryPath As String In Directory.GetDirectories(folderPath)
                Logger.Debug($"Deleting {directoryPath}")
                Directory.Delete(directoryPath, True)
            Next
        Catch ex As Exception
            Logger.Err($"An error occurred while deleting the contents: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the imported Resources with adjusted clones of every resource in the live database.
    ''' References to categories, parts, templates, layers or mask colors that the imported data
    ''' lacks are cleared, and a warning is recorded for each.
    ''' </summary>
    Public Sub CheckAndAlterResourcesWithNewDatabase(ByRef newDatabase As RMXGEN_ImportedDatabaseData)
        newDatabase.database.Resources = New Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource)
        For Each kvp In Program.database.Resources
            Dim newKey As String = kvp.Key
            Dim resource As RMXGEN_Resource = kvp.Value
            Dim newResource As RMXGEN_Resource = resource.Clone

            'Check categories for existence
            For Each category In resource.Categories
                If (Not newDatabase.database.Categories.ContainsKey(category)) Then
                    newDatabase.warnings.Add($"Category {category} doesn't exist inside the new database. Removed from any resource associated with it.")
                    newResource.Categories.Remove(category)
                End If
            Next

            'Check parts for existence
            If (resource.Part IsNot Nothing AndAlso Not newDatabase.database.Parts.Order.Contains(resource.Part)) Then
                newDatabase.warnings.Add($"Part {resource.Part} doesn't exist inside the new database. Removed from any resource associated with it.")
                newResource.Part = Nothing
            End If

            'Check each file for existing template, layer, and mask color
            For Each kvpFile In resource.Files
                Dim resFile As RMXGEN_ResourceFile = kvpFile.Value

                ' Files on the "icon" template skip every check below, including the mask color
                ' check.
                If (resFile.Template = "icon") Then
                    Continue For
                End If

                'Check if template exists. If not, remove the file
                If (resFile.Template IsNot Nothing AndAlso Not newDatabase.database.Templates.ContainsKey(resFile.Template)) Then
                    newDatabase.warnings.Add($"Template {resFile.Template} doesn't exist inside the new database. Removed from any resource file associated with it.")
                    newResource.Files(kvpFile.Key).Template = Nothing
                    newResource.Files(kvpFile.Key).Layer = Nothing

                    'If template does exist, check if the layer exists. If not, set the layer to nothing
                ElseIf (resFile.Layer IsNot Nothing AndAlso Not newDatabase.database.Template(resFile.Template).LayerOrder.Contains(resFile.Layer)) Then
                    newDatabase.warnings.Add($"Layer {resFile.Layer} doesn't exist inside the new database. Removed from any resource file associated with it.")
                    newResource.Files(kvpFile.Key).Layer = Nothing
                End If

                'Check if mask ID exists. If not, set the mask ID to ""
                If (Not String.IsNullOrEmpty(resFile.MaskID) AndAlso Not newDatabase.database.MaskColors.ContainsKey(resFile.MaskID)) Then
                    newDatabase.warnings.Add($"Mask color {resFile.MaskID} doesn't exist inside the new database. Removed from any resource file associated with it.")
                    newResource.Files(kvpFile.Key).MaskID = ""
                End If
            Next

            ' Keys are kept from the live database, so resource identities do not change across an
            ' import.
            newDatabase.database.Resources.TryAdd(kvp.Key, newResource)
        Next
    End Sub

    ''' <summary>
    ''' The result of an archive import: the candidate database plus the deduplicated warnings
    ''' produced while pruning resources.
    ''' </summary>
    Public Structure RMXGEN_ImportedDatabaseData
        Dim database As RMXGEN_Database
        Dim warnings As HashSet(Of String)
    End Structure
End Module
