''' <summary>
''' Lets the user pick a category, one of its parts and a set of tags, and feeds each choice into
''' MainFormManager. When a category is chosen, its parts are looked up in the database, and the
''' parts list is rebuilt with display names, while PartList holds the part keys at the same
''' indices. Choosing a part or changing the checked tags writes the selection to MainFormManager
''' and asks it to refresh, unless its GUI is locked. SetupCategories and SetupTags fill the lists;
''' selecting a category then triggers the parts chain. The private flags are set just before code
''' changes a list, so the next handler run is logged as code-triggered; for tags, the flag also
''' stops the ItemCheck handler from re-entering.
''' </summary>
Public Class CategoryPartFilterForm

    ''' <summary>
    ''' Each handler clears its own flag as it exits, so only the first event after a code change is
    ''' marked as code-triggered.
    ''' </summary>
    Private DebugTriggerFlagByCode_CategoriesListBox As Boolean = False
    Private DebugTriggerFlagByCode_PartsListBox As Boolean = False
    Private DebugTriggerFlagByCode_TagsCheckedListBox As Boolean = False

    Property SelectedCategory As RMXGEN_Category = Nothing
    Property SelectedPart As String = Nothing
    ''' <summary>
    ''' Holds part keys parallel to the PartsListBox items: item i shows the name of key
    ''' PartList(i). Any index taken from the list box is used to read this list.
    ''' </summary>
    Property PartList As List(Of String) = New List(Of String)

    Private Sub CategoriesListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoriesListBox.SelectedIndexChanged
        Logger.DebugStartHandler("CategoryPartFilterForm.CategoriesListBox_SelectedIndexChanged()", DebugTriggerFlagByCode_CategoriesListBox)

        Dim selectedIndex As Integer = CategoriesListBox.SelectedIndex
        ' The index is stored even when it is -1, so the manager sees that nothing is selected.
        MainFormManager.SelectedCategoryIndex = selectedIndex

        If selectedIndex > -1 Then
            Logger.Debug($"CategoriesListBox.SelectedIndex = {selectedIndex}")
            Dim selectedCategoryName As String = CategoriesListBox.Items(selectedIndex).ToString
            ' The category is found again by its display name, so each name in the list must
            ' resolve in the database.
            SelectedCategory = Program.database.Category(selectedCategoryName)
            Logger.Debug($"Selected Category = {selectedCategoryName}")
        Else
            Logger.Debug("CategoriesListBox.SelectedIndex = -1")
            SelectedCategory = Nothing
        End If

        ' While the GUI is locked, the selection is still recorded, but the parts are not
        ' refreshed.
        If Not MainFormManager.GuiLocked Then
            MainFormManager.RefreshParts()
        End If

        Logger.DebugEndHandler("CategoryPartFilterForm.CategoriesListBox_SelectedIndexChanged()", DebugTriggerFlagByCode_CategoriesListBox)
        DebugTriggerFlagByCode_CategoriesListBox = False
    End Sub

    Private Sub TagsCheckedListBox_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles TagsCheckedListBox.ItemCheck
        Logger.DebugStartHandler("CategoryPartFilterForm.TagsCheckedListBox_ItemCheck()", DebugTriggerFlagByCode_TagsCheckedListBox)

        ' ItemCheck fires before the item's state changes, so CheckedIndices would still show the
        ' old state. Setting the state here fires ItemCheck again; the flag makes that nested call
        ' skip this block. PostCheck then reads the new state.
        If Not DebugTriggerFlagByCode_TagsCheckedListBox Then
            DebugTriggerFlagByCode_TagsCheckedListBox = True
            TagsCheckedListBox.SetItemCheckState(e.Index, e.NewValue)
            TagsCheckedListBox_PostCheck()
        End If

        Logger.DebugEndHandler("CategoryPartFilterForm.TagsCheckedListBox_ItemCheck()", DebugTriggerFlagByCode_TagsCheckedListBox)
        DebugTriggerFlagByCode_TagsCheckedListBox = False
    End Sub

    Private Sub TagSelectButtons_Click(sender As Object, e As EventArgs) Handles TagSelectAllButton.Click, TagSelectNoneButton.Click
        Logger.DebugStartHandler("CategoryPartFilterForm.TagSelectButtons_Click()")

        ' The flag stops each ItemCheck from running PostCheck, which runs once at the end.
        For index As Integer = 0 To TagsCheckedListBox.Items.Count - 1
            ' Set on every pass, because each nested ItemCheck run resets the flag to False on
            ' exit.
            DebugTriggerFlagByCode_TagsCheckedListBox = True
            ' Checks every item for the Select All button and unchecks every item for the None
            ' button, including the "-- No tags --" entry at index 0.
            TagsCheckedListBox.SetItemChecked(index, sender Is TagSelectAllButton)
        Next
        DebugTriggerFlagByCode_TagsCheckedListBox = False
        TagsCheckedListBox_PostCheck()

        Logger.DebugEndHandler("CategoryPartFilterForm.TagSelectButtons_Click()")
    End Sub

    ''' <summary>
    ''' Rebuilds the tag selection from scratch. Index 0 is the "-- No tags --" entry and only sets
    ''' EmptyTagSelected. For example, checked indices {0, 2} give EmptyTagSelected = True and
    ''' SelectedTags = [text of item 2].
    ''' </summary>
    Sub TagsCheckedListBox_PostCheck()
        Logger.DebugStart("CategoryPartFilterForm.TagsCheckedListBox_PostCheck()", False)

        MainFormManager.SelectedTags = New List(Of String)
        MainFormManager.EmptyTagSelected = False

        For Each index As Integer In TagsCheckedListBox.CheckedIndices
            If index = 0 Then
                MainFormManager.EmptyTagSelected = True
            Else
                MainFormManager.SelectedTags.Add(TagsCheckedListBox.Items(index).ToString)
            End If
        Next

        If Not MainFormManager.GuiLocked Then
            MainFormManager.RefreshElements()
        End If

        Logger.DebugEnd("CategoryPartFilterForm.TagsCheckedListBox_PostCheck()", False)
    End Sub

    ''' <summary>
    ''' Returns Nothing unless both a category and a part are selected. The key is read through
    ''' MainFormManager.SelectedPartIndex, which must still be a valid index into the current
    ''' PartList.
    ''' </summary>
    Public Function GetPartKeyFromPartsListBox() As String
        Logger.DebugStart("CategoryPartFilterForm.GetPartKeyFromPartsListBox()", False)

        Dim partKey As String = Nothing
        If SelectedCategory IsNot Nothing AndAlso SelectedPart IsNot Nothing Then
            partKey = PartList(MainFormManager.SelectedPartIndex)
        End If

        Logger.DebugEnd("CategoryPartFilterForm.GetPartKeyFromPartsListBox()", False)
        Return partKey
    End Function

    Public Sub SetupCategories()
        Logger.DebugStart("CategoryPartFilterForm.SetupCategories()", False)

        Logger.Debug("Clearing CategoriesListBox.")
        ' Marks the selection changes caused by clearing and refilling the list as code-triggered.
        DebugTriggerFlagByCode_CategoriesListBox = True

        CategoriesListBox.BeginUpdate()
        CategoriesListBox.Items.Clear()

        For Each category As RMXGEN_Category In Program.database.Categories.Values
            Logger.Debug($"Adding category {category.Name} to CategoriesListBox.")
            CategoriesListBox.Items.Add(category.Name)
        Next

        CategoriesListBox.EndUpdate()

        If CategoriesListBox.Items.Count > 0 Then
            Logger.Debug("Selecting first category.")
            ' Selecting the first category runs its handler, which sets SelectedCategory and asks
            ' the manager to refresh the parts.
            CategoriesListBox.SelectedIndex = 0
        End If

        Logger.DebugEnd("CategoryPartFilterForm.SetupCategories()", False)
    End Sub

    Public Sub RefreshParts()
        Logger.DebugStart("CategoryPartFilterForm.RefreshParts()", False)

        Logger.Debug("Clearing PartsListBox.")
        DebugTriggerFlagByCode_PartsListBox = True

        PartsListBox.BeginUpdate()
        PartsListBox.Items.Clear()
        ' A new list is made on every refresh, so keys from the previous category never linger.
        PartList = New List(Of String)

        If SelectedCategory Is Nothing Then
            Logger.Warn("CategoryPartFilterForm.RefreshParts() : Called empty SelectedCategory")
            ' This early exit must still call EndUpdate to balance the BeginUpdate above.
            PartsListBox.EndUpdate()
            Logger.DebugEnd("CategoryPartFilterForm.RefreshParts()", False)
            Return
        End If

        For Each partKey As String In SelectedCategory.Parts
            ' Unknown keys are left out of both lists, which keeps their indices aligned.
            If Program.database.Parts.Details.ContainsKey(partKey) Then
                Dim partName As String = Program.database.Parts.Details(partKey)
                Logger.Debug($"Adding part {partName} to PartsListBox.")
                PartsListBox.Items.Add(partName)
                PartList.Add(partKey)
            Else
                Logger.Warn($"CategoryPartFilterForm.RefreshParts > Unknown part key {partKey} in database.")
            End If
        Next

        If PartsListBox.Items.Count > 0 Then
            ' Keeps the previous part if the new category has it, otherwise falls back to the
            ' first part. With keys [A, B, C] and B selected before, the index becomes 1.
            If SelectedPart IsNot Nothing AndAlso PartList.Contains(SelectedPart) Then
                Logger.Debug($"Part {SelectedPart} found in Category {SelectedCategory.ToString} - Setting index to part")
                PartsListBox.SelectedIndex = PartList.IndexOf(SelectedPart)
            Else
                If SelectedPart IsNot Nothing Then
                    Logger.Debug($"Part {SelectedPart} absent from Category {SelectedCategory.ToString} - Setting index to zero")
                Else
                    Logger.Debug($"No previous part selected - Setting index to zero")
                End If
                PartsListBox.SelectedIndex = 0
            End If
        End If

        PartsListBox.EndUpdate()
        Logger.DebugEnd("CategoryPartFilterForm.RefreshParts()", False)
    End Sub

    Public Sub SetupTags()
        Logger.DebugStart("CategoryPartFilterForm.SetupTags()", False)

        Dim tagList As List(Of String) = Program.database.FullTagList()
        DebugTriggerFlagByCode_TagsCheckedListBox = True

        TagsCheckedListBox.BeginUpdate()
        TagsCheckedListBox.Items.Clear()
        ' Index 0 is always this entry, which PostCheck reads as the empty-tag choice. Every item
        ' starts checked.
        TagsCheckedListBox.Items.Add("-- No tags --", True)

        ' The Finally makes sure EndUpdate runs even if the loop throws.
        Try
            For Each tag As String In tagList
                TagsCheckedListBox.Items.Add(tag, True)
            Next
        Finally
            TagsCheckedListBox.EndUpdate()
        End Try

        ' The buttons are enabled only when there are real tags; the "-- No tags --" entry alone
        ' does not count.
        Dim enable As Boolean = tagList.Any
        TagSelectAllButton.Enabled = enable
        TagSelectNoneButton.Enabled = enable

        Logger.DebugEnd("CategoryPartFilterForm.SetupTags()", False)
    End Sub

    Private Sub PartsListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PartsListBox.SelectedIndexChanged
        Logger.DebugStartHandler("CategoryPartFilterForm.PartsListBox_SelectedIndexChanged()", DebugTriggerFlagByCode_PartsListBox)

        Dim selectedIndex As Integer = PartsListBox.SelectedIndex
        MainFormManager.SelectedPartIndex = selectedIndex

        If selectedIndex > -1 Then
            Logger.Debug($"PartsListBox.SelectedIndex = {selectedIndex}")
            ' Converts the list-box index into the part key through the parallel PartList.
            SelectedPart = PartList.Item(selectedIndex)
            Logger.Debug($"Selected Part = {SelectedPart}")
        Else
            Logger.Debug("PartsListBox.SelectedIndex = -1")
            SelectedPart = Nothing
        End If

        If Not MainFormManager.GuiLocked Then
            MainFormManager.RefreshElements()
        End If

        Logger.DebugEndHandler("CategoryPartFilterForm.PartsListBox_SelectedIndexChanged()", DebugTriggerFlagByCode_PartsListBox)
        DebugTriggerFlagByCode_PartsListBox = False
    End Sub

    Public Sub SelectElementRelatedCategoryPart(element As RMXGEN_CharacterElement)
        ' Elements whose part is not in the current category are ignored.
        If Not PartList.Contains(element.Resource.Part) Then
            Return
        End If
        If SelectedPart = element.Resource.Part Then
            'No need to change part, we're already there
            Return
        End If

        ' Setting the index runs the PartsListBox handler, which updates SelectedPart and
        ' refreshes the elements.
        PartsListBox.SelectedIndex = PartList.IndexOf(element.Resource.Part)
    End Sub

End Class
