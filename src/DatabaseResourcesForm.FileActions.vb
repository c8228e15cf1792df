' Handles the editing of files that belong to the selected resource: combo-box edits of layer,
' type and mask colour, and creating, duplicating, removing, drop-adding and re-picturing files.
' Property edits are written straight into the file objects in myResources, while creation,
' removal and picture changes are also tracked as FileEdit entries in editedResources under the
' resource key and file key. Each of those paths calls AddEditedFileResourceIfRequired first and
' then reads the entry by key, so that call has to come before the read. Because FileEdit is a
' Structure, every change is made on a local copy and then written back into the dictionary. Most
' successful edits end with ActChange.
Partial Public Class DatabaseResourcesForm
    Inherits Form

    ' Edited resource datastructure

    Private Structure EditedItem
        ''' <summary>
        ''' Not read anywhere in these methods, which only use item.
        ''' </summary>
        Dim editType As String
        ''' <summary>
        ''' The list cell shown for the value being edited; the combo-box edit handlers change its
        ''' Text so the list matches the new value without a full refresh.
        ''' </summary>
        Dim item As ListViewItem.ListViewSubItem
    End Structure
    ''' <summary>
    ''' Holds the pending state of one resource file; PictureChanged with NewPicture carries a
    ''' replacement image, and Created and Removed are set as opposite pairs by the create and
    ''' remove paths.
    ''' </summary>
    Private Structure FileEdit
        ' Edition structure for file layer
        Dim OriginalKey, NewKey As String
        Dim NewPicture As Bitmap
        Dim PictureChanged, Created, Removed As Boolean
    End Structure
    ''' <summary>
    ''' Holds the pending state of one resource; EditedFiles maps file keys to their FileEdit
    ''' entries, and the file methods here only touch that dictionary.
    ''' </summary>
    Private Structure ResourceEdit
        ' Edition structure for resources
        Dim OriginalKey, NewKey As String
        Dim EditedFiles As Dictionary(Of String, FileEdit)
        Dim IconChanged As Boolean
        Dim IconFileName As String
        Dim NewIcon As Bitmap
        Dim Created, Removed As Boolean
    End Structure

    ''' <summary>
    ''' Runs only when a resource, a file and a combo entry are all selected, and returns before
    ''' logging when the chosen layer already matches the file's layer.
    ''' </summary>
    Private Sub ProcessFileLayerEdition()
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()

        If resourceKey IsNot Nothing And fileKey IsNot Nothing And FileEditComboBox.SelectedIndex > -1 Then
            ' fileEditComboBoxKeyList runs parallel to the combo items, so the selected index
            ' gives the layer key rather than the displayed text.
            Dim newFileLayer As String = fileEditComboBoxKeyList.Item(FileEditComboBox.SelectedIndex)

            If newFileLayer = myResources(resourceKey).Files(fileKey).Layer Then Return
            Logger.DebugStart("DatabaseResourcesForm.ProcessFileLayerEdition()", False)

            ' The Tag holds the EditedItem for the cell being edited.
            Dim i As EditedItem = FileEditComboBox.Tag
            Dim iI As ListViewItem.ListViewSubItem = i.item
            iI.Text = newFileLayer
            myResources(resourceKey).Files(fileKey).Layer = newFileLayer

            ActChange()
            Logger.DebugEnd("DatabaseResourcesForm.ProcessFileLayerEdition()", False)
        End If
    End Sub
    ''' <summary>
    ''' The "Mask" key means a mask file; any other key means a regular file.
    ''' </summary>
    Private Sub ProcessFileTypeEdition()
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()

        If resourceKey IsNot Nothing And fileKey IsNot Nothing And FileEditComboBox.SelectedIndex > -1 Then
            Dim newIsMaskFile As Boolean = fileEditComboBoxKeyList.Item(FileEditComboBox.SelectedIndex) = "Mask"

            If newIsMaskFile = myResources(resourceKey).Files(fileKey).IsMaskFile Then Return
            Logger.DebugStart("DatabaseResourcesForm.ProcessFileTypeEdition()", False)

            Dim i As EditedItem = FileEditComboBox.Tag
            Dim iI As ListViewItem.ListViewSubItem = i.item
            iI.Text = If(newIsMaskFile, "Mask file", "Regular file")
            myResources(resourceKey).Files(fileKey).IsMaskFile = newIsMaskFile

            ' The file details are refreshed because the mask flag changes what they show.
            RefreshFileInfo()
            ActChange()
            Logger.DebugEnd("DatabaseResourcesForm.ProcessFileTypeEdition()", False)
        End If
    End Sub
    Private Sub ProcessFileMaskColorEdition()
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()

        If resourceKey IsNot Nothing And fileKey IsNot Nothing And FileEditComboBox.SelectedIndex > -1 Then
            Dim newMaskColor As String = fileEditComboBoxKeyList.Item(FileEditComboBox.SelectedIndex)

            ' In VB an empty string and Nothing compare equal with =, so choosing the empty key
            ' when MaskID is already Nothing returns early.
            If newMaskColor = myResources(resourceKey).Files(fileKey).MaskID Then Return
            Logger.DebugStart("DatabaseResourcesForm.ProcessFileMaskColorEdition()", False)

            Dim i As EditedItem = FileEditComboBox.Tag
            Dim iI As ListViewItem.ListViewSubItem = i.item
            ' The empty key is the no-colour choice; it clears MaskID to Nothing instead of
            ' storing "", and any other key is looked up in the database's MaskColors for its
            ' display name.
            If newMaskColor = "" Then
                iI.Text = "-- No mask color --"
                myResources(resourceKey).Files(fileKey).MaskID = Nothing
            Else
                iI.Text = Program.database.MaskColors(newMaskColor).Name
                myResources(resourceKey).Files(fileKey).MaskID = newMaskColor
            End If

            ActChange()
            Logger.DebugEnd("DatabaseResourcesForm.ProcessFileMaskColorEdition()", False)
        End If
    End Sub

    ''' <summary>
    ''' Counts up from 1 until a free key is found, so the bare prefix itself is never returned;
    ''' with NewFile1 and NewFile2 taken, the default prefix gives NewFile3.
    ''' </summary>
    Private Function GetAvailableResourceFileKey(ByVal resourceKey As String, Optional ByVal prefix As String = "NewFile") As String
        Dim fileKey As String = prefix
        Dim i As Integer = 1

        While myResources(resourceKey).Files.ContainsKey($"{fileKey}{i}")
            i += 1
        End While

        fileKey = $"{fileKey}{i}"
        Return fileKey
    End Function
    ''' <summary>
    ''' Needs at least one template, because the new file is bound to the first template key.
    ''' </summary>
    Private Sub TriggerNewResourceFile()
        Dim resourceKey As String = SelectedResourceKey()

        If resourceKey IsNot Nothing And Program.database.Templates.Count > 0 Then
            Dim fileKey As String = GetAvailableResourceFileKey(resourceKey)
            Dim templateKey As String = Program.database.Templates.Keys.First()
            Dim template As RMXGEN_Template = Program.database.Templates(templateKey)

            Dim layerKey As String = Nothing
            ' Picks the first layer of that template whose AssociatedPart matches the resource's
            ' Part; if none matches, Layer stays Nothing.
            For Each kvp As KeyValuePair(Of String, RMXGEN_Layer) In template.Layers
                If kvp.Value.AssociatedPart = myResources(resourceKey).Part Then
                    layerKey = kvp.Key
                    Exit For
                End If
            Next

            Dim newFile As New RMXGEN_ResourceFile() With {
                .Name = resourceKey,
                .Template = templateKey,
                .IsMaskFile = False,
                .Layer = layerKey,
                .FileNumber = 1,
                .MaskID = ""
            }
            ' The key comes from GetAvailableResourceFileKey, so it is not already in Files when
            ' it is added.
            myResources(resourceKey).Files.TryAdd(fileKey, newFile)
            AddEditedFileResourceIfRequired(resourceKey, fileKey)

            Dim editedFileResource As FileEdit = editedResources(resourceKey).EditedFiles(fileKey)
            ' A new file is marked Created and not Removed, which also overrides a Removed flag
            ' left by an earlier deleted file that had the same key.
            editedFileResource.Removed = False
            editedFileResource.Created = True
            editedResources(resourceKey).EditedFiles(fileKey) = editedFileResource

            RefreshResourceFileList(resourceKey)

            ' Finds the new key's row after the refresh, selects it and starts key editing on its
            ' first cell so the default name can be changed at once.
            For i As Integer = 0 To fileKeyList.Count - 1
                If fileKeyList(i) = fileKey Then
                    FilesListView.Items(i).Selected = True
                    StartFileKeyEdition(FilesListView.SelectedItems(0).SubItems(0))
                End If
            Next
            ActChange()
        End If
    End Sub

    Private Sub TriggerDuplicateResourceFile()
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()

        ' The new file is a Clone of the selected file's data; only the key is new.
        If resourceKey IsNot Nothing And SelectedFile() IsNot Nothing Then
            Dim newFileKey As String = GetAvailableResourceFileKey(resourceKey)
            Dim newFile As RMXGEN_ResourceFile = myResources(resourceKey).Files(fileKey).Clone
            myResources(resourceKey).Files.TryAdd(newFileKey, newFile)
            AddEditedFileResourceIfRequired(resourceKey, newFileKey)

            Dim editedFileResource As FileEdit = editedResources(resourceKey).EditedFiles(newFileKey)

            ' The copy gets the source file's picture as a changed picture, including a pending one.
            Dim sourceFileEdit As FileEdit = Nothing
            ' If the source has a pending picture, the copy gets a new Bitmap built from it so
            ' both entries do not share one image object; otherwise the picture is loaded through
            ' LoadFilePictureFromFile.
            If editedResources(resourceKey).EditedFiles.TryGetValue(fileKey, sourceFileEdit) AndAlso sourceFileEdit.PictureChanged Then
                editedFileResource.NewPicture = If(sourceFileEdit.NewPicture Is Nothing, Nothing, New Bitmap(sourceFileEdit.NewPicture))
            Else
                editedFileResource.NewPicture = LoadFilePictureFromFile(resourceKey, fileKey)
            End If
            ' PictureChanged is set in both cases so the copy carries its own picture.
            editedFileResource.PictureChanged = True
            editedFileResource.Removed = False
            editedFileResource.Created = True
            editedResources(resourceKey).EditedFiles(newFileKey) = editedFileResource

            RefreshResourceFileList(resourceKey)

            For i As Integer = 0 To fileKeyList.Count - 1
                If fileKeyList(i) = newFileKey Then
                    FilesListView.Items(i).Selected = True
                    StartFileKeyEdition(FilesListView.SelectedItems(0).SubItems(0))
                End If
            Next
            ActChange()
        End If
    End Sub
    Private Sub TriggerRemoveResourceFile()
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()

        If resourceKey IsNot Nothing And SelectedFile() IsNot Nothing Then
            ' The question is asked only when RemovalConfirmationCheckBox is checked; otherwise
            ' the file is removed at once.
            If (Not RemovalConfirmationCheckBox.Checked) OrElse
                MessageBox.Show("Are you sure you want to delete this resource file?", "Confirm resource file deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                ProcessResourceFileRemoval()
                ActChange()
            End If
        End If
    End Sub
    Private Sub ProcessResourceFileRemoval()
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()
        ' The index is read before anything is removed, because it is needed to pick the next row
        ' once the list shrinks.
        Dim selectedFileIndex As Integer = Me.SelectedFileIndex()

        myResources(resourceKey).Files.TryRemove(fileKey, Nothing)
        fileKeyList.Remove(fileKey)

        AddEditedFileResourceIfRequired(resourceKey, fileKey)

        Dim editedFileResource As FileEdit = editedResources(resourceKey).EditedFiles(fileKey)
        ' Removal drops any pending picture and clears Created, so the entry records only that the
        ' file is gone.
        editedFileResource.NewPicture = Nothing
        editedFileResource.Created = False
        editedFileResource.Removed = True
        editedFileResource.PictureChanged = False
        editedResources(resourceKey).EditedFiles(fileKey) = editedFileResource

        FilesListView.Items.RemoveAt(selectedFileIndex)
        ' The row that moves into the removed slot is selected, or the previous row if the last
        ' one was removed; with three rows and index 2 removed, the count becomes 2 and row 1 is
        ' selected, and removing the only row leaves nothing selected.
        If selectedFileIndex < FilesListView.Items.Count Then
            FilesListView.Items(selectedFileIndex).Selected = True
        ElseIf FilesListView.Items.Count > 0 Then
            FilesListView.Items(selectedFileIndex - 1).Selected = True
        End If
    End Sub


    ''' <summary>
    ''' A dropped file that ImageProcessor cannot load is logged as a warning and skipped without
    ''' any message box.
    ''' </summary>
    Private Sub ProcessAddNewResourceFileFromDrop(ByVal filePath As String)
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String
        Dim newImage As Bitmap = Nothing
        Try : newImage = ImageProcessor.LoadImage(filePath)
        Catch ex As Exception
            Logger.Warn($"File {filePath} isn't a PNG picture file.")
        End Try

        If newImage Is Nothing Then Return
        fileKey = GetAvailableResourceFileKey(resourceKey)

        ' Starts from the first template, and because the loop does not exit early, the last
        ' template whose Dimension matches the image width and height is the one used.
        Dim associatedTemplate As String = Program.database.Templates.Keys.First()
        For Each kvp As KeyValuePair(Of String, RMXGEN_Template) In Program.database.Templates
            If kvp.Value.Dimension.X = newImage.Width AndAlso kvp.Value.Dimension.Y = newImage.Height Then
                associatedTemplate = kvp.Key
            End If
        Next

        Dim template As RMXGEN_Template = Program.database.Templates(associatedTemplate)

        Dim layerKey As String = Nothing
        For Each kvp As KeyValuePair(Of String, RMXGEN_Layer) In template.Layers
            If kvp.Value.AssociatedPart = myResources(resourceKey).Part Then
                layerKey = kvp.Key
                Exit For
            End If
        Next

        Dim isMaskFile As Boolean = False
        ' Only for mask-colouring templates: the image counts as a mask file when all four corner
        ' pixels are opaque white, so a 32x48 image is tested at (0,0), (31,0), (0,47) and
        ' (31,47).
        If template.Coloring = RMXGEN_Template.COLOR_MODE.Mask Then
            Dim maskID As Color = Color.FromArgb(255, 255, 255, 255)
            isMaskFile = newImage.GetPixel(0, 0) = maskID AndAlso
                newImage.GetPixel(newImage.Width - 1, 0) = maskID AndAlso
                newImage.GetPixel(0, newImage.Height - 1) = maskID AndAlso
                newImage.GetPixel(newImage.Width - 1, newImage.Height - 1) = maskID
        End If

        Dim newFile As New RMXGEN_ResourceFile() With {
                .Name = resourceKey,
                .Template = associatedTemplate,
                .IsMaskFile = isMaskFile,
                .Layer = layerKey,
                .FileNumber = 1,
                .MaskID = ""
            }
        myResources(resourceKey).Files.TryAdd(fileKey, newFile)
        AddEditedFileResourceIfRequired(resourceKey, fileKey)

        Dim editedFileResource As FileEdit = editedResources(resourceKey).EditedFiles(fileKey)
        ' The loaded image becomes the pending picture of the new file.
        editedFileResource.NewPicture = newImage
        editedFileResource.PictureChanged = True
        editedFileResource.Removed = False
        editedFileResource.Created = True
        editedResources(resourceKey).EditedFiles(fileKey) = editedFileResource
    End Sub
    Private Sub TriggerResourceFilePictureEdition()
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()

        If resourceKey IsNot Nothing And SelectedFile() IsNot Nothing Then
            Logger.DebugStart("DatabaseResourcesForm.TriggerResourceFilePictureEdition()", False)
            ' The dialog only accepts one existing .png file, and the Using block disposes it once
            ' the choice is handled.
            Using fileExplorer As OpenFileDialog = New OpenFileDialog With {
                    .CheckFileExists = True,
                    .CheckPathExists = True,
                    .Filter = "PNG Image (*.png)|*.png",
                    .Multiselect = False,
                    .Title = "Select the picture file"
                }

            If fileExplorer.ShowDialog() = DialogResult.OK Then
                ProcessResourceFilePictureEdition(fileExplorer.FileName)
            End If
            End Using
        End If
        Logger.DebugEnd("DatabaseResourcesForm.ProceedIconEdition()", False)
    End Sub
    Private Sub ProcessResourceFilePictureEdition(ByVal filePath As String)
        Logger.DebugStart($"DatabaseResourcesForm.ProcessResourceFilePictureEdition(filePath={filePath})", False)
        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()
        Dim newFileImage As Bitmap = Nothing

        ' When loading fails, newFileImage stays Nothing, so the edit entry and the file are left
        ' as they were.
        Try : newFileImage = ImageProcessor.LoadImage(filePath)
        Catch ex As Exception
            MessageBox.Show("The file you've selected isn't a PNG picture file.", "Incorrect file format", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        If newFileImage IsNot Nothing Then
            AddEditedFileResourceIfRequired(resourceKey, fileKey)

            Dim editedFileResource As FileEdit = editedResources(resourceKey).EditedFiles(fileKey)

            ' The chosen image replaces any earlier pending picture for this file.
            editedFileResource.NewPicture = newFileImage
            editedFileResource.PictureChanged = True
            editedResources(resourceKey).EditedFiles(fileKey) = editedFileResource

            RefreshFileInfo()
            ActChange()
        End If
        Logger.DebugEnd($"DatabaseResourcesForm.ProcessResourceFilePictureEdition(filePath={filePath})", False)
    End Sub

End Class
