' Event handlers and helpers for the resource editor form: they turn user actions into calls on
' the form's edit routines and keep buttons, filters and warnings in step with the in-memory
' resources. Edits change `myResources` and `editedResources` and are marked through `ActChange`,
' which sets `hasAnythingChanged` and rebuilds the warning list. List selection changes are
' debounced through `ListViewTimer` before the real refresh runs. Many controls use their `Tag` as
' a guard: while it holds a value, their change events are ignored, so code can repopulate them
' without setting off edits. On Apply, the recorded edits become file-system operations that run
' in a fixed order, and then the database is saved and the application reloaded.
Imports System.ComponentModel

Partial Public Class DatabaseResourcesForm
	Inherits Form

	'-----------------------------------------------------------------------------------------------------------------------
	'------------------------------------------------   WARNINGS - STUFF   -------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	Private Sub UpdateWarnings()
		' Rebuilds the warning list from scratch on each call, so warnings for resources that were
		' fixed or removed disappear at once.
		Logger.DebugStart("DatabaseResourcesForm.UpdateWarnings()")

		' A new list replaces the old one, so a warnings window opened earlier keeps the list it
		' was given.
		warnings = New List(Of RMXGEN_Warning)

		' Each resource is checked on its own: a missing category gives one warning, and mask
		' files are counted per template and per layer.
		For Each myResource In myResources
			'Gives warning if a resource hasn't any category
			If myResource.Value.Categories.Count = 0 Then warnings.Add(New RMXGEN_Warning("Categoryless resource", "Resource " & myResource.Key & " hasn't at least one category, making it useless.", RMXGEN_Warning.Severity.Warn))
			' Counts are reset for each resource, mapping template key to layer to the number of
			' mask files, so only duplicates inside one resource are reported.
			Dim maskCounts As New Dictionary(Of String, Dictionary(Of String, Integer))
			' Mask files are counted only when their template exists in the database and uses mask
			' coloring; `If(Template, "")` keeps a Nothing key away from `ContainsKey`, which
			' would throw on it.
			For Each myFile In myResource.Value.Files
				' Icon files take no part in the layer and mask checks.
				If myFile.Value.Template = "icon" Then Continue For
				'Gives warning if a file uses of a layer that hasn't at least one associated file
				If String.IsNullOrEmpty(myFile.Value.Layer) Then warnings.Add(New RMXGEN_Warning("Orphan file", "File " & myFile.Key & " in resource " & myResource.Key & " has no associated layer, making it useless.", RMXGEN_Warning.Severity.Warn))
				'Gives warning if resource has too many mask file per layer
				If myFile.Value.IsMaskFile AndAlso database.Templates.ContainsKey(If(myFile.Value.Template, "")) AndAlso database.Templates(myFile.Value.Template).Coloring = RMXGEN_Template.COLOR_MODE.Mask Then
					' The nested dictionaries are created the first time a template or layer is
					' seen, so the increment below always finds an entry.
					If Not maskCounts.ContainsKey(myFile.Value.Template) Then maskCounts.Add(myFile.Value.Template, New Dictionary(Of String, Integer))
					If Not maskCounts(myFile.Value.Template).ContainsKey(myFile.Value.Layer) Then maskCounts(myFile.Value.Template).Add(myFile.Value.Layer, 0)
					' Example: two mask files on layer "body" in template "T" leave
					' `maskCounts("T")("body") = 2`, which gives one "Too many mask files" warning
					' reporting the count 2.
					maskCounts(myFile.Value.Template)(myFile.Value.Layer) += 1
				End If
			Next
			' Only counts above 1 are reported. Each offending template and layer pair gives
			' exactly one warning, whatever the count.
			For Each maskCount In maskCounts
				For Each layerMaskCount In maskCount.Value
					If layerMaskCount.Value > 1 Then warnings.Add(New RMXGEN_Warning("Too many mask files", "Resource " & myResource.Key & " has more than one mask file (" & layerMaskCount.Value & ") for layer " & layerMaskCount.Key & " in template " & maskCount.Key & ".", RMXGEN_Warning.Severity.Warn))
				Next
			Next
		Next

		' The button caption shows the count, and the button is enabled only when there is
		' something to show.
		WarningButton.Text = $"Warnings ({warnings.Count})"
		WarningButton.Enabled = warnings.Count > 0

		Logger.DebugEnd("DatabaseResourcesForm.UpdateWarnings()")
	End Sub


	'-----------------------------------------------------------------------------------------------------------------------
	'------------------------------------------------   CLOSING STUFF   ----------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	Private Sub ActChange()
		' Every edit routine should go through here: the flag makes Apply write changes, and the
		' warnings are recomputed against the new state.
		hasAnythingChanged = True
		UpdateWarnings()
	End Sub


	'-----------------------------------------------------------------------------------------------------------------------
	'-------------------------------------------------   LIST VIEW STUFF   -------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	'This timer prevents us from refreshing the display 50 times per second
	Private Sub ListViewTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewTimer.Tick
		' A non-Nothing Tag means a selection change is pending. The Tag names the list view that
		' raised it, and the Select Case dispatches on the control's `Name`, so renaming either
		' list view in the designer would leave its refresh unrun.
		If ListViewTimer.Tag IsNot Nothing Then
			Dim lv As ListView = CType(ListViewTimer.Tag, ListView)
			Select Case lv.Name
				Case "ResourcesListView" : ResourcesListView_RealSelectedIndexChanged()
				Case "FilesListView" : FilesListView_RealSelectedIndexChanged()
			End Select
			' Clearing the Tag and stopping the timer re-arms the debounce, so the next
			' SelectedIndexChanged starts a new interval.
			ListViewTimer.Tag = Nothing
			ListViewTimer.Stop()
		End If
	End Sub


	'-----------------------------------------------------------------------------------------------------------------------
	'------------------------------------------------   FORM BUTTONS   -----------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	Private Sub WarningButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningButton.Click
		' The warnings window gets the current list object and opens as an owned, non-modal window
		' at this form's position.
		Logger.DebugStartHandler("DatabaseResourcesForm.WarningButton_Click()")

		Dim f As DatabaseWarningsForm = New DatabaseWarningsForm(warnings) With {.Location = Me.Location}
		f.Show(Me)

		Logger.DebugEndHandler("DatabaseResourcesForm.WarningButton_Click()")
	End Sub

	''' <summary>
	''' Apply queues file-system operations in a set order: deletions first, then renames, then
	''' creations and overwrites. Each step builds paths on the names the folders have on disk at
	''' that point.
	''' </summary>
	Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.ApplyButton_Click(hasAnythingChanged=" & hasAnythingChanged & ")")

		' With nothing changed, no operations are queued and nothing is saved; the form is just
		' closed.
		If hasAnythingChanged Then
			Dim windowApply As New DatabaseResourcesApplyForm()

			'First remove all removed folder and files
			For Each editedResource In editedResources
				' Deletions use original keys because no rename has happened yet. For a removed
				' resource, the whole folder is deleted and its files are not visited one by one.
				If editedResource.Value.Removed Then
					windowApply.AddOperationFolderDelete(GetEditedResourcePath(editedResource.Value.OriginalKey))
				Else
					For Each editedFile In editedResource.Value.EditedFiles
						If editedFile.Value.Removed Then windowApply.AddOperationFileDelete(GetEditedResourceFilePath(editedResource.Value.OriginalKey, editedFile.Value.OriginalKey))
					Next
				End If
			Next

			'Then rename all renamed folders and files
			For Each editedResource In editedResources
				' Created resources have nothing on disk to rename, and removed ones are already
				' queued for deletion, so both are skipped.
				If editedResource.Value.Removed Or editedResource.Value.Created Then Continue For
				For Each editedFile In editedResource.Value.EditedFiles
					If editedFile.Value.Removed Or editedFile.Value.Created Then Continue For
					' File renames are queued before their folder's rename, so both paths are
					' built on the resource's original key, which is the folder name still on disk
					' at that point.
					If Not editedFile.Value.NewKey = editedFile.Value.OriginalKey Then windowApply.AddOperationFileRename(GetEditedResourceFilePath(editedResource.Value.OriginalKey, editedFile.Value.OriginalKey), GetEditedResourceFilePath(editedResource.Value.OriginalKey, editedFile.Value.NewKey))
				Next
				' Queued after the file loop on purpose. Renaming the folder first would make the
				' original-key file paths above point at a folder that no longer exists.
				If Not editedResource.Value.NewKey = editedResource.Value.OriginalKey Then windowApply.AddOperationFolderRename(GetEditedResourcePath(editedResource.Value.OriginalKey), GetEditedResourcePath(editedResource.Value.NewKey))
			Next

			'Then create all new folders and files
			For Each editedResource In editedResources
				' Renames are done by now, so creation paths use new keys for both the folder and
				' the file.
				If editedResource.Value.Created Then windowApply.AddOperationFolderCreate(GetEditedResourcePath(editedResource.Value.NewKey))
				For Each editedFile In editedResource.Value.EditedFiles
					' A created file gets a create operation only when it has a picture. An
					' existing file is overwritten only when it has a picture and PictureChanged
					' is set. A created file with no picture gets no operation.
					If editedFile.Value.Created And editedFile.Value.NewPicture IsNot Nothing Then
						windowApply.AddOperationFileCreate(GetEditedResourceFilePath(editedResource.Value.NewKey, editedFile.Value.NewKey), editedFile.Value.NewPicture)
					ElseIf editedFile.Value.NewPicture IsNot Nothing And editedFile.Value.PictureChanged Then
						windowApply.AddOperationFileOverwrite(GetEditedResourceFilePath(editedResource.Value.NewKey, editedFile.Value.NewKey), editedFile.Value.NewPicture)
					End If
				Next
				' The icon is written to its path under the resource's new key when IconChanged is
				' set.
				If editedResource.Value.IconChanged Then windowApply.AddOperationFileOverwrite(GetEditedResourceIconPath(editedResource.Value.NewKey), editedResource.Value.NewIcon)
			Next

			'Apply all operations
			If windowApply.OperationsCount() > 0 Then windowApply.ShowDialog(ParentForm)

			'And start reloading after a successful modification
			database.OverwriteResources(myResources)
			' After the operations dialog, the edited resources replace the database's resources,
			' the database is saved, and the character and main form are reloaded so they see the
			' new data.
			SaveDatabase(database) 'Saving the database
			ReloadCharacter()
			MainFormManager.Reinitialize()
		End If

		' `closingOk` is set to True only on this path; the Cancel button closes the form without
		' touching it.
		closingOk = True

		Me.Close()

		Logger.DebugEndHandler("DatabaseResourcesForm.ApplyButton_Click(hasAnythingChanged=" & hasAnythingChanged & ")")
	End Sub

	''' <summary>
	''' Cancel closes without queuing operations or saving, so edits made in the form are not
	''' written.
	''' </summary>
	Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.ButtonCancel_Click()")

		Me.Close()

		Logger.DebugEndHandler("DatabaseResourcesForm.ButtonCancel_Click()")
	End Sub


	'-----------------------------------------------------------------------------------------------------------------------
	'--------------------------------------------------   RESOURCES   ------------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	'The timer prevents the list view to refresh 50 times per second
	Private Sub ResourcesListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResourcesListView.SelectedIndexChanged
		' Debounce: only the first event in an interval arms the timer. Later events, including
		' ones from FilesListView, are dropped until the tick runs the single real refresh for the
		' list view stored in the Tag.
		If ListViewTimer.Tag Is Nothing Then
			ListViewTimer.Tag = ResourcesListView
			ListViewTimer.Start()
		End If
	End Sub

	Private Sub ResourcesListView_RealSelectedIndexChanged()
		Logger.DebugStartHandler("DatabaseResourcesForm.ResourcesListView_RealSelectedIndexChanged()")

		' Adding a file needs both at least one template in the database and a selected resource.
		NewResourceFileButton.Enabled = database.Templates.Count > 0 And ResourcesListView.SelectedIndices.Count > 0
		' The resource details are refreshed before the action buttons, which read the same
		' current selection.
		RefreshResourceInfo()
		UpdateResourcesActions()
		UpdateFilesActions()

		Logger.DebugEndHandler("DatabaseResourcesForm.ResourcesListView_RealSelectedIndexChanged()")
	End Sub


	'-----------------------------------------------------------------------------------------------------------------------
	'---------------------------------------------------   FILTERING   -----------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	Private Sub FilterCategoryComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterCategoryComboBox.SelectedIndexChanged
		' A non-Nothing Tag means `RefreshFilterCategoryList` is repopulating the box, so the
		' index changes it causes do not rebuild the list each time.
		If FilterCategoryComboBox.Tag IsNot Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.FilterCategoryComboBox_SelectedIndexChanged()")

		RefreshResourceList()

		Logger.DebugEndHandler("DatabaseResourcesForm.FilterCategoryComboBox_SelectedIndexChanged()")
	End Sub

	Private Sub FilterPartComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterPartComboBox.SelectedIndexChanged
		' Same guard as the category filter: a set Tag marks a programmatic refill.
		If FilterPartComboBox.Tag IsNot Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.FilterPartComboBox_SelectedIndexChanged()")

		RefreshResourceList()

		Logger.DebugEndHandler("DatabaseResourcesForm.FilterPartComboBox_SelectedIndexChanged()")
	End Sub

	Private Sub FilterTagComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterTagComboBox.SelectedIndexChanged
		' Same Tag guard as the other filter combo boxes.
		If FilterTagComboBox.Tag IsNot Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.FilterTagComboBox_SelectedIndexChanged()")

		RefreshResourceList()

		Logger.DebugEndHandler("DatabaseResourcesForm.FilterTagComboBox_SelectedIndexChanged()")
	End Sub

	Private Sub FilterAuthorComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterAuthorComboBox.SelectedIndexChanged
		' Same Tag guard as the other filter combo boxes.
		If FilterAuthorComboBox.Tag IsNot Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.FilterAuthorComboBox_SelectedIndexChanged()")

		RefreshResourceList()

		Logger.DebugEndHandler("DatabaseResourcesForm.FilterAuthorComboBox_SelectedIndexChanged()")
	End Sub

	''' <summary>
	''' This checkbox has no Tag guard, so setting its Checked state from code also refreshes the
	''' list.
	''' </summary>
	Private Sub FilterNewCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterNewCheckBox.CheckedChanged
		Logger.DebugStartHandler("DatabaseResourcesForm.FilterNewCheckBox_CheckedChanged()")

		RefreshResourceList()

		Logger.DebugEndHandler("DatabaseResourcesForm.FilterNewCheckBox_CheckedChanged()")
	End Sub

	Private Sub SearchResourceTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchResourceTextBox.KeyUp
		' The Tag holds the last text searched, so keys that do not change the text (arrows,
		' Shift) cause no refresh. At first the Tag is Nothing, and VB's `=` treats Nothing as
		' equal to "", so an empty box does not refresh either.
		Dim previous As String = CStr(SearchResourceTextBox.Tag)
		If Not previous = SearchResourceTextBox.Text Then
			SearchResourceTextBox.Tag = SearchResourceTextBox.Text
			RefreshResourceList()
		End If
	End Sub


	'-----------------------------------------------------------------------------------------------------------------------
	'------------------------------------------------   SELECTED RES   -----------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	Private Sub TagsTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagsTextBox.TextChanged
		' A set Tag marks text being written by code; only other changes are passed on as tag
		' edits.
		If TagsTextBox.Tag IsNot Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.TagsTextBox_TextChanged()")

		ProceedTagsEdition(TagsTextBox.Text)

		Logger.DebugEndHandler("DatabaseResourcesForm.TagsTextBox_TextChanged()")
	End Sub

	Private Sub NotesTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotesTextBox.TextChanged
		' Same Tag guard as the tags box: programmatic text changes are not treated as edits.
		If NotesTextBox.Tag IsNot Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.NotesTextBox_TextChanged()")

		ProceedNotesEdition(NotesTextBox.Text)

		Logger.DebugEndHandler("DatabaseResourcesForm.NotesTextBox_TextChanged()")
	End Sub

	Private Sub AuthorsTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthorsTextBox.TextChanged
		' Same Tag guard as the tags box: programmatic text changes are not treated as edits.
		If AuthorsTextBox.Tag IsNot Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.AuthorsTextBox_TextChanged()")

		ProceedAuthorsEdition(AuthorsTextBox.Text)

		Logger.DebugEndHandler("DatabaseResourcesForm.AuthorsTextBox_TextChanged()")
	End Sub

	Private Sub CategoriesListView_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CategoriesListView.ItemCheck
		' ItemCheck fires before the check state changes, so the handler acts on `e.NewValue`. The
		' Tag is set during `RefreshCategoryList` to suppress it.
		If CategoriesListView.Tag IsNot Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.CategoriesListView_ItemCheck()")

		' Row indices map to keys through `categoryKeyList`, which `RefreshCategoryList` fills in
		' the same order as the list items.
		Dim catKey As String = categoryKeyList(e.Index)

		' Only Checked and Unchecked lead to an edit; an Indeterminate state is ignored.
		If e.NewValue = CheckState.Checked Then
			ProceedCategoriesAddition(catKey)
		ElseIf e.NewValue = CheckState.Unchecked Then
			ProceedCategoriesRemoval(catKey)
		End If

		Logger.DebugEndHandler("DatabaseResourcesForm.CategoriesListView_ItemCheck()")
	End Sub

	Private Sub ResourcesListView_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ResourcesListView.MouseDoubleClick
		' The hit test finds which column was double-clicked. Clicks on empty space, where there
		' is no item or sub-item, do nothing.
		Dim ht As ListViewHitTestInfo = ResourcesListView.HitTest(e.Location)
		If ht.Item IsNot Nothing AndAlso ht.SubItem IsNot Nothing Then
			Logger.DebugStartHandler("DatabaseResourcesForm.ResourcesListView_MouseDoubleClick()")

			' Sub-item 0 is the item's own text, the key column. Column 2 is the part. Other
			' columns cannot be edited this way.
			Select Case ht.Item.SubItems.IndexOf(ht.SubItem)
				Case 0 : StartResourceKeyEdition(ht.SubItem)
				Case 2 : StartResourcePartEdition(ht.SubItem)
			End Select

			Logger.DebugEndHandler("DatabaseResourcesForm.ResourcesListView_MouseDoubleClick()")
		End If
	End Sub


	'-----------------------------------------------------------------------------------------------------------------------
	'-----------------------------------------------   EDIT CONTROLS   -----------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	Private Sub ResourceEditTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResourceEditTextBox.Leave
		' A Nothing Tag means no edit is in progress, or it was cancelled with Escape, so leaving
		' the box commits nothing.
		If ResourceEditTextBox.Tag Is Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.ResourceEditTextBox_Leave()")

		ResourceEditTextBox.Visible = False
		' The Tag holds the `EditedItem` describing the edit. Only the "key" edit type is handled
		' here, with the text trimmed before it is processed.
		Dim edit As EditedItem = CType(ResourceEditTextBox.Tag, EditedItem)

		Select Case edit.editType
			Case "key" : ProcessKeyEdition(Trim(ResourceEditTextBox.Text))
		End Select

		Logger.DebugEndHandler("DatabaseResourcesForm.ResourceEditTextBox_Leave()")
	End Sub

	Private Sub ResourceEditTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ResourceEditTextBox.KeyDown
		If e.KeyCode = Keys.Escape Then
			Logger.DebugStartHandler("DatabaseResourcesForm.ResourceEditTextBox_KeyDown(e.KeyChar=Keys.Escape)")

			' Clearing the Tag before hiding the box turns the Leave that follows into a no-op,
			' which discards the typed key.
			ResourceEditTextBox.Tag = Nothing
			ResourceEditTextBox.Visible = False

			Logger.DebugEndHandler("DatabaseResourcesForm.ResourceEditTextBox_KeyDown(e.KeyChar=Keys.Escape)")
		End If
		If e.KeyCode = Keys.Enter Then
			Logger.DebugStartHandler("DatabaseResourcesForm.ResourceEditTextBox_KeyDown(e.KeyChar=Keys.Enter)")

			' Enter only hides the box. The commit happens in the Leave handler, which runs once
			' the hidden box loses focus and still finds the Tag set.
			ResourceEditTextBox.Visible = False
			' Suppressing the key press keeps Enter from reaching the text box as a character.
			e.SuppressKeyPress = True

			Logger.DebugEndHandler("DatabaseResourcesForm.ResourceEditTextBox_KeyDown(e.KeyChar=Keys.Enter)")
		End If
	End Sub

	Private Sub ResourceEditTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ResourceEditTextBox.KeyPress
		'DO NOT DELETE THIS SUBROUTINE
		'It prevents the KeyDown from triggering again, which would cause a crash

		If e.KeyChar = ChrW(Keys.Enter) Then
			Logger.DebugStartHandler("DatabaseResourcesForm.ResourceEditTextBox_KeyPress(e.KeyChar=Keys.Enter)")

			' The Enter character is replaced with a null character, so the box never receives it.
			e.KeyChar = Chr(0)

			Logger.DebugEndHandler("DatabaseResourcesForm.ResourceEditTextBox_KeyPress(e.KeyChar=Keys.Enter)")
		End If
	End Sub

	Private Sub ResourceEditComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResourceEditComboBox.SelectedIndexChanged
		' A Nothing Tag means no part edit is in progress, for example while `RefreshPartList`
		' repopulates the items, so index changes then are ignored.
		If ResourceEditComboBox.Tag Is Nothing Then Exit Sub
		Logger.DebugStartHandler("DatabaseResourcesForm.ResourceEditComboBox_SelectedIndexChanged()")

		ResourceEditComboBox.Visible = False
		' The selected index is passed as it stands. It matches `partKeyList`, which
		' `RefreshPartList` fills in the same order as the combo items.
		ProcessPartEdition(ResourceEditComboBox.SelectedIndex)

		Logger.DebugEndHandler("DatabaseResourcesForm.ResourceEditComboBox_SelectedIndexChanged()")
	End Sub

	Private Sub ResourceEditComboBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResourceEditComboBox.Leave
		Logger.DebugStartHandler("DatabaseResourcesForm.ResourceEditComboBox_Leave()")

		' Leaving only hides the box. A part change is committed only through
		' SelectedIndexChanged.
		ResourceEditComboBox.Visible = False

		Logger.DebugEndHandler("DatabaseResourcesForm.ResourceEditComboBox_Leave()")
	End Sub

	Private Sub IconPictureBox_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles IconPictureBox.MouseClick
		Logger.DebugStartHandler("DatabaseResourcesForm.IconPictureBox_MouseClick()")

		' Only a left click opens icon editing; right clicks are left to any context menu.
		If e.Button = MouseButtons.Left Then ProceedIconEdition()

		Logger.DebugEndHandler("DatabaseResourcesForm.IconPictureBox_MouseClick()")
	End Sub


	'-----------------------------------------------------------------------------------------------------------------------
	'-------------------------------------------------   ACTIONS   --------------------------------------------------------
	'-----------------------------------------------------------------------------------------------------------------------

	Private Sub NewResourceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewResourceButton.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.NewResourceButton_Click()")

		' The button and the menu item share the same Trigger routines, so both paths behave the
		' same.
		TriggerNewResource()

		Logger.DebugEndHandler("DatabaseResourcesForm.NewResourceButton_Click()")
	End Sub

	Private Sub DuplicateResourceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateResourceButton.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.DuplicateResourceButton_Click()")

		TriggerDuplicateResource()

		Logger.DebugEndHandler("DatabaseResourcesForm.DuplicateResourceButton_Click()")
	End Sub

	Private Sub RemoveResourceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveResourceButton.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.RemoveResourceButton_Click()")

		TriggerRemoveResource()

		Logger.DebugEndHandler("DatabaseResourcesForm.RemoveResourceButton_Click()")
	End Sub


	''' <summary>
	''' Menu twin of `NewResourceButton`, with the same action.
	''' </summary>
	Private Sub NewResourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewResourceToolStripMenuItem.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.NewResourceToolStripMenuItem_Click()")

		TriggerNewResource()

		Logger.DebugEndHandler("DatabaseResourcesForm.NewResourceToolStripMenuItem_Click()")
	End Sub

	Private Sub DuplicateResourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateResourceToolStripMenuItem.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.DuplicateResourceToolStripMenuItem_Click()")

		TriggerDuplicateResource()

		Logger.DebugEndHandler("DatabaseResourcesForm.DuplicateResourceToolStripMenuItem_Click()")
	End Sub

	''' <summary>
	''' Unlike the picture box click, this needs no mouse-button check; it is enabled only when a
	''' resource is selected, as set in `UpdateResourcesActions`.
	''' </summary>
	Private Sub EditResourceIconToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditResourceIconToolStripMenuItem.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.EditResourceIconToolStripMenuItem_Click()")

		ProceedIconEdition()

		Logger.DebugEndHandler("DatabaseResourcesForm.EditResourceIconToolStripMenuItem_Click()")
	End Sub

	Private Sub EditResourceKeyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditResourceKeyToolStripMenuItem.Click
		' Acts on the first selected row and opens the same key editor as a double-click on column
		' 0.
		If ResourcesListView.SelectedIndices.Count > 0 Then
			Logger.DebugStartHandler("DatabaseResourcesForm.EditResourceKeyToolStripMenuItem_Click()")

			StartResourceKeyEdition(ResourcesListView.SelectedItems(0).SubItems(0))

			Logger.DebugEndHandler("DatabaseResourcesForm.EditResourceKeyToolStripMenuItem_Click()")
		End If
	End Sub

	Private Sub EditResourcePartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditResourcePartToolStripMenuItem.Click
		' Column 2 holds the part, matching the column that `ResourcesListView_MouseDoubleClick`
		' treats as the part column.
		If ResourcesListView.SelectedIndices.Count > 0 Then
			Logger.DebugStartHandler("DatabaseResourcesForm.EditResourcePartToolStripMenuItem_Click()")

			StartResourcePartEdition(ResourcesListView.SelectedItems(0).SubItems(2))

			Logger.DebugEndHandler("DatabaseResourcesForm.EditResourcePartToolStripMenuItem_Click()")
		End If
	End Sub

	''' <summary>
	''' Menu twin of `RemoveResourceButton`.
	''' </summary>
	Private Sub RemoveResourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveResourceToolStripMenuItem.Click
		Logger.DebugStartHandler("DatabaseResourcesForm.RemoveResourceToolStripMenuItem_Click()")

		TriggerRemoveResource()

		Logger.DebugEndHandler("DatabaseResourcesForm.RemoveResourceToolStripMenuItem_Click()")
	End Sub

	Private Sub UpdateResourcesActions()
		' Every resource-level action requires a selection, so all of them share one enabled flag.
		Dim t As Boolean = Not SelectedResourceKey() Is Nothing
		DuplicateResourceButton.Enabled = t : DuplicateResourceToolStripMenuItem.Enabled = t
		RemoveResourceButton.Enabled = t : RemoveResourceToolStripMenuItem.Enabled = t
		EditResourceKeyToolStripMenuItem.Enabled = t
		EditResourcePartToolStripMenuItem.Enabled = t
		EditResourceIconToolStripMenuItem.Enabled = t
	End Sub

	''' <summary>
	''' Collects every distinct tag across all resources, for the tag filter. The order comes from
	''' the HashSet, not from sorting, and empty tags are dropped so they do not show up as a blank
	''' choice.
	''' </summary>
	Private Function ResourcesTagList() As List(Of String)
		Dim returnSet As New HashSet(Of String)
		For Each resource In myResources.Values
			returnSet.UnionWith(resource.Tags)
		Next
		If returnSet.Contains("") Then returnSet.Remove("")
		Return returnSet.ToList
	End Function

	''' <summary>
	''' Same as `ResourcesTagList`, but for authors.
	''' </summary>
	Private Function ResourcesAuthorList() As List(Of String)
		Dim returnSet As New HashSet(Of String)
		For Each resource In myResources.Values
			returnSet.UnionWith(resource.Authors)
		Next
		If returnSet.Contains("") Then returnSet.Remove("")
		Return returnSet.ToList
	End Function

	''' <summary>
	''' Filter boxes follow one layout: index 0 means "all" and gives Nothing (no filter), the last
	''' index means "empty" and gives "", and anything else gives the selected text. With categories
	''' A and B, the items are "*All categories", A, B, "*Empty categories", so index 3 gives "".
	''' </summary>
	Private Function FilteredCategory() As String
		If FilterCategoryComboBox.SelectedIndex <= 0 Then
			Return Nothing
		ElseIf FilterCategoryComboBox.SelectedIndex = FilterCategoryComboBox.Items.Count - 1 Then
			Return ""
		Else
			Return FilterCategoryComboBox.SelectedItem.ToString()
		End If
	End Function

	''' <summary>
	''' Same index rule as `FilteredCategory`. No selection (-1) also gives Nothing.
	''' </summary>
	Private Function FilteredPart() As String
		If FilterPartComboBox.SelectedIndex <= 0 Then
			Return Nothing
		ElseIf FilterPartComboBox.SelectedIndex = FilterPartComboBox.Items.Count - 1 Then
			Return ""
		Else
			Return FilterPartComboBox.SelectedItem.ToString()
		End If
	End Function

	''' <summary>
	''' Same index rule as `FilteredCategory`.
	''' </summary>
	Private Function FilteredTag() As String
		If FilterTagComboBox.SelectedIndex <= 0 Then
			Return Nothing
		ElseIf FilterTagComboBox.SelectedIndex = FilterTagComboBox.Items.Count - 1 Then
			Return ""
		Else
			Return FilterTagComboBox.SelectedItem.ToString()
		End If
	End Function

	''' <summary>
	''' Same index rule as `FilteredCategory`.
	''' </summary>
	Private Function FilteredAuthor() As String
		If FilterAuthorComboBox.SelectedIndex <= 0 Then
			Return Nothing
		ElseIf FilterAuthorComboBox.SelectedIndex = FilterAuthorComboBox.Items.Count - 1 Then
			Return ""
		Else
			Return FilterAuthorComboBox.SelectedItem.ToString()
		End If
	End Function

	''' <summary>
	''' A blank or whitespace-only search gives Nothing (no filter). Otherwise the text is trimmed
	''' and lower-cased, so "  Hat " becomes "hat".
	''' </summary>
	Private Function FilteredSearch() As String
		Dim temp As String = Trim(SearchResourceTextBox.Text)
		If String.IsNullOrEmpty(temp) Then
			Return Nothing
		Else
			Return temp.ToLower
		End If
	End Function

	''' <summary>
	''' Displayed rows map to keys through `filteredResourceKeyList`, so that list must be kept in
	''' the same order as the rows shown in ResourcesListView.
	''' </summary>
	Private Function SelectedResourceKey() As String
		If ResourcesListView.SelectedIndices.Count > 0 Then
			Return filteredResourceKeyList(ResourcesListView.SelectedIndices(0))
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Returns -1 when nothing is selected; otherwise it returns the first selected row.
	''' </summary>
	Private Function SelectedResourceIndex() As Integer
		If ResourcesListView.SelectedIndices.Count > 0 Then
			Return ResourcesListView.SelectedIndices(0)
		Else
			Return -1
		End If
	End Function

	Private Sub RefreshCategoryList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshCategoryList()")

		' `categoryKeyList` is rebuilt alongside the items, so a row index in
		' `CategoriesListView_ItemCheck` maps to the right key.
		categoryKeyList = New List(Of String)
		' Setting the Tag makes ItemCheck ignore any check changes while the items are rebuilt; it
		' is cleared at the end.
		CategoriesListView.Tag = "refresh"

		CategoriesListView.BeginUpdate()
		CategoriesListView.Items.Clear()
		For Each k In database.Categories.Keys
			categoryKeyList.Add(k)
			CategoriesListView.Items.Add(k)
		Next
		' The column is sized to its header, not its contents.
		CategoriesListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.HeaderSize)
		CategoriesListView.EndUpdate()

		CategoriesListView.Tag = Nothing

		Logger.DebugEnd("DatabaseResourcesForm.RefreshCategoryList()")
	End Sub

	Private Sub RefreshFilterCategoryList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshFilterCategoryList()")

		' With the Tag set, the Clear, the Adds and resetting to index 0 cause no list refresh;
		' the caller refreshes once afterwards.
		FilterCategoryComboBox.Tag = "refresh"
		FilterCategoryComboBox.BeginUpdate()
		FilterCategoryComboBox.Items.Clear()
		' The "all" entry is placed first and the "empty" entry last, which are the positions
		' `FilteredCategory` relies on.
		FilterCategoryComboBox.Items.Add("*All categories")
		For Each k In database.Categories.Keys
			FilterCategoryComboBox.Items.Add(k)
		Next
		FilterCategoryComboBox.Items.Add("*Empty categories")
		FilterCategoryComboBox.EndUpdate()
		' The filter is reset to "all" each time it is rebuilt, so an earlier category choice is
		' lost.
		FilterCategoryComboBox.SelectedIndex = 0
		FilterCategoryComboBox.Tag = Nothing

		Logger.DebugEnd("DatabaseResourcesForm.RefreshFilterCategoryList()")
	End Sub

	Private Sub RefreshPartList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshPartList()")

		' `partKeyList` follows `database.Parts.Order` item for item, so a combo index can be used
		' to look up the part.
		partKeyList = New List(Of String)

		' Clearing the Tag first makes the SelectedIndexChanged handler ignore the index changes
		' caused by clearing and refilling the items.
		ResourceEditComboBox.Tag = Nothing
		ResourceEditComboBox.BeginUpdate()
		ResourceEditComboBox.Items.Clear()
		For Each k In database.Parts.Order
			partKeyList.Add(k)
			ResourceEditComboBox.Items.Add(k)
		Next
		ResourceEditComboBox.EndUpdate()

		Logger.DebugEnd("DatabaseResourcesForm.RefreshPartList()")
	End Sub

End Class
