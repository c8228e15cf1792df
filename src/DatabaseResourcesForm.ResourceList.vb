' Builds the filter drop-downs, the filtered resource list view and the detail panel for the
' selected resource, and commits in-place edits back to the myResources dictionary.
' RefreshResourceList reads the sorted key cache (rebuilt only when its dirty flag is set),
' applies every filter and fills the list view and filteredResourceKeyList in step, so row i and
' entry i name the same key. Edit starters place a text box or combo box over a cell and store the
' target sub-item in its Tag. The Process/Proceed methods then update the resource, call ActChange
' and refresh the affected row, filters or panel. While code changes a control, its Tag holds
' "refresh".
Imports System.Collections.Concurrent

Partial Public Class DatabaseResourcesForm
	Inherits Form

	'Private Variables

#Region "Filters"

	''' <summary>
	''' Rebuilds the part filter from the database's part order, with "*All parts" first and "*Empty
	''' parts" last, and always resets the choice to "*All parts" instead of keeping the previous
	''' one.
	''' </summary>
	Private Sub RefreshFilterPartList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshFilterPartList()", False)

		' The "refresh" Tag marks the span in which the selection is changed by code rather than
		' by the user; it is cleared only after the index is set.
		FilterPartComboBox.Tag = "refresh"
		FilterPartComboBox.BeginUpdate()
		FilterPartComboBox.Items.Clear()
		FilterPartComboBox.Items.Add("*All parts")
		For Each partKey In Program.database.Parts.Order
			FilterPartComboBox.Items.Add(partKey)
		Next
		FilterPartComboBox.Items.Add("*Empty parts")
		FilterPartComboBox.EndUpdate()
		FilterPartComboBox.SelectedIndex = 0
		FilterPartComboBox.Tag = Nothing

		Logger.DebugEnd("DatabaseResourcesForm.RefreshFilterPartList()", False)
	End Sub

	''' <summary>
	''' Rebuilds the tag filter and tries to keep the user's choice by its text. Index 0 ("*All
	''' tags") needs no remembering, so only higher indices are saved.
	''' </summary>
	Private Sub RefreshFilterTagList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshFilterTagList()", False)

		Dim lastSelectedItem As String
		lastSelectedItem = Nothing
		If FilterTagComboBox.SelectedIndex > 0 Then lastSelectedItem = FilterTagComboBox.SelectedItem.ToString

		FilterTagComboBox.Tag = "refresh"
		FilterTagComboBox.BeginUpdate()
		FilterTagComboBox.Items.Clear()
		FilterTagComboBox.Items.Add("*All tags")
		For Each tag As String In ResourcesTagList()
			FilterTagComboBox.Items.Add(tag)
		Next
		FilterTagComboBox.Items.Add("*Empty tags")
		FilterTagComboBox.EndUpdate()
		If lastSelectedItem IsNot Nothing Then
			Dim lastSelectedIndex As Integer
			' IndexOf returns -1 when the remembered tag no longer exists in any resource;
			' Math.Max turns that into 0, so the filter falls back to "*All tags" (for example -1
			' becomes 0).
			lastSelectedIndex = FilterTagComboBox.Items.IndexOf(lastSelectedItem)
			FilterTagComboBox.SelectedIndex = Math.Max(0, lastSelectedIndex)
		Else
			FilterTagComboBox.SelectedIndex = 0
		End If
		FilterTagComboBox.Tag = Nothing

		Logger.DebugEnd("DatabaseResourcesForm.RefreshFilterTagList()", False)
	End Sub

	''' <summary>
	''' Same scheme as the tag filter: keeps the chosen author by text and falls back to "*All
	''' authors" when that author has disappeared.
	''' </summary>
	Private Sub RefreshFilterAuthorList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshFilterAuthorList()", False)

		Dim lastSelectedItem As String
		lastSelectedItem = Nothing
		If FilterAuthorComboBox.SelectedIndex > 0 Then lastSelectedItem = FilterAuthorComboBox.SelectedItem.ToString

		FilterAuthorComboBox.Tag = "refresh"
		FilterAuthorComboBox.BeginUpdate()
		FilterAuthorComboBox.Items.Clear()
		FilterAuthorComboBox.Items.Add("*All authors")
		For Each author In ResourcesAuthorList()
			FilterAuthorComboBox.Items.Add(author)
		Next
		FilterAuthorComboBox.Items.Add("*Empty authors")
		FilterAuthorComboBox.EndUpdate()
		If lastSelectedItem IsNot Nothing Then
			Dim lastSelectedIndex As Integer
			lastSelectedIndex = FilterAuthorComboBox.Items.IndexOf(lastSelectedItem)
			FilterAuthorComboBox.SelectedIndex = Math.Max(0, lastSelectedIndex)
		Else
			FilterAuthorComboBox.SelectedIndex = 0
		End If
		FilterAuthorComboBox.Tag = Nothing

		Logger.DebugEnd("DatabaseResourcesForm.RefreshFilterAuthorList()", False)
	End Sub

	''' <summary>
	''' Refreshes all four filter drop-downs; each keeps its own "*All" first entry, so index 0
	''' always means no filter.
	''' </summary>
	Private Sub RefreshFilterList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshFilterList()", False)

		RefreshFilterCategoryList()
		RefreshFilterPartList()
		RefreshFilterTagList()
		RefreshFilterAuthorList()

		Logger.DebugEnd("DatabaseResourcesForm.RefreshFilterList()", False)
	End Sub

#End Region

#Region "Resource List"

	''' <summary>
	''' Rebuilds the sorted cache of every resource key; RefreshResourceList calls it only when
	''' completeResourceKeyListNeedsRefresh has been set, for example after a key rename.
	''' </summary>
	Private Sub RefreshCompleteResourceList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshCompleteResourceList()", False)

		'Create a sorted list of all resource keys
		completeResourceKeyList = myResources.Keys.ToList
		completeResourceKeyList.Sort()

		'Remove the refreshment flag
		completeResourceKeyListNeedsRefresh = False

		Logger.DebugEnd("DatabaseResourcesForm.RefreshCompleteResourceList()", False)
	End Sub

	''' <summary>
	''' Rebuilds the visible list from the sorted key cache, keeping filteredResourceKeyList
	''' parallel to the list view rows, then restores a selection and updates the action buttons.
	''' </summary>
	Private Sub RefreshResourceList()
		Logger.DebugStart("DatabaseResourcesForm.RefreshResourceList()", False)

		'Store last selected resource to select it again after the refresh
		Dim tempLastSelectedResourceKey As String = SelectedResourceKey()

		'Update the complete resource list only if required
		If completeResourceKeyListNeedsRefresh Then RefreshCompleteResourceList()

		'Create a list of resources to show after filters
		filteredResourceKeyList = New List(Of String)

		'Update the resource list display
		ResourcesListView.Tag = "refresh"
		ResourcesListView.BeginUpdate()
		ResourcesListView.Items.Clear()
		' Each resource starts as visible and any active filter can hide it; the filters combine
		' as a logical AND.
		For Each resourceKey In completeResourceKeyList
			Dim myResource As RMXGEN_Resource
			myResource = myResources(resourceKey)

			'Filter display
			Dim displayResource As Boolean
			displayResource = True
			Dim filterCategory As String
			filterCategory = FilteredCategory()
			If filterCategory IsNot Nothing Then
				' FilteredCategory returns Nothing for no filter, "" for resources without
				' categories, or a category key. With "" a resource with any category is hidden;
				' with a key, one lacking it is hidden. And binds tighter than Or, so the two
				' cases stay separate.
				If filterCategory = "" And myResource.Categories.Count > 0 _
				 Or filterCategory <> "" And Not myResource.Categories.Contains(filterCategory) _
					Then displayResource = False
			End If
			Dim filterPart As String
			filterPart = FilteredPart()
			' The part filter is an exact string comparison against the resource's single part.
			If filterPart IsNot Nothing AndAlso myResource.Part <> filterPart Then displayResource = False
			Dim filterTag As String
			filterTag = FilteredTag()
			If filterTag IsNot Nothing Then
				' Same three-way rule as categories: Nothing shows all, "" keeps only resources
				' with no tags, any other value requires that exact tag.
				If filterTag = "" And myResource.Tags.Count > 0 _
				 Or filterTag <> "" And Not myResource.Tags.Contains(filterTag) _
					Then displayResource = False
			End If
			Dim filterAuthor As String
			filterAuthor = FilteredAuthor()
			If filterAuthor IsNot Nothing Then
				' Same three-way rule applied to the authors list.
				If filterAuthor = "" And myResource.Authors.Count > 0 _
				 Or filterAuthor <> "" And Not myResource.Authors.Contains(filterAuthor) _
					Then displayResource = False
			End If
			Dim filterSearch As String
			filterSearch = FilteredSearch()
			If filterSearch IsNot Nothing Then
				' InStr returns 0 when the text is absent; a resource stays only if the search
				' text occurs in its lowercased key or its lowercased notes. The search string
				' itself is used as FilteredSearch returns it.
				If InStr(resourceKey.ToLower, filterSearch) = 0 And InStr(myResource.Notes.ToLower, filterSearch) = 0 _
					Then displayResource = False
			End If
			' When checked, only keys listed in newResourceKeyList survive.
			If FilterNewCheckBox.Checked() Then
				If Not newResourceKeyList.Contains(resourceKey) _
					Then displayResource = False
			End If

			'Add to the resource list if it is allowed by filters
			If displayResource Then
				'Add resource entry in lists
				Dim myItem As ListViewItem = ResourcesListView.Items.Add(resourceKey)
				' Sub-items follow the column order: 0 key, 1 categories, 2 part, 3 tags, 4
				' authors, 5 notes. RefreshResourceListLine and the edit starters depend on these
				' indices.
				myItem.SubItems.Add(String.Join(", ", myResource.Categories))
				myItem.SubItems.Add(myResource.Part)
				myItem.SubItems.Add(String.Join(", ", myResource.Tags))
				myItem.SubItems.Add(String.Join(", ", myResource.Authors))
				myItem.SubItems.Add(myResource.Notes)
				' Needed so each sub-item can have its own colour; the part column (index 2) and
				' the key keep the default colour.
				myItem.UseItemStyleForSubItems = False
				myItem.SubItems(1).ForeColor = SystemColors.GrayText
				myItem.SubItems(3).ForeColor = SystemColors.GrayText
				myItem.SubItems(4).ForeColor = SystemColors.GrayText
				myItem.SubItems(5).ForeColor = SystemColors.GrayText
				' Added in the same order as the list view rows, so a row index can be used
				' directly on this list.
				filteredResourceKeyList.Add(resourceKey)
			End If
		Next

		'Update resources group title
		ResourcesGroupBox.Text = $"Resources - {filteredResourceKeyList.Count} / {completeResourceKeyList.Count} shown"

		'Autosize columns with minimum size limitations
		For columnIndex = 0 To 5
			' Column content width wins unless it is below the matching entry of
			' minimumResourceColumnSizes, which must hold at least six widths.
			ResourcesListView.AutoResizeColumn(columnIndex, ColumnHeaderAutoResizeStyle.ColumnContent)
			If ResourcesListView.Columns(columnIndex).Width < minimumResourceColumnSizes(columnIndex) Then
				ResourcesListView.Columns(columnIndex).Width = minimumResourceColumnSizes(columnIndex)
			End If
		Next

		'Re-select last selected resource if possible
		If tempLastSelectedResourceKey IsNot Nothing AndAlso filteredResourceKeyList.Contains(tempLastSelectedResourceKey) Then
			' When the earlier selection is still visible its row index equals its position in
			' filteredResourceKeyList. The detail panel is not reloaded in this branch.
			Dim lastSelectedResourceIndex As Integer
			lastSelectedResourceIndex = filteredResourceKeyList.IndexOf(tempLastSelectedResourceKey)
			ResourcesListView.Items(lastSelectedResourceIndex).Selected = True
			ResourcesListView.Items(lastSelectedResourceIndex).EnsureVisible()
		Else
			If ResourcesListView.Items.Count > 0 Then
				' forcedKey is used once: it is cleared whether or not it passed the filters. It
				' is cleared only when the list has rows.
				If forcedKey IsNot Nothing Then
					Dim forcedKeyIndex As Integer
					forcedKeyIndex = filteredResourceKeyList.IndexOf(forcedKey)
					If forcedKeyIndex > -1 Then
						ResourcesListView.Items(forcedKeyIndex).Selected = True
						ResourcesListView.Items(forcedKeyIndex).EnsureVisible()
					End If
					forcedKey = Nothing
				Else
					ResourcesListView.Items(0).Selected = True
					ResourcesListView.Items(0).EnsureVisible()
				End If
			End If
			' Reloads the detail panel for whatever is now selected, or empties it when no row is
			' selected.
			RefreshResourceInfo()
		End If
		ResourcesListView.EndUpdate()
		ResourcesListView.Tag = Nothing

		'Update Files actions to adapt to the content of this list
		UpdateResourcesActions()
		UpdateFilesActions()

		Logger.DebugEnd("DatabaseResourcesForm.RefreshResourceList()", False)
	End Sub

	''' <summary>
	''' Updates one row in place without rebuilding the list. It does nothing when the key is
	''' filtered out or no longer exists, and it leaves the key column untouched.
	''' </summary>
	Private Sub RefreshResourceListLine(key As String)
		Dim keyIndex As Integer
		keyIndex = filteredResourceKeyList.IndexOf(key)
		If keyIndex = -1 Or Not myResources.ContainsKey(key) Then Exit Sub

		Logger.DebugStart("DatabaseResourcesForm.RefreshResourceListLine()", False)

		Dim myResource As RMXGEN_Resource
		myResource = myResources(key)

		'Resource data
		Dim myItem As ListViewItem
		myItem = ResourcesListView.Items(keyIndex)
		myItem.SubItems(1).Text = String.Join(", ", myResource.Categories)
		myItem.SubItems(2).Text = myResource.Part
		myItem.SubItems(3).Text = String.Join(", ", myResource.Tags)
		myItem.SubItems(4).Text = String.Join(", ", myResource.Authors)
		myItem.SubItems(5).Text = myResource.Notes
		myItem = Nothing

		Logger.DebugEnd("DatabaseResourcesForm.RefreshResourceListLine()", False)
	End Sub

#End Region

#Region "Resource info"

	''' <summary>
	''' Fills the detail panel for the selected resource, or clears and disables every field when
	''' nothing is selected.
	''' </summary>
	Private Sub RefreshResourceInfo()
		Logger.DebugStart("DatabaseResourcesForm.RefreshResourceInfo()", False)

		Dim myKey As String
		myKey = SelectedResourceKey()

		If myKey IsNot Nothing Then
			'Resource icon
			IconPictureBox.Tag = "refresh"
			If editedResources.ContainsKey(myKey) Then
				' An edited resource shows its pending new icon rather than the stored one.
				IconPictureBox.Image = editedResources(myKey).NewIcon
			Else
				IconPictureBox.Image = myResources(myKey).ResourceIcon
			End If
			IconPictureBox.Enabled = True
			IconPictureBox.Tag = Nothing

			'Resource categories
			CategoriesListView.Tag = "refresh"
			For categoryIndex = 0 To CategoriesListView.Items.Count - 1
				' Checkbox order in CategoriesListView must match categoryKeyList index for index.
				CategoriesListView.Items(categoryIndex).Checked =
				 myResources(myKey).Categories.Contains(categoryKeyList(categoryIndex))
			Next
			CategoriesListView.Enabled = True
			CategoriesListView.Tag = Nothing

			'Resource tags
			TagsTextBox.Tag = "refresh"
			' Joined with vbNewLine, one of the line breaks the tags are split on when saved.
			TagsTextBox.Text = String.Join(vbNewLine, myResources(myKey).Tags.ToArray)
			TagsTextBox.Enabled = True
			TagsTextBox.Tag = Nothing

			'Resource authors
			AuthorsTextBox.Tag = "refresh"
			' One author per line, the same line-based layout used for tags.
			AuthorsTextBox.Text = String.Join(vbNewLine, myResources(myKey).Authors.ToArray)
			AuthorsTextBox.Enabled = True
			AuthorsTextBox.Tag = Nothing

			'Resource notes
			NotesTextBox.Tag = "refresh"
			NotesTextBox.Text = myResources(myKey).Notes
			NotesTextBox.Enabled = True
			NotesTextBox.Tag = Nothing

			'Refresh resource file list
			RefreshResourceFileList(myKey)
		Else
			'Empty icon
			IconPictureBox.Tag = "refresh"
			IconPictureBox.Image = Nothing
			IconPictureBox.Enabled = False
			IconPictureBox.Tag = Nothing

			'Reset categories
			CategoriesListView.Tag = "refresh"
			For categoryIndex = 0 To CategoriesListView.Items.Count - 1
				CategoriesListView.Items(categoryIndex).Checked = False
			Next
			CategoriesListView.Enabled = False
			CategoriesListView.Tag = Nothing

			'Reset tags
			TagsTextBox.Tag = "refresh"
			TagsTextBox.Text = ""
			TagsTextBox.Enabled = False
			TagsTextBox.Tag = Nothing

			'Reset authors
			AuthorsTextBox.Tag = "refresh"
			AuthorsTextBox.Text = ""
			AuthorsTextBox.Enabled = False
			AuthorsTextBox.Tag = Nothing

			'Reset notes
			NotesTextBox.Tag = "refresh"
			NotesTextBox.Text = ""
			NotesTextBox.Enabled = False
			NotesTextBox.Tag = Nothing

			'Refresh resource file list
			ClearResourceFileList()
		End If

		Logger.DebugEnd("DatabaseResourcesForm.RefreshResourceInfo()", False)
	End Sub

#End Region

	''' <summary>
	''' Overlays the single-line edit box on a cell. It requires a selected row, since
	''' SelectedIndices(0) is read first.
	''' </summary>
	Private Sub DisplayResourceEditionTextBox(item As ListViewItem.ListViewSubItem, columnIndex As Integer, editType As String)
		Logger.DebugStart("DatabaseResourcesForm.DisplayResourceEditionTextBox()", False)

		'Position edit control over current cell
		ResourcesListView.EnsureVisible(ResourcesListView.SelectedIndices(0))
		Dim spaceRectangle As Rectangle
		spaceRectangle = item.Bounds
		' Sub-item bounds are relative to the list view; adding its location converts them to the
		' coordinates of the list view's container, with a 2-pixel inset.
		spaceRectangle.X += ResourcesListView.Location.X + 2
		spaceRectangle.Y += ResourcesListView.Location.Y + 2
		spaceRectangle.Width = ResourcesListView.Columns(columnIndex).Width
		ResourceEditTextBox.Bounds = spaceRectangle

		'Fill in item value
		ResourceEditTextBox.Text = item.Text
		' EditedItem is used as a value type here (fields set without New); the boxed copy in Tag
		' tells the commit code which cell and which kind of edit are involved.
		Dim tempTag As EditedItem
		tempTag.item = item
		tempTag.editType = editType
		ResourceEditTextBox.Tag = tempTag

		'Display control
		ResourceEditTextBox.Visible = True
		ResourceEditTextBox.BringToFront()
		ResourceEditTextBox.Focus()

		Logger.DebugEnd("DatabaseResourcesForm.DisplayResourceEditionTextBox()", False)
	End Sub

	''' <summary>
	''' Multi-line variant of the edit overlay, used for tags, authors and notes; the text is passed
	''' in already converted to one entry per line.
	''' </summary>
	Private Sub DisplayResourceMultilineEditionTextBox(item As ListViewItem.ListViewSubItem, columnIndex As Integer, editType As String, changedText As String)
		Logger.DebugStart("DatabaseResourcesForm.DisplayResourceEditionTextBox()", False)

		'Position edit control over current cell
		ResourcesListView.EnsureVisible(ResourcesListView.SelectedIndices(0))
		Dim spaceRectangle As Rectangle
		spaceRectangle = item.Bounds
		spaceRectangle.X += ResourcesListView.Location.X + 2
		spaceRectangle.Y += ResourcesListView.Location.Y + 2
		spaceRectangle.Width = ResourcesListView.Columns(columnIndex).Width
		' Height grows with the line count but is capped at five rows: 3 tags give 3 row heights
		' and 8 tags give 5. Empty text still counts as one line.
		spaceRectangle.Height *= Math.Min(changedText.Split(vbNewLine).Length, 5)
		ResourceMultilineEditTextBox.Bounds = spaceRectangle

		'Fill in item value
		ResourceMultilineEditTextBox.Text = changedText
		Dim tempTag As EditedItem
		tempTag.item = item
		tempTag.editType = editType
		ResourceMultilineEditTextBox.Tag = tempTag

		'Display control
		ResourceMultilineEditTextBox.Visible = True
		ResourceMultilineEditTextBox.BringToFront()
		ResourceMultilineEditTextBox.Focus()

		Logger.DebugEnd("DatabaseResourcesForm.DisplayResourceEditionTextBox()", False)
	End Sub

	''' <summary>
	''' Overlays the part combo box on the part cell and opens its list at once.
	''' </summary>
	Private Sub DisplayResourceEditionComboBox(item As ListViewItem.ListViewSubItem)
		'Position edit control over current cell
		ResourcesListView.EnsureVisible(ResourcesListView.SelectedIndices(0))
		Dim spaceRectangle As Rectangle
		spaceRectangle = item.Bounds
		spaceRectangle.X += ResourcesListView.Location.X + 2
		spaceRectangle.Y += ResourcesListView.Location.Y + 2
		Dim optimalWidth As Integer
		optimalWidth = spaceRectangle.Width
		' The box is widened to the widest item measured in the combo's own font, but never
		' narrower than the cell.
		Using tempGraphics As Graphics = ResourceEditComboBox.CreateGraphics
			For Each role In ResourceEditComboBox.Items
				Dim textWidth As Integer
				textWidth = tempGraphics.MeasureString(role.ToString, ResourceEditComboBox.Font).Width
				If textWidth > optimalWidth Then optimalWidth = textWidth
			Next
		End Using
		spaceRectangle.Width = optimalWidth
		ResourceEditComboBox.Bounds = spaceRectangle

		'Fill in item value
		ResourceEditComboBox.Tag = Nothing
		ResourceEditComboBox.SelectedIndex = ResourceEditComboBox.Items.IndexOf(item.Text)
		ResourceEditComboBox.Tag = item

		'Display control
		ResourceEditComboBox.Visible = True
		ResourceEditComboBox.BringToFront()
		ResourceEditComboBox.Focus()
		ResourceEditComboBox.DroppedDown = True
	End Sub

	Private Sub StartResourceKeyEdition(item As ListViewItem.ListViewSubItem)
		Logger.DebugStart("DatabaseResourcesForm.StartResourceKeyEdition()", False)

		'Create text box
		DisplayResourceEditionTextBox(item, 0, "key")

		Logger.DebugEnd("DatabaseResourcesForm.StartResourceKeyEdition()", False)
	End Sub

	Private Sub StartResourceCategoriesEdition(item As ListViewItem.ListViewSubItem)
		Logger.DebugStart("DatabaseResourcesForm.StartResourceCategoriesEdition()", False)

		'Create text box
		DisplayResourceEditionTextBox(item, 1, "category")

		Logger.DebugEnd("DatabaseResourcesForm.StartResourceCategoriesEdition()", False)
	End Sub

	Private Sub StartResourcePartEdition(item As ListViewItem.ListViewSubItem)
		Logger.DebugStart("DatabaseResourcesForm.StartResourcePartEdition()", False)

		'Create combo box
		DisplayResourceEditionComboBox(item)

		Logger.DebugEnd("DatabaseResourcesForm.StartResourcePartEdition()", False)
	End Sub

	Private Sub StartResourceTagsEdition(item As ListViewItem.ListViewSubItem)
		Logger.DebugStart("DatabaseResourcesForm.StartResourceTagsEdition()", False)

		'Create text box
		DisplayResourceMultilineEditionTextBox(item, 3, "tag", Replace(item.Text, ", ", vbNewLine))

		Logger.DebugEnd("DatabaseResourcesForm.StartResourceTagsEdition()", False)
	End Sub

	Private Sub StartResourceAuthorsEdition(item As ListViewItem.ListViewSubItem)
		Logger.DebugStart("DatabaseResourcesForm.StartResourceAuthorsEdition()", False)

		'Create text box
		DisplayResourceMultilineEditionTextBox(item, 4, "author", Replace(item.Text, ", ", vbNewLine))

		Logger.DebugEnd("DatabaseResourcesForm.StartResourceAuthorsEdition()", False)
	End Sub

	Private Sub StartResourceNotesEdition(item As ListViewItem.ListViewSubItem)
		Logger.DebugStart("DatabaseResourcesForm.StartResourceNotesEdition()", False)

		'Create text box
		DisplayResourceMultilineEditionTextBox(item, 5, "notes", item.Text)

		Logger.DebugEnd("DatabaseResourcesForm.StartResourceNotesEdition()", False)
	End Sub

	''' <summary>
	''' Renames the selected resource: empty or already-used keys are refused with a message, and an
	''' unchanged key or no selection does nothing.
	''' </summary>
	Private Sub ProcessKeyEdition(newKey As String)
		Dim lastSelectedResourceKey As String
		lastSelectedResourceKey = SelectedResourceKey()

		If lastSelectedResourceKey Is Nothing Then Exit Sub
		If lastSelectedResourceKey = newKey Then Exit Sub

		Logger.DebugStart("DatabaseResourcesForm.ProcessKeyEdition()", False)

		If String.IsNullOrEmpty(newKey) Then
			MessageBox.Show("Resource key cannot be left empty.", "Incorrect resource key", MessageBoxButtons.OK,
			 MessageBoxIcon.Information)
			Logger.DebugEnd("DatabaseResourcesForm.ProcessKeyEdition()", False)
			Exit Sub
		End If

		If myResources.ContainsKey(newKey) Then
			MessageBox.Show($"Resource key {newKey} is already in use.", "Cannot edit resource key",
			 MessageBoxButtons.OK, MessageBoxIcon.Information)
			Logger.DebugEnd("DatabaseResourcesForm.ProcessKeyEdition()", False)
			Exit Sub
		End If

		Dim myItem As ListViewItem.ListViewSubItem
		' The sub-item being edited comes from the EditedItem placed in the text box Tag by
		' DisplayResourceEditionTextBox.
		myItem = CType(ResourceEditTextBox.Tag, EditedItem).item
		myItem.Text = newKey

		Dim myResource As RMXGEN_Resource
		myResource = myResources(lastSelectedResourceKey)

		'Resource key
		Dim selectedIndex As Integer
		' The row index is read before the dictionaries change; it is used to keep
		' filteredResourceKeyList in step with the renamed row.
		selectedIndex = SelectedResourceIndex()
		myResource.Name = newKey

		'Update resource keys dictionaries
		myResources.TryAdd(newKey, myResource.Clone())
		myResources.TryRemove(lastSelectedResourceKey, Nothing)
		' Keeps the new-resource marker on the renamed key so the "new" filter still finds it.
		If newResourceKeyList.Contains(lastSelectedResourceKey) Then
			newResourceKeyList.Remove(lastSelectedResourceKey)
			newResourceKeyList.Add(newKey)
		End If

		'Update file names
		For Each myFile In myResources(newKey).Files
			myFile.Value.Name = newKey
		Next
		filteredResourceKeyList(selectedIndex) = newKey

		'Refresh resource key list
		completeResourceKeyListNeedsRefresh = True

		'Update edition dictionary
		AddEditedResourceIfRequired(lastSelectedResourceKey)
		Dim saveItem As ResourceEdit
		saveItem = editedResources(lastSelectedResourceKey)
		saveItem.NewKey = newKey
		editedResources.Remove(lastSelectedResourceKey)
		editedResources.Add(newKey, saveItem)

		'Resource icon
		If String.IsNullOrEmpty(myResource.IconFilePath()) Then IconPictureBox.Image = myResource.ResourceIcon

		'Other actions
		ActChange()

		Logger.DebugEnd("DatabaseResourcesForm.ProcessKeyEdition()", False)
	End Sub

	''' <summary>
	''' Applies a part chosen in the combo box; newIndex indexes partKeyList, so the combo items
	''' must follow that list's order.
	''' </summary>
	Private Sub ProcessPartEdition(newIndex As Integer)
		Dim lastSelectedResourceKey As String
		lastSelectedResourceKey = SelectedResourceKey()

		If lastSelectedResourceKey IsNot Nothing Then

			Dim myResource As RMXGEN_Resource
			myResource = myResources(lastSelectedResourceKey)
			Dim newPart As String
			newPart = partKeyList(newIndex)

			' Returns before DebugStart when the part is unchanged, so no log pair is opened.
			If myResource.Part = newPart Then Exit Sub

			Logger.DebugStart("DatabaseResourcesForm.ProcessPartEdition()", False)

			Dim myItem As ListViewItem.ListViewSubItem
			myItem = ResourceEditComboBox.Tag
			myItem.Text = newPart

			'Update resource part
			myResource.Part = newPart

			'Erase file layers not in that part
			For Each myFile In myResource.Files
				' Icon files are skipped. For other files a layer that the file's template does
				' not offer for the new part is cleared, for example a layer valid only under the
				' old part becomes "".
				If myFile.Value.Template = "icon" Then Continue For
				If Not Program.database.Templates(myFile.Value.Template).LayerKeysForPart(newPart).Contains(myFile.Value.Layer) _
				 Then myFile.Value.Layer = ""
			Next

			'Update resource files list to show new layers
			RefreshResourceFileList(lastSelectedResourceKey)

			'Other actions
			ActChange()

			Logger.DebugEnd("DatabaseResourcesForm.ProcessPartEdition()", False)

		End If
	End Sub

	''' <summary>
	''' Replaces the selected resource's tags with the edited lines and keeps the tag filter
	''' consistent with the change.
	''' </summary>
	Private Sub ProceedTagsEdition(newContent As String)
		Dim lastSelectedResourceKey As String
		lastSelectedResourceKey = SelectedResourceKey()

		If lastSelectedResourceKey IsNot Nothing Then
			Logger.DebugStart("DatabaseResourcesForm.ProceedTagsEdition()", False)

			Dim myTagList As List(Of String)
			' Splitting on CRLF or LF with StringSplitOptions.None keeps blank lines, so "a", "",
			' "b" on three lines gives three tags, one of them empty.
			myTagList = newContent.Split({vbCrLf, vbLf}, StringSplitOptions.None).ToList()
			myResources(lastSelectedResourceKey).Tags = myTagList

			'Other actions
			ActChange()

			'Update tag filter
			Dim lastFilteredTag As String
			lastFilteredTag = FilteredTag()
			' The tag filter is rebuilt first because the edit may add or remove tags across the
			' whole collection; its choice is kept by text when still present.
			RefreshFilterTagList()
			RefreshResourceListLine(lastSelectedResourceKey)
			' If the active tag filter no longer matches the edited resource, it is reset to "*All
			' tags" under the refresh marker and the whole list is rebuilt. For example, with
			' filter "x" and "x" removed from the resource, the filter is cleared.
			If lastFilteredTag IsNot Nothing And Not myResources(lastSelectedResourceKey).Tags.Contains(lastFilteredTag) Then
				FilterTagComboBox.Tag = "refresh"
				FilterTagComboBox.SelectedIndex = 0
				FilterTagComboBox.Tag = Nothing
				RefreshResourceList()
			End If

			Logger.DebugEnd("DatabaseResourcesForm.ProceedTagsEdition()", False)
		End If
	End Sub

	Private Sub ProceedAuthorsEdition(newContent As String)
		Dim lastSelectedResourceKey As String
		lastSelectedResourceKey = SelectedResourceKey()

		If lastSelectedResourceKey IsNot Nothing Then
			Logger.DebugStart("DatabaseResourcesForm.ProceedAuthorsEdition()", False)

			Dim tempAuthorList As List(Of String)
			' Same line splitting as tags, so blank lines become empty author entries.
			tempAuthorList = newContent.Split({vbCrLf, vbLf}, StringSplitOptions.None).ToList()
			myResources(lastSelectedResourceKey).Authors = tempAuthorList

			'Other actions
			ActChange()

			'Update author filter
			Dim lastFilteredAuthor As String
			lastFilteredAuthor = FilteredAuthor()
			RefreshFilterAuthorList()
			RefreshResourceListLine(lastSelectedResourceKey)
			' Resets the author filter to "*All authors" when the edited resource no longer
			' carries the filtered author, then rebuilds the list.
			If lastFilteredAuthor IsNot Nothing And Not myResources(lastSelectedResourceKey).Authors.Contains(lastFilteredAuthor) Then
				FilterAuthorComboBox.Tag = "refresh"
				FilterAuthorComboBox.SelectedIndex = 0
				FilterAuthorComboBox.Tag = Nothing
				RefreshResourceList()
			End If

			Logger.DebugEnd("DatabaseResourcesForm.ProceedAuthorsEdition()", False)
		End If
	End Sub

	Private Sub ProceedNotesEdition(newContent As String)
		Dim lastSelectedResourceKey As String
		lastSelectedResourceKey = SelectedResourceKey()

		If lastSelectedResourceKey IsNot Nothing Then
			Logger.DebugStart("DatabaseResourcesForm.ProceedNotesEdition()", False)

			'Update notes
			If newContent <> myResources(lastSelectedResourceKey).Notes Then
				myResources(lastSelectedResourceKey).Notes = newContent

				'Other actions
				ActChange()

				RefreshResourceListLine(lastSelectedResourceKey)
			End If

			Logger.DebugEnd("DatabaseResourcesForm.ProceedNotesEdition()", False)
		End If
	End Sub

	Private Sub ProceedCategoriesAddition(categoryKey As String)
		Dim lastSelectedResourceKey As String
		lastSelectedResourceKey = SelectedResourceKey()

		If lastSelectedResourceKey IsNot Nothing Then
			Logger.DebugStart("DatabaseResourcesForm.ProceedCategoriesAddition()", False)

			' Duplicates are ignored, so adding a category already present changes nothing and
			' calls no ActChange.
			If Not myResources(lastSelectedResourceKey).Categories.Contains(categoryKey) Then
				myResources(lastSelectedResourceKey).Categories.Add(categoryKey)

				'Other actions
				ActChange()

				RefreshResourceListLine(lastSelectedResourceKey)
			End If

			Logger.DebugEnd("DatabaseResourcesForm.ProceedCategoriesAddition()", False)
		End If
	End Sub

	Private Sub ProceedCategoriesRemoval(categoryKey As String)
		Dim lastSelectedResourceKey As String
		lastSelectedResourceKey = SelectedResourceKey()

		If lastSelectedResourceKey IsNot Nothing Then
			Logger.DebugStart("DatabaseResourcesForm.ProceedCategoriesRemoval()", False)

			' Removing a category the resource lacks is ignored.
			If myResources(lastSelectedResourceKey).Categories.Contains(categoryKey) Then
				myResources(lastSelectedResourceKey).Categories.Remove(categoryKey)

				'Other actions
				ActChange()

				'Reset category filter if the resource no longer fits it
				Dim lastFilteredCategory As String
				lastFilteredCategory = FilteredCategory()
				RefreshResourceListLine(lastSelectedResourceKey)
				' When the active category filter no longer fits the resource, the filter is reset
				' to its first entry and the list is rebuilt, in the same way as the tag and
				' author edits.
				If lastFilteredCategory IsNot Nothing And Not myResources(lastSelectedResourceKey).Categories.Contains(lastFilteredCategory) Then
					FilterCategoryComboBox.Tag = "refresh"
					FilterCategoryComboBox.SelectedIndex = 0
					FilterCategoryComboBox.Tag = Nothing
					RefreshResourceList()
				End If
			End If

			Logger.DebugEnd("DatabaseResourcesForm.ProceedCategoriesRemoval()", False)
		End If
	End Sub
End Class
