' Holds the resource-editing actions and file-list event handlers of the resources form. Every
' change goes to the form's working copy in myResources and is also recorded in editedResources,
' per resource and per file, as flags (Created, Removed, IconChanged, PictureChanged) and new
' bitmaps. After such a change the code sets completeResourceKeyListNeedsRefresh, calls
' RefreshResourceList and reselects a row, then calls ActChange. File selection is mapped to keys
' through fileKeyList, which must stay in the same order as the rows of FilesListView. In-place
' cell editors carry an EditedItem in their Tag, and a Tag of Nothing means there is no edit to
' commit.
Imports System.IO


Partial Public Class DatabaseResourcesForm
    Inherits Form

    ''' <summary>
    ''' Replaces the icon of the selected resource with a PNG picked by the user, and does nothing
    ''' when no resource is selected. The picture must be exactly 64 by 64 pixels. An accepted
    ''' bitmap is kept as the pending icon and shown at once. A rejected bitmap is disposed, and the
    ''' resource and its edit record stay as they were.
    ''' </summary>
    Private Sub ProceedIconEdition()
        Dim targetKey As String = SelectedResourceKey()
        If targetKey Is Nothing Then
            Exit Sub
        End If

        Logger.DebugStart("DatabaseResourcesForm.ProceedIconEdition()", False)

        Dim iconExplorerDialog As New OpenFileDialog() With {
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Filter = "PNG Image (*.png)|*.png",
            .Multiselect = False,
            .Title = "Select the icon file: 64x64 pixels"
        }

        If iconExplorerDialog.ShowDialog() = DialogResult.OK Then
            Dim selectedIcon As Bitmap = Nothing
            Try
                ' A load failure leaves selectedIcon as Nothing, so after the message the method
                ' only logs its end.
                selectedIcon = ImageProcessor.LoadImage(iconExplorerDialog.FileName)
            Catch ex As Exception
                MessageBox.Show("The file you've selected isn't a PNG picture file.", "Incorrect file format", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            If selectedIcon IsNot Nothing Then
                ' Both sides are evaluated because of And rather than AndAlso. Each side only
                ' reads a property, so the result is the same.
                If selectedIcon.Width = 64 And selectedIcon.Height = 64 Then
                    ' Makes sure an edit record exists for this key before the indexer read below,
                    ' which would fail on a missing key.
                    AddEditedResourceIfRequired(targetKey)

                    Dim edit As ResourceEdit = editedResources(targetKey)
                    edit.IconChanged = True
                    edit.NewIcon = selectedIcon
                    Dim iconFilePath As String = myResources(targetKey).IconFilePath()
                    ' When the resource has no icon file yet, a free file key is reserved with the
                    ' "icon" template and a file entry is added, so the icon is written under a
                    ' name of its own. When it already has one, the existing file name is reused
                    ' and that file is overwritten.
                    If iconFilePath = "" Then
                        Dim newFileKey As String = GetAvailableResourceFileKey(targetKey, "icon")
                        edit.IconFileName = $"{newFileKey}.png"
                        Dim iconFile As New RMXGEN_ResourceFile() With {
                            .Name = targetKey,
                            .Template = "icon",
                            .IsMaskFile = False,
                            .Layer = "",
                            .FileNumber = 1,
                            .MaskID = ""
                        }
                        myResources(targetKey).Files.TryAdd(newFileKey, iconFile)
                    Else
                        edit.IconFileName = Path.GetFileName(iconFilePath)
                    End If
                    ' The record was changed as a local copy, and storing it back under the same
                    ' key is what makes those changes visible through editedResources.
                    editedResources(targetKey) = edit

                    IconPictureBox.Image = selectedIcon

                    ActChange()
                Else
                    MessageBox.Show("Icons must have a 64x64 dimension. Please select a file with this size.", "Incorrect dimension", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    selectedIcon.Dispose()
                End If
            End If
        End If

        Logger.DebugEnd("DatabaseResourcesForm.ProceedIconEdition()", False)
    End Sub

#Region "Resource manipulation"
    ''' <summary>
    ''' Returns "NewResource" followed by the smallest number from 1 upward that is not yet a key.
    ''' For example, with NewResource1 and NewResource2 taken it gives NewResource3. With only
    ''' NewResource2 taken it gives NewResource1, so gaps are filled first.
    ''' </summary>
    Private Function GetAvailableResourceKey() As String
        Dim newKey As String = "NewResource"
        Dim availableKeyIndex As Integer = 1

        Do While myResources.ContainsKey($"{newKey}{availableKeyIndex}")
            availableKeyIndex += 1
        Loop

        newKey = $"{newKey}{availableKeyIndex}"

        Return newKey
    End Function

    ''' <summary>
    ''' Adds an empty resource under a generated key and records it as created, with its default
    ''' icon. It then clears the filters that could hide it, selects its row and opens the in-place
    ''' key editor on it so the user can rename it at once.
    ''' </summary>
    Private Sub TriggerNewResource()
        Dim newKey As String = GetAvailableResourceKey()
        Dim newResource As New RMXGEN_Resource(newKey)
        myResources.TryAdd(newKey, newResource)

        newResourceKeyList.Add(newKey)

        'Recording changes.
        AddEditedResourceIfRequired(newKey)
        Dim edit As ResourceEdit = editedResources(newKey)
        edit.Removed = False
        edit.Created = True
        edit.NewIcon = myResources(newKey).ResourceIcon()
        editedResources(newKey) = edit

        ' Marks the complete key list as stale so that RefreshResourceList rebuilds it and the new
        ' key is included.
        completeResourceKeyListNeedsRefresh = True

        ' Each filter combo is reset to index 0 only when its selection is strictly between the
        ' first and the last entry. A selection on the last entry is left as it is. The Tag holds
        ' "reset" only while the index changes programmatically and is cleared right after.
        If FilterCategoryComboBox.SelectedIndex > 0 And FilterCategoryComboBox.SelectedIndex < FilterCategoryComboBox.Items.Count - 1 Then
            FilterCategoryComboBox.Tag = "reset"
            FilterCategoryComboBox.SelectedIndex = 0
            FilterCategoryComboBox.Tag = Nothing
        End If

        If FilterPartComboBox.SelectedIndex > 0 And FilterPartComboBox.SelectedIndex < FilterPartComboBox.Items.Count - 1 Then
            FilterPartComboBox.Tag = "reset"
            FilterPartComboBox.SelectedIndex = 0
            FilterPartComboBox.Tag = Nothing
        End If

        If FilterTagComboBox.SelectedIndex > 0 And FilterTagComboBox.SelectedIndex < FilterTagComboBox.Items.Count - 1 Then
            FilterTagComboBox.Tag = "reset"
            FilterTagComboBox.SelectedIndex = 0
            FilterTagComboBox.Tag = Nothing
        End If

        If FilterAuthorComboBox.SelectedIndex > 0 And FilterAuthorComboBox.SelectedIndex < FilterAuthorComboBox.Items.Count - 1 Then
            FilterAuthorComboBox.Tag = "reset"
            FilterAuthorComboBox.SelectedIndex = 0
            FilterAuthorComboBox.Tag = Nothing
        End If

        If SearchResourceTextBox.Text <> "" Then
            SearchResourceTextBox.Tag = "reset"
            SearchResourceTextBox.Text = ""
            SearchResourceTextBox.Tag = Nothing
        End If

        ' The "new" filter box is always checked, under the same temporary reset Tag, before the
        ' list is refreshed and searched for the new key.
        FilterNewCheckBox.Tag = "reset"
        FilterNewCheckBox.Checked = True
        FilterNewCheckBox.Tag = Nothing

        RefreshResourceList()

        ' Looks up the row of the new key in the filtered list and makes it the only selected row.
        ' The row index equals the position in filteredResourceKeyList.
        For resourceKeyPosition As Integer = 0 To filteredResourceKeyList.Count - 1
            If filteredResourceKeyList(resourceKeyPosition) = newKey Then
                ResourcesListView.SelectedIndices.Clear()
                ResourcesListView.Items(resourceKeyPosition).Selected = True
                Exit For
            End If
        Next

        ' Needs a selected row: SelectedItems(0) fails when the loop above found no matching key.
        StartResourceKeyEdition(ResourcesListView.SelectedItems.Item(0).SubItems.Item(0))

        ActChange()
    End Sub

    ''' <summary>
    ''' Copies the selected resource under a generated key. It records the copy and every one of its
    ''' files as created with a picture to write, so the copy gets its own set of pictures. The
    ''' pictures come from the source's pending edits when there are any, and otherwise from what
    ''' the source has stored. Then the new row is selected and its key editor opened, like for a
    ''' new resource.
    ''' </summary>
    Private Sub TriggerDuplicateResource()
        Dim selectedKey As String = SelectedResourceKey()
        If selectedKey Is Nothing Then
            Exit Sub
        End If

        Dim newKey As String = GetAvailableResourceKey()
        Dim newResource As RMXGEN_Resource = myResources(selectedKey).Clone()
        ' The copy and its files are named after the new key, whose folder gets their pictures.
        newResource.Name = newKey
        For Each copiedFile In newResource.Files.Values
            copiedFile.Name = newKey
        Next
        myResources.TryAdd(newKey, newResource)

        newResourceKeyList.Add(newKey)

        'Recording changes.
        If editedResources.ContainsKey(selectedKey) Then
            For Each keyFilePair In newResource.Files
                If editedResources(selectedKey).EditedFiles.ContainsKey(keyFilePair.Key) Then
                    Dim newFileKey As String = editedResources(selectedKey).EditedFiles(keyFilePair.Key).NewKey
                    AddEditedFileResourceIfRequired(newKey, newFileKey)
                    Dim edited As FileEdit = editedResources(newKey).EditedFiles(newFileKey)

                    If editedResources(selectedKey).EditedFiles(newFileKey).PictureChanged Then
                        ' New Bitmap makes an independent copy, so disposing or changing either
                        ' resource's picture does not affect the other.
                        edited.NewPicture = New Bitmap(editedResources(selectedKey).EditedFiles(newFileKey).NewPicture)
                    Else
                        edited.NewPicture = LoadFilePicture(selectedKey, keyFilePair.Key)
                    End If
                    ' Forced to True even when the picture was only reloaded, because the
                    ' duplicate has no files of its own until they are written.
                    edited.PictureChanged = True

                    edited.Removed = False
                    edited.Created = True
                    editedResources(newKey).EditedFiles(newFileKey) = edited
                Else
                    AddEditedFileResourceIfRequired(newKey, keyFilePair.Key)
                    Dim edited As FileEdit = editedResources(newKey).EditedFiles(keyFilePair.Key)
                    edited.NewPicture = LoadFilePicture(selectedKey, keyFilePair.Key)
                    edited.PictureChanged = True

                    edited.Removed = False
                    edited.Created = True
                    editedResources(newKey).EditedFiles(keyFilePair.Key) = edited
                End If
            Next
        Else
            ' When the source has no pending edits, each picture is read with
            ' LoadFilePictureFromFile, and every file keeps its key.
            For Each keyFilePair In newResource.Files
                AddEditedFileResourceIfRequired(newKey, keyFilePair.Key)
                Dim edited As FileEdit = editedResources(newKey).EditedFiles(keyFilePair.Key)
                edited.NewPicture = LoadFilePictureFromFile(selectedKey, keyFilePair.Key)
                edited.PictureChanged = True

                edited.Removed = False
                edited.Created = True
                editedResources(newKey).EditedFiles(keyFilePair.Key) = edited
            Next
        End If

        AddEditedResourceIfRequired(newKey)
        Dim edit As ResourceEdit = editedResources(newKey)
        edit.Removed = False
        edit.Created = True
        ' A pending icon of the source is copied as its own bitmap, together with its file name.
        ' Otherwise the source's current icon is used only as the displayed icon.
        If editedResources.ContainsKey(selectedKey) Then
            If editedResources(selectedKey).IconChanged Then
                edit.NewIcon = New Bitmap(editedResources(selectedKey).NewIcon)
                edit.IconFileName = editedResources(selectedKey).IconFileName
            Else
                edit.NewIcon = myResources(selectedKey).ResourceIcon()
            End If
        Else
            edit.NewIcon = myResources(selectedKey).ResourceIcon()
        End If
        ' Only a pending icon edit of the source has an icon file name to write; an icon file of
        ' the source is copied with the other files.
        edit.IconChanged = edit.IconFileName IsNot Nothing
        editedResources(newKey) = edit

        completeResourceKeyListNeedsRefresh = True

        ' Only the search text is cleared here. The category, part, tag, author and "new" filters
        ' keep their values, unlike in TriggerNewResource.
        If SearchResourceTextBox.Text <> "" Then
            SearchResourceTextBox.Tag = "reset"
            SearchResourceTextBox.Text = ""
            SearchResourceTextBox.Tag = Nothing
        End If

        RefreshResourceList()

        ' Same selection step as for a new resource. StartResourceKeyEdition below needs this row
        ' to be visible under the remaining filters.
        For resourceKeyPosition As Integer = 0 To filteredResourceKeyList.Count - 1
            If filteredResourceKeyList(resourceKeyPosition) = newKey Then
                ResourcesListView.SelectedIndices.Clear()
                ResourcesListView.Items(resourceKeyPosition).Selected = True
                Exit For
            End If
        Next

        StartResourceKeyEdition(ResourcesListView.SelectedItems.Item(0).SubItems.Item(0))

        ActChange()
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when RemovalConfirmationCheckBox is checked. Anything other than
    ''' Yes cancels the removal, and nothing is changed.
    ''' </summary>
    Private Sub TriggerRemoveResource()
        Dim selectedKey As String = SelectedResourceKey()
        If selectedKey Is Nothing Then
            Exit Sub
        ElseIf RemovalConfirmationCheckBox.Checked Then
            If MessageBox.Show("Are you sure you want to delete this resource? You'll lose the configuration of all associated resource files.", "Confirm resource deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Exit Sub
            End If
        End If

        ProcessResourceRemoval()

        ActChange()
    End Sub

    ''' <summary>
    ''' Reads the selected key and row index before anything is removed, because the refresh below
    ''' changes the selection. Every file of the resource is recorded as removed with no picture,
    ''' the resource leaves myResources, and its edit record is set to Removed and not Created.
    ''' </summary>
    Private Sub ProcessResourceRemoval()
        Dim selectedKey As String = SelectedResourceKey()
        Dim selectedIndex As Integer = SelectedResourceIndex()

        ' Walks the files before TryRemove, while myResources still holds the resource. Each file
        ' edit ends with Created False and Removed True, whatever it held before.
        For Each keyFilePair In myResources(selectedKey).Files
            AddEditedFileResourceIfRequired(selectedKey, keyFilePair.Key)
            Dim edited As FileEdit = editedResources(selectedKey).EditedFiles(keyFilePair.Key)
            edited.NewPicture = Nothing
            edited.Created = False
            edited.Removed = True
            editedResources(selectedKey).EditedFiles(keyFilePair.Key) = edited
        Next

        myResources.TryRemove(selectedKey, Nothing)

        AddEditedResourceIfRequired(selectedKey)
        Dim edit As ResourceEdit = editedResources(selectedKey)
        edit.Created = False
        edit.Removed = True
        editedResources(selectedKey) = edit

        completeResourceKeyListNeedsRefresh = True

        RefreshResourceList()

        ' Keeps the selection at the same position after the refresh. For example, removing row 4
        ' of 5 leaves 4 rows, so the fallback selects row 3. Removing the only row leaves nothing
        ' selected.
        If selectedIndex < ResourcesListView.Items.Count Then
            ResourcesListView.Items(selectedIndex).Selected = True
        ElseIf ResourcesListView.Items.Count > 0 Then
            ResourcesListView.Items(selectedIndex - 1).Selected = True
        End If
    End Sub
#End Region

#Region "Resource Files manipulation"
    ''' <summary>
    ''' Runs the work tied to a file selection change: updating which file actions are enabled, then
    ''' showing the selected file's details.
    ''' </summary>
    Private Sub FilesListView_RealSelectedIndexChanged()
        Logger.DebugStartHandler("DatabaseResourcesForm.FilesListView_RealSelectedIndexChanged()", False)

        UpdateFilesActions()

        RefreshFileInfo()

        Logger.DebugEndHandler("DatabaseResourcesForm.FilesListView_RealSelectedIndexChanged()", False)
    End Sub

    ''' <summary>
    ''' Selection events are not handled here. The timer is started once, with its Tag set to this
    ''' list, and further events are ignored while the Tag is still set, so a burst of selection
    ''' changes leads to a single timer run.
    ''' </summary>
    Private Sub FilesListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FilesListView.SelectedIndexChanged
        If ListViewTimer.Tag Is Nothing Then
            ListViewTimer.Tag = FilesListView
            ListViewTimer.Start()
        End If
    End Sub

    Private Sub FilesListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles FilesListView.MouseDoubleClick
        ' A double click on empty space or outside any cell gives no item or subitem and is
        ' ignored.
        Dim hitTestInfo As ListViewHitTestInfo = FilesListView.HitTest(e.Location)
        If hitTestInfo.Item Is Nothing OrElse hitTestInfo.SubItem Is Nothing Then
            Exit Sub
        End If

        Logger.DebugStartHandler("DatabaseResourcesForm.FilesListView_MouseDoubleClick()", False)

        ' The column index chooses the editor: 0 key, 1 template, 2 layer, 3 type, 4 number, 5
        ' mask color. A column outside 0 to 5 starts nothing.
        Select Case hitTestInfo.Item.SubItems.IndexOf(hitTestInfo.SubItem)
            Case 0
                StartFileKeyEdition(hitTestInfo.SubItem)
            Case 1
                StartFileTemplateEdition(hitTestInfo.SubItem)
            Case 2
                StartFileLayerEdition(hitTestInfo.SubItem)
            Case 3
                StartFileTypeEdition(hitTestInfo.SubItem)
            Case 4
                StartFileNumberEdition(hitTestInfo.SubItem)
            Case 5
                StartFileMaskColorEdition(hitTestInfo.SubItem)
        End Select

        Logger.DebugEndHandler("DatabaseResourcesForm.FilesListView_MouseDoubleClick()", False)
    End Sub

    ''' <summary>
    ''' Commits a text edit when focus leaves the box. A Tag of Nothing means the edit was cancelled
    ''' with Escape or none was started, and nothing is committed.
    ''' </summary>
    Private Sub FileEditTextBox_Leave(sender As Object, e As EventArgs) Handles FileEditTextBox.Leave
        If FileEditTextBox.Tag Is Nothing Then
            Exit Sub
        End If

        Logger.DebugStartHandler("DatabaseResourcesForm.FileEditTextBox_Leave()", False)

        FileEditTextBox.Visible = False
        ' The EditedItem in the Tag says what is being edited. Only "key" and "number" are
        ' committed from the text box, and any other type is only hidden.
        Dim currentEdit As EditedItem = CType(FileEditTextBox.Tag, EditedItem)
        Select Case currentEdit.editType
            Case "key"
                ProcessFileKeyEdition()
            Case "number"
                ProcessFileNumberEdition()
        End Select

        Logger.DebugEndHandler("DatabaseResourcesForm.FileEditTextBox_Leave()", False)
    End Sub

    Private Sub FileEditTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles FileEditTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Logger.DebugStartHandler("DatabaseResourcesForm.FileEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)

            ' Escape clears the Tag before hiding the box, so the Leave handler finds no edit to
            ' commit and the typed text is dropped.
            FileEditTextBox.Tag = Nothing
            FileEditTextBox.Visible = False

            Logger.DebugEndHandler("DatabaseResourcesForm.FileEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
        End If

        If e.KeyCode = Keys.Enter Then
            Logger.DebugStartHandler("DatabaseResourcesForm.FileEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)

            ' Enter hides the box but keeps the Tag, unlike Escape, so the commit path in the
            ' Leave handler still applies. SuppressKeyPress stops the key from reaching the text
            ' box.
            FileEditTextBox.Visible = False
            e.SuppressKeyPress = True

            Logger.DebugEndHandler("DatabaseResourcesForm.FileEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    Private Sub FileEditTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles FileEditTextBox.KeyPress
        ' Replaces a carriage return with the null character, so an Enter keypress never enters
        ' the text.
        If e.KeyChar = Chr(13) Then
            Logger.DebugStartHandler("DatabaseResourcesForm.FileEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
            e.KeyChar = Chr(0)
            Logger.DebugEndHandler("DatabaseResourcesForm.FileEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    Private Sub FileEditComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FileEditComboBox.SelectedIndexChanged
        ' A Tag of Nothing means the index changed while no edit session was open, for example
        ' while the box was being filled, and that change is ignored.
        If FileEditComboBox.Tag Is Nothing Then
            Exit Sub
        End If

        Logger.DebugStartHandler("DatabaseResourcesForm.ResourceEditComboBox_SelectedIndexChanged()", False)

        ' A pick in the combo box commits at once. The edit type in the Tag selects which of the
        ' four Process methods handles it.
        FileEditComboBox.Visible = False
        Dim currentEdit As EditedItem = CType(FileEditComboBox.Tag, EditedItem)
        Select Case currentEdit.editType
            Case "template"
                ProcessFileTemplateEdition()
            Case "layer"
                ProcessFileLayerEdition()
            Case "type"
                ProcessFileTypeEdition()
            Case "mask"
                ProcessFileMaskColorEdition()
        End Select

        Logger.DebugEndHandler("DatabaseResourcesForm.ResourceEditComboBox_SelectedIndexChanged()", False)
    End Sub

    Private Sub FileEditComboBox_Leave(sender As Object, e As EventArgs) Handles FileEditComboBox.Leave
        Logger.DebugStartHandler("DatabaseResourcesForm.FileEditComboBox_Leave()", False)

        ' Leaving only hides the combo box and commits nothing, so a value counts only once it is
        ' picked.
        FileEditComboBox.Visible = False

        Logger.DebugEndHandler("DatabaseResourcesForm.FileEditComboBox_Leave()", False)
    End Sub

    Private Sub NewResourceFileButton_Click(sender As Object, e As EventArgs) Handles NewResourceFileButton.Click
        Logger.DebugStartHandler("DatabaseResourcesForm.NewResourceFileButton_Click()", False)
        TriggerNewResourceFile()
        Logger.DebugEndHandler("DatabaseResourcesForm.NewResourceFileButton_Click()", False)
    End Sub

    Private Sub DuplicateResourceFileButton_Click(sender As Object, e As EventArgs) Handles DuplicateResourceFileButton.Click
        Logger.DebugStartHandler("DatabaseResourcesForm.DuplicateResourceFileButton_Click()", False)
        TriggerDuplicateResourceFile()
        Logger.DebugEndHandler("DatabaseResourcesForm.DuplicateResourceFileButton_Click()", False)
    End Sub

    Private Sub RemoveResourceFileButton_Click(sender As Object, e As EventArgs) Handles RemoveResourceFileButton.Click
        Logger.DebugStartHandler("DatabaseResourcesForm.RemoveResourceFileButton_Click()", False)
        TriggerRemoveResourceFile()
        Logger.DebugEndHandler("DatabaseResourcesForm.RemoveResourceFileButton_Click()", False)
    End Sub

    Private Sub PreviewPictureBox_MouseClick(sender As Object, e As MouseEventArgs) Handles PreviewPictureBox.MouseClick
        Logger.DebugStartHandler("DatabaseResourcesForm.PreviewPictureBox_MouseClick()", False)
        ' A left click on the preview starts picture editing for the selected file.
        If e.Button = MouseButtons.Left Then
            TriggerResourceFilePictureEdition()
        ElseIf e.Button = MouseButtons.Right Then
        End If
        Logger.DebugEndHandler("DatabaseResourcesForm.PreviewPictureBox_MouseClick()", False)
    End Sub

    Private Sub PreviewPanel_MouseClick(sender As Object, e As MouseEventArgs) Handles PreviewPanel.MouseClick
        Logger.DebugStartHandler("DatabaseResourcesForm.PreviewPanel_Click()", False)
        If e.Button = MouseButtons.Left Then
            TriggerResourceFilePictureEdition()
        ElseIf e.Button = MouseButtons.Right Then
        End If
        Logger.DebugEndHandler("DatabaseResourcesForm.PreviewPanel_Click()", False)
    End Sub

    Private Sub PreviewPanel_DragEnter(sender As Object, e As DragEventArgs) Handles PreviewPanel.DragEnter
        ' A drop onto the preview is accepted only when both a resource and a file are selected.
        ' Both checks run because of And rather than AndAlso.
        Dim currentResourceKey As String = SelectedResourceKey()
        Dim currentFileKey As String = SelectedFileKey()

        If currentResourceKey IsNot Nothing And currentFileKey IsNot Nothing Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub PreviewPanel_DragDrop(sender As Object, e As DragEventArgs) Handles PreviewPanel.DragDrop
        Dim currentResourceKey As String = SelectedResourceKey()
        Dim currentFileKey As String = SelectedFileKey()

        ' Selection is checked again at drop time. When several files are dropped, only the first
        ' path is used as the new picture.
        If currentResourceKey IsNot Nothing And currentFileKey IsNot Nothing Then
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim FileList() As String = e.Data.GetData(DataFormats.FileDrop)
                If FileList.Length > 0 Then
                    ProcessResourceFilePictureEdition(FileList(0))
                End If
            End If
        End If
    End Sub

    Private Sub FilesListView_DragEnter(sender As Object, e As DragEventArgs) Handles FilesListView.DragEnter
        Dim currentResourceKey As String = SelectedResourceKey()

        ' Files can be dropped onto the list only when a resource is selected and the database
        ' defines at least one template.
        If currentResourceKey IsNot Nothing AndAlso Program.database.Templates.Count > 0 Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FilesListView_DragDrop(sender As Object, e As DragEventArgs) Handles FilesListView.DragDrop
        Dim currentResourceKey As String = SelectedResourceKey()

        If currentResourceKey IsNot Nothing AndAlso Program.database.Templates.Count > 0 Then
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim FileList() As String = e.Data.GetData(DataFormats.FileDrop)
                ' Each dropped path is added on its own. The list refresh and ActChange run once,
                ' after all of them.
                For Each filePath In FileList
                    ProcessAddNewResourceFileFromDrop(filePath)
                Next
                RefreshResourceFileList(currentResourceKey)
                ActChange()
            End If
        End If
    End Sub

    Private Sub NewFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewFileToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseResourcesForm.NewFileToolStripMenuItem_Click()", False)
        TriggerNewResourceFile()
        Logger.DebugEndHandler("DatabaseResourcesForm.NewFileToolStripMenuItem_Click()", False)
    End Sub

    Private Sub DuplicateFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DuplicateFileToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseResourcesForm.DuplicateFileToolStripMenuItem_Click()", False)
        TriggerDuplicateResourceFile()
        Logger.DebugEndHandler("DatabaseResourcesForm.DuplicateFileToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditFileKeyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFileKeyToolStripMenuItem.Click
        ' Each menu item needs a selected row and opens the same editor as a double click on its
        ' column: 0 key, 1 template, 2 layer, 3 type, 4 number, 5 mask color.
        If FilesListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseResourcesForm.EditFileKeyToolStripMenuItem_Click()", False)
            StartFileKeyEdition(FilesListView.SelectedItems(0).SubItems(0))
            Logger.DebugEndHandler("DatabaseResourcesForm.EditFileKeyToolStripMenuItem_Click()", False)
        End If
    End Sub

    Private Sub EditFileTemplateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFileTemplateToolStripMenuItem.Click
        If FilesListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseResourcesForm.EditFileTemplateToolStripMenuItem_Click()", False)
            StartFileTemplateEdition(FilesListView.SelectedItems(0).SubItems(1))
            Logger.DebugEndHandler("DatabaseResourcesForm.EditFileTemplateToolStripMenuItem_Click()", False)
        End If
    End Sub

    Private Sub EditFileLayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFileLayerToolStripMenuItem.Click
        If FilesListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseResourcesForm.EditFileLayerToolStripMenuItem_Click()", False)
            StartFileLayerEdition(FilesListView.SelectedItems(0).SubItems(2))
            Logger.DebugEndHandler("DatabaseResourcesForm.EditFileLayerToolStripMenuItem_Click()", False)
        End If
    End Sub

    Private Sub EditFileTypeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFileTypeToolStripMenuItem.Click
        If FilesListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseResourcesForm.EditFileTypeToolStripMenuItem_Click()", False)
            StartFileTypeEdition(FilesListView.SelectedItems(0).SubItems(3))
            Logger.DebugEndHandler("DatabaseResourcesForm.EditFileTypeToolStripMenuItem_Click()", False)
        End If
    End Sub

    Private Sub EditFileNumberToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFileNumberToolStripMenuItem.Click
        If FilesListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseResourcesForm.EditFileNumberToolStripMenuItem_Click()", False)
            StartFileNumberEdition(FilesListView.SelectedItems(0).SubItems(4))
            Logger.DebugEndHandler("DatabaseResourcesForm.EditFileNumberToolStripMenuItem_Click()", False)
        End If
    End Sub

    Private Sub EditFileMaskColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFileMaskColorToolStripMenuItem.Click
        If FilesListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseResourcesForm.EditFileMaskColorToolStripMenuItem_Click()", False)
            StartFileMaskColorEdition(FilesListView.SelectedItems(0).SubItems(5))
            Logger.DebugEndHandler("DatabaseResourcesForm.EditFileMaskColorToolStripMenuItem_Click()", False)
        End If
    End Sub

    Private Sub RemoveFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveFileToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseResourcesForm.RemoveFileToolStripMenuItem_Click()", False)
        TriggerRemoveResourceFile()
        Logger.DebugEndHandler("DatabaseResourcesForm.RemoveFileToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditFilePictureToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFilePictureToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseResourcesForm.EditFilePictureToolStripMenuItem_Click()", False)
        TriggerResourceFilePictureEdition()
        Logger.DebugEndHandler("DatabaseResourcesForm.EditFilePictureToolStripMenuItem_Click()", False)
    End Sub

    ''' <summary>
    ''' Enables file actions from the current selection. Adding a file needs a resource. Duplicate,
    ''' remove, and editing key, layer, template and picture need a file as well. The number, mask
    ''' color and type items depend on the coloring mode of the file's template.
    ''' </summary>
    Private Sub UpdateFilesActions()
        Dim currentResourceKey As String = SelectedResourceKey()
        Dim currentFileKey As String = SelectedFileKey()
        Dim isResourceSelected As Boolean = (currentResourceKey IsNot Nothing)
        Dim isFileSelected As Boolean = (currentFileKey IsNot Nothing)

        NewResourceFileButton.Enabled = isResourceSelected
        NewFileToolStripMenuItem.Enabled = isResourceSelected

        DuplicateResourceFileButton.Enabled = (isResourceSelected And isFileSelected)
        DuplicateFileToolStripMenuItem.Enabled = (isResourceSelected And isFileSelected)

        RemoveResourceFileButton.Enabled = (isResourceSelected And isFileSelected)
        RemoveFileToolStripMenuItem.Enabled = (isResourceSelected And isFileSelected)

        EditFileKeyToolStripMenuItem.Enabled = (isResourceSelected And isFileSelected)
        EditFileLayerToolStripMenuItem.Enabled = (isResourceSelected And isFileSelected)
        EditFileTemplateToolStripMenuItem.Enabled = (isResourceSelected And isFileSelected)

        EditFilePictureToolStripMenuItem.Enabled = (isResourceSelected And isFileSelected)

        Dim isMaskNumberField As Boolean = False
        Dim isMaskColorField As Boolean = False
        If isResourceSelected And isFileSelected Then
            Dim selectedTemplate As String = SelectedFile().Template
            ' The If(..., "") keeps a Nothing template out of the ContainsKey lookup. A template
            ' that is missing from the database leaves the number, mask color and type items
            ' disabled.
            If Program.database.Templates.ContainsKey(If(selectedTemplate, "")) Then
                Dim coloringMode As RMXGEN_Template.COLOR_MODE = Program.database.Templates.Item(selectedTemplate).Coloring
                ' "Files" coloring enables only the number item. "Mask" coloring enables both the
                ' mask color item and the type item.
                isMaskNumberField = (coloringMode = RMXGEN_Template.COLOR_MODE.Files)
                isMaskColorField = (coloringMode = RMXGEN_Template.COLOR_MODE.Mask)
            End If
        End If
        EditFileMaskColorToolStripMenuItem.Enabled = isMaskColorField
        EditFileNumberToolStripMenuItem.Enabled = isMaskNumberField
        EditFileTypeToolStripMenuItem.Enabled = isMaskColorField
    End Sub

    ''' <summary>
    ''' Returns 0 both when nothing is selected and when the first row is selected, so callers
    ''' cannot tell these two cases apart from the result.
    ''' </summary>
    Private Function SelectedFileIndex() As Integer
        If FilesListView.SelectedIndices.Count > 0 Then
            Return FilesListView.SelectedIndices.Item(0)
        Else
            Return 0
        End If
    End Function

    Private Function SelectedFileKey() As String
        If FilesListView.SelectedIndices.Count > 0 Then
            ' Converts the row position to a file key through fileKeyList, which relies on that
            ' list being in the same order as the rows of FilesListView.
            Return fileKeyList(FilesListView.SelectedIndices.Item(0))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing unless both a resource and a file are selected. Otherwise it looks the file
    ''' up in the working copy of the selected resource.
    ''' </summary>
    Private Function SelectedFile() As RMXGEN_ResourceFile
        Dim currentResourceKey As String = SelectedResourceKey()
        Dim currentFileKey As String = SelectedFileKey()
        If currentResourceKey IsNot Nothing And currentFileKey IsNot Nothing Then
            Return myResources(currentResourceKey).Files.Item(currentFileKey)
        Else
            Return Nothing
        End If
    End Function

    Private Sub ClearResourceFileList()
        ' fileKeyList is replaced with a new list rather than emptied, so any other reference to
        ' the old list keeps its contents. BeginUpdate and EndUpdate group the clearing of groups
        ' and items into a single redraw.
        fileKeyList = New List(Of String)

        FilesListView.BeginUpdate()
        FilesListView.Groups.Clear()
        FilesListView.Items.Clear()
        FilesListView.EndUpdate()
    End Sub
#End Region
End Class
