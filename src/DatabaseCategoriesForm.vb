''' <summary>
''' Lets the user edit the categories and parts of the database on working copies, and writes them
''' back only when Apply is pressed. Load clones categories, parts, templates, resources and
''' randomizer settings from Program.database and fills two list views; categoryKeyList and
''' partKeyList hold the keys in the same order as the rows, so a row index gives the key. Every
''' add, rename, remove or move goes through a Process* method that changes the clones, carries the
''' change into categories, templates, resources and randomizer tables, and sets hasAnythingChanged,
''' after which UpdateWarnings rebuilds the warning list. The updatingParts flag keeps check boxes
''' set by code from being treated as user edits of a category's parts.
''' </summary>
Public Class DatabaseCategoriesForm

    ''' <summary>
    ''' Row i of CategoryListView stands for key categoryKeyList(i); every add, rename and remove
    ''' must update this list and the rows together, or SelectedCategoryKey returns the wrong key.
    ''' </summary>
    Private categoryKeyList As New List(Of String)
    ''' <summary>
    ''' Row i of PartsListView stands for key partKeyList(i), kept in the same order as
    ''' myParts.Order, including after moves.
    ''' </summary>
    Private partKeyList As New List(Of String)
    ''' <summary>
    ''' The working copies are replaced by InitiateClones on load, so these initial values are
    ''' dropped; edits reach Program.database only in ApplyButton_Click.
    ''' </summary>
    Private myCategories As New Dictionary(Of String, RMXGEN_Category)
    Private myParts As New RMXGEN_Parts
    Private myTemplates As New Dictionary(Of String, RMXGEN_Template)
    Private myResources As New Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource)
    ''' <summary>
    ''' Has no initializer, so it is Nothing until InitiateClones runs on load.
    ''' </summary>
    Private myRandomizer As RMXGEN_Randomizer
    ''' <summary>
    ''' True from BeforeLabelEdit until AfterLabelEdit on the category list; while set, new, rename,
    ''' duplicate and remove of categories do nothing.
    ''' </summary>
    Private editingCategoryName As Boolean = False
    ''' <summary>
    ''' Key of the category whose label is being edited; AfterLabelEdit renames from this key.
    ''' </summary>
    Private editedCategoryKey As String
    Private editedPartKey As String
    ''' <summary>
    ''' True while code sets part check boxes, so PartsListView_ItemCheck leaves the category's part
    ''' list alone.
    ''' </summary>
    Private updatingParts As Boolean = False

    ''' <summary>
    ''' Decides whether Apply writes anything and whether closing asks before discarding edits.
    ''' </summary>
    Private hasAnythingChanged As Boolean = False
    Private warnings As New List(Of RMXGEN_Warning)
    ''' <summary>
    ''' Set only by Apply just before Close, so FormClosing skips the discard question for that one
    ''' close.
    ''' </summary>
    Private closingOk As Boolean = False

    ''' <summary>
    ''' Clones must be taken before SetupUI, which fills the lists from them, and warnings are
    ''' computed last from the same copies.
    ''' </summary>
    Private Sub DatabaseCategories_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ColorScheme.ApplyFormColorScheme(Me, chosenColorScheme)
        hasAnythingChanged = False
        closingOk = False
        InitiateClones()
        SetupUI()
        UpdateWarnings()
    End Sub

    Private Sub NewCategoryButton_Click(sender As Object, e As EventArgs) Handles NewCategoryButton.Click
        NewCategory()
    End Sub

    Private Sub NewCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewCategoryToolStripMenuItem.Click
        NewCategory()
    End Sub

    Private Sub EditCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditCategoryToolStripMenuItem.Click
        RenameCategory()
    End Sub

    Private Sub CategoryListView_DoubleClick(sender As Object, e As EventArgs) Handles CategoryListView.DoubleClick
        RenameCategory()
    End Sub

    Private Sub RenameCategoryButton_Click(sender As Object, e As EventArgs) Handles RenameCategoryButton.Click
        RenameCategory()
    End Sub


    Private Sub DuplicateCategoryButton_Click(sender As Object, e As EventArgs) Handles DuplicateCategoryButton.Click
        DuplicateCategory()
    End Sub

    Private Sub CloneCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloneCategoryToolStripMenuItem.Click
        DuplicateCategory()
    End Sub

    Private Sub RemoveCategoryButton_Click(sender As Object, e As EventArgs) Handles RemoveCategoryButton.Click
        RemoveCategory()
    End Sub

    Private Sub DeleteCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteCategoryToolStripMenuItem.Click
        RemoveCategory()
    End Sub

    Private Sub WarningButton_Click(sender As Object, e As EventArgs) Handles WarningButton.Click
        ' Opens non-modally, owned by this form, at this form's screen position.
        Dim warningsFm As New DatabaseWarningsForm(warnings)
        warningsFm.Location = Location
        warningsFm.Show(Me)
    End Sub

    ''' <summary>
    ''' Part check boxes exist only while a category is selected; with one, each row is checked when
    ''' the category's part list holds its key, e.g. partKeyList {Hair, Eyes} and Parts {Eyes} leave
    ''' row 0 unchecked and row 1 checked. updatingParts is raised around the whole update so
    ''' ItemCheck ignores these changes.
    ''' </summary>
    Private Sub CategoryListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoryListView.SelectedIndexChanged
        Dim hasSelection As Boolean = CategoryListView.SelectedItems.Count > 0
        EditCategoryToolStripMenuItem.Enabled = hasSelection
        RenameCategoryButton.Enabled = hasSelection
        CloneCategoryToolStripMenuItem.Enabled = hasSelection
        DuplicateCategoryButton.Enabled = hasSelection
        DeleteCategoryToolStripMenuItem.Enabled = hasSelection
        RemoveCategoryButton.Enabled = hasSelection
        SelectAllPartsButton.Enabled = hasSelection
        SelectNoPartsButton.Enabled = hasSelection
        SelectAllToolStripMenuItem.Enabled = hasSelection
        SelectNoneToolStripMenuItem.Enabled = hasSelection
        updatingParts = True
        PartsListView.BeginUpdate()
        PartsListView.CheckBoxes = hasSelection
        PartsListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.HeaderSize)
        PartsListView.EndUpdate()
        If hasSelection Then
            ' Row index i - 1 is used both for partKeyList and PartsListView.Items, which relies
            ' on the two staying in the same order.
            Dim cat = myCategories(categoryKeyList(CategoryListView.SelectedIndices(0)))
            For i As Integer = 1 To partKeyList.Count
                If cat.Parts.Contains(partKeyList(i - 1)) Then
                    PartsListView.Items(i - 1).Checked = True
                Else
                    PartsListView.Items(i - 1).Checked = False
                End If
            Next
        Else
            SetPartListToEmpty()
        End If
        updatingParts = False
    End Sub

    Private Sub CategoryListView_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles CategoryListView.AfterLabelEdit
        ' Under Mono the large-icon label box keeps the line break of the Enter that ends the edit,
        ' and Enter on the whole selected name leaves that line break alone. It is no part of the
        ' name, and an unchanged name is no new label: the box's text is put back.
        Dim label As String = e.Label?.TrimEnd(ControlChars.Lf)
        ' A label equal to the old key, or one made only of the line break, counts as no new name;
        ' CancelEdit is set only when a label was given, so e.g. "Hats" plus line feed for key
        ' "Hats" reverts the box, while a cancelled edit (Label Nothing) does not.
        If label = editedCategoryKey OrElse e.Label = vbLf Then label = Nothing : e.CancelEdit = e.Label IsNot Nothing
        If label IsNot Nothing Then
            ' A name already used by another category is refused and the edit cancelled, so the
            ' row keeps its old text and no key changes.
            If Not myCategories.ContainsKey(label) Then
                ProcessRenameCategory(editedCategoryKey, label)
                UpdateWarnings()
            Else
                e.CancelEdit = True
                MessageBox.Show($"Category name {label} is already in use.", "Cannot rename category", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else

            ' With the same key on both sides the rename only sets Name to the key and raises no
            ' change flag; for a freshly added or duplicated category this makes Name match the
            ' key shown.
            ProcessRenameCategory(editedCategoryKey, editedCategoryKey)
            UpdateWarnings()
        End If
        ' Cleared on every path, including a refused name, so the category commands work again.
        editingCategoryName = False
    End Sub

    ''' <summary>
    ''' Part keys must be unique in myParts.Order; when the edit is cancelled the label is Nothing
    ''' and the part keeps its key, with Name-like handling done by renaming to itself.
    ''' </summary>
    Private Sub PartsListView_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles PartsListView.AfterLabelEdit
        If e.Label IsNot Nothing Then
            If Not myParts.Order.Contains(e.Label) Then
                ProcessRenamePart(editedPartKey, e.Label)
                UpdateWarnings()
            Else
                e.CancelEdit = True
                MessageBox.Show($"Part key name {e.Label} is already in use.", "Cannot rename part", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ProcessRenamePart(editedPartKey, editedPartKey)
            UpdateWarnings()
        End If
    End Sub

    Private Sub PartsListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PartsListView.SelectedIndexChanged
        Dim hasSelection As Boolean = PartsListView.SelectedIndices.Count > 0

        RenamePartToolStripMenuItem.Enabled = hasSelection
        RenamePartDescriptionToolStripMenuItem.Enabled = hasSelection
        DeletePartToolStripMenuItem.Enabled = hasSelection
        RenamePartButton.Enabled = hasSelection
        RenamePartDescriptionButton.Enabled = hasSelection
        RemovePartButton.Enabled = hasSelection
        ' AndAlso keeps SelectedIndices(0) from being read with no selection; moving up is off for
        ' the first row and moving down for the last, so ProcessMovePart never gets an index out
        ' of range from these buttons.
        MovePartUpButton.Enabled = hasSelection AndAlso PartsListView.SelectedIndices(0) > 0
        MovePartDownButton.Enabled = hasSelection AndAlso PartsListView.SelectedIndices(0) < PartsListView.Items.Count - 1
        MoveUpToolStripMenuItem.Enabled = hasSelection AndAlso PartsListView.SelectedIndices(0) > 0
        MoveDownToolStripMenuItem.Enabled = hasSelection AndAlso PartsListView.SelectedIndices(0) < PartsListView.Items.Count - 1
    End Sub

    Private Sub SelectAllPartsButton_Click(sender As Object, e As EventArgs) Handles SelectAllPartsButton.Click
        SelectAllParts()
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        SelectAllParts()
    End Sub

    Private Sub SelectNoPartsButton_Click(sender As Object, e As EventArgs) Handles SelectNoPartsButton.Click
        SelectNoParts()
    End Sub

    Private Sub SelectNoneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectNoneToolStripMenuItem.Click
        SelectNoParts()
    End Sub

    Private Sub NewPartButton_Click(sender As Object, e As EventArgs) Handles NewPartButton.Click
        NewPart()
    End Sub

    Private Sub NewPartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewPartToolStripMenuItem.Click
        NewPart()
    End Sub

    Private Sub RenamePartButton_Click(sender As Object, e As EventArgs) Handles RenamePartButton.Click
        RenamePartKey()
    End Sub

    Private Sub RenamePartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenamePartToolStripMenuItem.Click
        RenamePartKey()
    End Sub

    Private Sub PartsListView_DoubleClick(sender As Object, e As EventArgs) Handles PartsListView.DoubleClick
        RenamePartKey()
    End Sub

    Private Sub RemovePartButton_Click(sender As Object, e As EventArgs) Handles RemovePartButton.Click
        RemovePart()
    End Sub

    Private Sub DeletePartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeletePartToolStripMenuItem.Click
        RemovePart()
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check changes, so the clicked row's new state comes from
    ''' e.NewValue while every other row is read from the list view. The part list is rebuilt from
    ''' scratch in partKeyList order, e.g. rows {A, B, C} with B checked and C being checked give
    ''' Parts {B, C}. With no category selected the change is undone.
    ''' </summary>
    Private Sub PartsListView_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles PartsListView.ItemCheck
        If updatingParts Then Exit Sub
        If CategoryListView.SelectedIndices.Count = 0 Then
            e.NewValue = e.CurrentValue
            Exit Sub
        End If
        Dim categoryKey = SelectedCategoryKey()
        myCategories(categoryKey).Parts = New List(Of String)
        For i As Integer = 0 To partKeyList.Count - 1
            If (i = e.Index AndAlso e.NewValue = CheckState.Checked) OrElse (i <> e.Index AndAlso PartsListView.Items(i).Checked) Then
                myCategories(categoryKey).AddPart(partKeyList(i))
            End If
        Next
        hasAnythingChanged = True
        UpdateWarnings()
    End Sub

    ''' <summary>
    ''' Nothing in Program.database changes until Apply; Cancel simply drops these copies.
    ''' </summary>
    Private Sub InitiateClones()
        myCategories = Program.database.CloneCategories
        myParts = Program.database.CloneParts
        myTemplates = Program.database.CloneTemplates
        myResources = Program.database.CloneResources
        myRandomizer = Program.database.CloneRandomizer
    End Sub

    ''' <summary>
    ''' Rows show each category's Name while categoryKeyList keeps its key, both in the dictionary's
    ''' enumeration order; image index 0 is the "folder" image added first. Each part row holds the
    ''' key and, as a sub-item, its details text.
    ''' </summary>
    Private Sub SetupUI()
        FolderImageList.Images.Clear()
        FolderImageList.Images.Add("folder", My.Resources.folderIcon)
        CategoryListView.BeginUpdate()
        CategoryListView.Items.Clear()
        categoryKeyList = New List(Of String)
        For Each kvp In myCategories
            categoryKeyList.Add(kvp.Key)
            CategoryListView.Items.Add(kvp.Value.Name, 0)
        Next
        CategoryListView.EndUpdate()

        updatingParts = True
        PartsListView.BeginUpdate()
        PartsListView.Items.Clear()
        partKeyList = New List(Of String)
        For Each po In myParts.Order
            partKeyList.Add(po)
            Dim lvi As New ListViewItem(po)
            lvi.SubItems.Add(myParts.Details(po))
            PartsListView.Items.Add(lvi)
        Next
        PartsListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.HeaderSize)
        PartsListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.HeaderSize)
        PartsListView.EndUpdate()
        ' No category is selected after a rebuild, so no part may appear checked.
        SetPartListToEmpty()
        updatingParts = False
    End Sub

    ''' <summary>
    ''' Raises updatingParts itself and always leaves it False on return, whatever the caller had
    ''' set.
    ''' </summary>
    Private Sub SetPartListToEmpty()
        updatingParts = True
        For i As Integer = 1 To partKeyList.Count
            PartsListView.Items(i - 1).Checked = False
        Next
        updatingParts = False
    End Sub

    ''' <summary>
    ''' Returns the prefix if free, else the prefix followed by the smallest free number from 1 up,
    ''' appended directly: with "NewCategory" and "NewCategory1" taken it returns "NewCategory2",
    ''' and duplicating "Hat1" with "Hat11" free gives "Hat11".
    ''' </summary>
    Private Function GetAvailableCategoryKey(Optional prefix As String = "NewCategory") As String
        Dim newKey As String = prefix
        If myCategories.ContainsKey(newKey) Then
            Dim count As Integer = 1
            While myCategories.ContainsKey($"{newKey}{count}")
                count += 1
            End While
            newKey = $"{newKey}{count}"
        End If
        Return newKey
    End Function

    ''' <summary>
    ''' Same numbering rule as GetAvailableCategoryKey, checked against myParts.Order.
    ''' </summary>
    Private Function GetAvailablePartKey(Optional prefix As String = "NewPart") As String
        Dim newKey As String = prefix
        If myParts.Order.Contains(newKey) Then
            Dim count As Integer = 1
            While myParts.Order.Contains($"{newKey}{count}")
                count += 1
            End While
            newKey = $"{newKey}{count}"
        End If
        Return newKey
    End Function

    ''' <summary>
    ''' The key is appended to categoryKeyList in ProcessAddCategory and the row is appended here,
    ''' so row and key indices stay aligned; the label edit started here ends in
    ''' CategoryListView_AfterLabelEdit, which renames from editedCategoryKey.
    ''' </summary>
    Private Sub NewCategory()
        If editingCategoryName Then Exit Sub
        Dim newKey = GetAvailableCategoryKey("NewCategory")
        ProcessAddCategory(newKey)
        UpdateWarnings()
        Dim lvi = CategoryListView.Items.Add(newKey, 0)
        lvi.BeginEdit()
        editedCategoryKey = newKey
    End Sub

    Private Sub RenameCategory()
        If editingCategoryName Then Exit Sub
        If CategoryListView.SelectedItems.Count > 0 Then
            CategoryListView.SelectedItems(0).BeginEdit()
            editedCategoryKey = SelectedCategoryKey()
        End If
    End Sub

    ''' <summary>
    ''' The copy gets a numbered key built from the source key and opens for renaming at once; the
    ''' source's Name stays on the clone until the label edit ends.
    ''' </summary>
    Private Sub DuplicateCategory()
        If editingCategoryName Then Exit Sub
        If CategoryListView.SelectedItems.Count > 0 Then
            Dim oldKey As String = SelectedCategoryKey()
            Dim newKey = GetAvailableCategoryKey(oldKey)
            ProcessAddCategory(newKey, SelectedCategory())
            UpdateWarnings()
            Dim lvi = CategoryListView.Items.Add(newKey, 0)
            editedCategoryKey = newKey
            lvi.BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' The confirmation is asked only when RemovalConfirmationCheckBox is checked. The data is
    ''' removed before the row because SelectedCategoryKey reads the row index of the current
    ''' selection.
    ''' </summary>
    Private Sub RemoveCategory()
        If editingCategoryName Then Exit Sub
        If CategoryListView.SelectedItems.Count > 0 Then
            If RemovalConfirmationCheckBox.Checked Then
                If MessageBox.Show("Are you sure you want to delete this category? The category will be deleted from all resources using it.", "Confirm category deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            End If
            ProcessRemoveCategory(SelectedCategoryKey())
            CategoryListView.Items.Remove(CategoryListView.SelectedItems(0))
            editedCategoryKey = Nothing
            UpdateWarnings()
        End If
    End Sub

    ''' <summary>
    ''' The part starts with its key as its details text, matching ProcessAddPart, and is opened for
    ''' renaming; unlike categories, no flag blocks this while another edit is open.
    ''' </summary>
    Private Sub NewPart()
        Dim newKey = GetAvailablePartKey("NewPart")
        ProcessAddPart(newKey)
        UpdateWarnings()
        Dim lvi = PartsListView.Items.Add(newKey, 0)
        lvi.SubItems.Add(newKey)
        lvi.BeginEdit()
        editedPartKey = newKey
    End Sub

    Private Sub RenamePartKey()
        If PartsListView.SelectedItems.Count > 0 Then
            PartsListView.SelectedItems(0).BeginEdit()
            editedPartKey = SelectedPartKey()
        End If
    End Sub

    ''' <summary>
    ''' As with categories, the key is taken from the selection before its row is removed, and
    ''' confirmation depends on RemovalConfirmationCheckBox.
    ''' </summary>
    Private Sub RemovePart()
        If PartsListView.SelectedItems.Count > 0 Then

            If RemovalConfirmationCheckBox.Checked Then
                If MessageBox.Show("Are you sure you want to delete this part? The part will be removed from all categories, templates and resources using it.", "Confirm part deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            End If
            ProcessRemovePart(SelectedPartKey())

            PartsListView.Items.Remove(PartsListView.SelectedItems(0))
            editedPartKey = Nothing
            UpdateWarnings()
        End If
    End Sub

    ''' <summary>
    ''' Adds an empty category whose Name is its key.
    ''' </summary>
    Private Sub ProcessAddCategory(key As String)
        myCategories.Add(key, New RMXGEN_Category(key))
        categoryKeyList.Add(key)
        hasAnythingChanged = True
    End Sub

    ''' <summary>
    ''' Adds a clone of the source under the new key and, if the user agrees, adds the new key to
    ''' every resource whose Categories contains the source's Name. The question is asked even when
    ''' no resource uses the source.
    ''' </summary>
    Private Sub ProcessAddCategory(key As String, category As RMXGEN_Category)
        myCategories.Add(key, category.Clone)
        categoryKeyList.Add(key)
        If MessageBox.Show($"Do you wish to add the new category to all resources that were associated with category {category.Name}?", "Recursive duplication?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            For Each rs In myResources.Values
                If rs.Categories.Contains(category.Name) Then
                    rs.Categories.Add(key)
                End If
            Next
        End If
        hasAnythingChanged = True
    End Sub

    ''' <summary>
    ''' Resources drop the key, and randomizer entries that named this category are set to the empty
    ''' string, the same value a new part gets in ProcessAddPart.
    ''' </summary>
    Private Sub ProcessRemoveCategory(key As String)
        myCategories.Remove(key)
        categoryKeyList.Remove(key)
        For Each rs In myResources.Values
            If rs.Categories.Contains(key) Then
                rs.Categories.Remove(key)
            End If
        Next
        ' Keys are copied with ToList because assigning through the dictionary while enumerating
        ' its live Keys collection throws.
        For Each ck In myRandomizer.PartCategories.Keys.ToList
            If myRandomizer.PartCategories(ck) = key Then
                myRandomizer.PartCategories(ck) = ""
            End If
        Next
        hasAnythingChanged = True
    End Sub

    ''' <summary>
    ''' The category is stored under the new key as a clone and the old entry removed; the key list
    ''' is replaced in place so the row index stays the same. Resources and randomizer part
    ''' categories follow the new key. Name is set to the key on every call, even without a rename.
    ''' </summary>
    Private Sub ProcessRenameCategory(oldKey As String, newKey As String)
        If oldKey <> newKey Then
            myCategories.Add(newKey, myCategories(oldKey).Clone)
            myCategories.Remove(oldKey)
            categoryKeyList(categoryKeyList.IndexOf(oldKey)) = newKey
            For Each rs In myResources.Values
                If rs.Categories.Contains(oldKey) Then
                    rs.Categories.Remove(oldKey)
                    rs.Categories.Add(newKey)
                End If
            Next
            For Each ck In myRandomizer.PartCategories.Keys.ToList
                If myRandomizer.PartCategories(ck) = oldKey Then
                    myRandomizer.PartCategories(ck) = newKey
                End If
            Next
            hasAnythingChanged = True
        End If
        myCategories(newKey).Name = newKey
    End Sub

    ''' <summary>
    ''' A new part is added to the character set, with no category ("") and probability 100, so the
    ''' randomizer tables hold an entry for each part.
    ''' </summary>
    Private Sub ProcessAddPart(key As String)
        myParts.AddPart(key, key)
        partKeyList.Add(key)
        myRandomizer.CharacterSetParts.Add(key)
        myRandomizer.PartCategories.Add(key, "")
        myRandomizer.PartProbabilities.Add(key, 100)
        hasAnythingChanged = True
    End Sub

    ''' <summary>
    ''' References in templates and resources are cleared to Nothing rather than removed, which
    ''' UpdateWarnings then reports as orphan layers or orphan resources.
    ''' </summary>
    Private Sub ProcessRemovePart(key As String)
        myParts.DeletePart(key)
        partKeyList.Remove(key)
        For Each cat In myCategories.Values
            If cat.Parts.Contains(key) Then
                cat.Parts.Remove(key)
            End If
        Next
        For Each tmp In myTemplates.Values
            For Each nfo In tmp.Layers.Values
                If nfo.AssociatedPart = key Then
                    nfo.AssociatedPart = Nothing
                End If
            Next
        Next
        For Each rs In myResources.Values
            If rs.Part = key Then
                rs.Part = Nothing
            End If
        Next
        If myRandomizer.CharacterSetParts.Contains(key) Then myRandomizer.CharacterSetParts.Remove(key)
        If myRandomizer.PartCategories.ContainsKey(key) Then myRandomizer.PartCategories.Remove(key)
        If myRandomizer.PartProbabilities.ContainsKey(key) Then myRandomizer.PartProbabilities.Remove(key)
        hasAnythingChanged = True
    End Sub

    ''' <summary>
    ''' Details are moved to the new key, and category part lists are replaced in place so their
    ''' order stays. Templates, resources and the three randomizer tables follow the new key, with
    ''' the old category and probability values kept.
    ''' </summary>
    Private Sub ProcessRenamePart(oldKey As String, newKey As String)
        If oldKey <> newKey Then
            Dim details As String = myParts.Details(oldKey)
            myParts.Details.Remove(oldKey)
            myParts.Details.Add(newKey, details)
            ' Replaced in place so that the part keeps its position in the order.
            myParts.Order(myParts.Order.IndexOf(oldKey)) = newKey
            partKeyList(partKeyList.IndexOf(oldKey)) = newKey
            For Each cat In myCategories.Values
                If cat.Parts.Contains(oldKey) Then
                    cat.Parts(cat.Parts.IndexOf(oldKey)) = newKey
                End If
            Next
            For Each tmp In myTemplates.Values
                For Each nfo In tmp.Layers.Values
                    If nfo.AssociatedPart = oldKey Then
                        nfo.AssociatedPart = newKey
                    End If
                Next
            Next
            For Each rs In myResources.Values
                If rs.Part = oldKey Then
                    rs.Part = newKey
                End If
            Next
            If myRandomizer.CharacterSetParts.Contains(oldKey) Then
                myRandomizer.CharacterSetParts.Remove(oldKey)
                myRandomizer.CharacterSetParts.Add(newKey)
            End If
            If myRandomizer.PartCategories.ContainsKey(oldKey) Then
                Dim part_category As String = myRandomizer.PartCategories(oldKey)
                myRandomizer.PartCategories.Remove(oldKey)
                myRandomizer.PartCategories.Add(newKey, part_category)
            End If
            If myRandomizer.PartProbabilities.ContainsKey(oldKey) Then
                Dim part_probability As Integer = myRandomizer.PartProbabilities(oldKey)
                myRandomizer.PartProbabilities.Remove(oldKey)
                myRandomizer.PartProbabilities.Add(newKey, part_probability)
            End If
            hasAnythingChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilt from scratch each time: empty categories and parts in no category are Info, layers
    ''' and resources without a part, or resources without a category, are Warn; one resource can
    ''' give two warnings. E.g. three parts, one category holding two of them and nothing else empty
    ''' gives one orphan-part warning and "Warnings (1)".
    ''' </summary>
    Private Sub UpdateWarnings()
        warnings = New List(Of RMXGEN_Warning)
        For Each cat In myCategories.Values
            If cat.Parts.Count = 0 Then
                warnings.Add(New RMXGEN_Warning("Empty category", $"Category {cat.Name} has no associated part, making it useless.", RMXGEN_Warning.Severity.Info))
            End If
        Next
        ' Works on a copy so removing used parts never touches myParts.Order; whatever is left is
        ' in no category.
        Dim part_order As New List(Of String)
        For Each po In myParts.Order
            part_order.Add(po)
        Next
        For Each cat In myCategories.Values
            For Each pt In cat.Parts
                If part_order.Contains(pt) Then
                    part_order.Remove(pt)
                End If
            Next
        Next
        For Each pt In part_order
            warnings.Add(New RMXGEN_Warning("Orphan part", $"Part {pt} isn't used by any category, making it useless.", RMXGEN_Warning.Severity.Info))
        Next
        For Each tmp In myTemplates.Values
            For Each lyr In tmp.Layers
                If String.IsNullOrEmpty(lyr.Value.AssociatedPart) Then
                    warnings.Add(New RMXGEN_Warning("Orphan layer", $"Layer {lyr.Key} in template {tmp.Key} has no associated part, making it useless.", RMXGEN_Warning.Severity.Warn))
                End If
            Next
        Next
        For Each rs In myResources.Values
            If rs.Categories.Count = 0 Then
                warnings.Add(New RMXGEN_Warning("Orphan resource", $"Resource {rs.Name} has no associated category, making it useless.", RMXGEN_Warning.Severity.Warn))
            End If
            If String.IsNullOrEmpty(rs.Part) Then
                warnings.Add(New RMXGEN_Warning("Orphan resource", $"Resource {rs.Name} has no associated part, making it useless.", RMXGEN_Warning.Severity.Warn))
            End If
        Next
        WarningButton.Text = $"Warnings ({warnings.Count})"
        ' With no warnings the button is disabled.
        WarningButton.Enabled = warnings.Count > 0
    End Sub

    ''' <summary>
    ''' Fills the selected category's parts in partKeyList order and checks every row; updatingParts
    ''' stops each Checked assignment from rebuilding the list through ItemCheck.
    ''' </summary>
    Private Sub SelectAllParts()
        If CategoryListView.SelectedItems.Count = 0 Then Exit Sub
        updatingParts = True
        SelectedCategory.Parts.Clear()
        For i As Integer = 1 To partKeyList.Count
            SelectedCategory.Parts.Add(partKeyList(i - 1))
            PartsListView.Items(i - 1).Checked = True
        Next
        updatingParts = False
        hasAnythingChanged = True
        UpdateWarnings()
    End Sub

    ''' <summary>
    ''' Empties the selected category's parts and unchecks every row under the same updatingParts
    ''' guard.
    ''' </summary>
    Private Sub SelectNoParts()
        If CategoryListView.SelectedItems.Count = 0 Then Exit Sub
        updatingParts = True
        SelectedCategory.Parts.Clear()
        For i As Integer = 1 To partKeyList.Count
            PartsListView.Items(i - 1).Checked = False
        Next
        updatingParts = False
        hasAnythingChanged = True
        UpdateWarnings()
    End Sub

    ''' <summary>
    ''' Maps the first selected row to its key through categoryKeyList; Nothing when no row is
    ''' selected.
    ''' </summary>
    Private Function SelectedCategoryKey() As String
        If CategoryListView.SelectedItems.Count > 0 Then
            Return categoryKeyList(CategoryListView.SelectedIndices(0))
        End If
        Return Nothing
    End Function


    Private Function SelectedCategory() As RMXGEN_Category
        If CategoryListView.SelectedItems.Count > 0 Then
            Return myCategories(SelectedCategoryKey())
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps the first selected part row to its key through partKeyList; Nothing with no selection.
    ''' </summary>
    Private Function SelectedPartKey() As String
        If PartsListView.SelectedItems.Count > 0 Then
            Return partKeyList(PartsListView.SelectedIndices(0))
        End If
        Return Nothing
    End Function


    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' Goes through FormClosing, which asks before discarding unsaved edits.
        Close()
    End Sub

    ''' <summary>
    ''' Only with changes are all five copies written back, the database saved and the main form
    ''' reinitialized; closingOk is set before Close so FormClosing does not ask about discarding.
    ''' </summary>
    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        If hasAnythingChanged Then
            Program.database.OverwriteCategories(myCategories)
            Program.database.OverwriteParts(myParts)
            Program.database.OverwriteTemplates(myTemplates)
            Program.database.OverwriteResources(myResources)
            Program.database.OverwriteRandomizer(myRandomizer)
            DatabaseHandler.SaveDatabase(Program.database)
            MainFormManager.Reinitialize()
        End If
        closingOk = True
        Close()
    End Sub

    ''' <summary>
    ''' The overlay text box commits its text when focus leaves it.
    ''' </summary>
    Private Sub EditTextBox_Leave(sender As Object, e As EventArgs) Handles EditTextBox.Leave
        EditTextBox.Visible = False
        ProcessRenamePartDescription()
    End Sub

    ''' <summary>
    ''' Drops the carriage return character so it is not taken as typed input; KeyDown already
    ''' commits on Enter.
    ''' </summary>
    Private Sub EditTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EditTextBox.KeyPress
        If e.KeyChar = vbCr Then
            e.KeyChar = vbNullChar
        End If
    End Sub

    Private Sub EditTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles EditTextBox.KeyDown
        ' Clearing Tag first makes ProcessRenamePartDescription do nothing, so if Leave follows
        ' the hiding the typed text is discarded.
        If e.KeyCode = Keys.Escape Then
            EditTextBox.Tag = Nothing
            EditTextBox.Visible = False
        End If
        If e.KeyCode = Keys.Enter Then
            EditTextBox.Visible = False
            ProcessRenamePartDescription()
        End If
    End Sub

    ''' <summary>
    ''' Only a double click on a sub-item after the first column, the details column, opens the
    ''' overlay editor.
    ''' </summary>
    Private Sub PartsListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PartsListView.MouseDoubleClick
        Dim info = PartsListView.HitTest(e.Location)
        If info.Item IsNot Nothing AndAlso info.SubItem IsNot Nothing Then
            Dim item = info.Item.SubItems.IndexOf(info.SubItem)
            If item > 0 Then
                RenamePartDescription(info.SubItem)
            End If
        End If

    End Sub

    Private Sub RenamePartDescriptionButton_Click(sender As Object, e As EventArgs) Handles RenamePartDescriptionButton.Click
        If PartsListView.SelectedItems.Count > 0 Then
            RenamePartDescription(PartsListView.SelectedItems(0).SubItems(1))
        End If
    End Sub

    Private Sub RenamePartDescriptionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenamePartDescriptionToolStripMenuItem.Click
        If PartsListView.SelectedItems.Count > 0 Then
            RenamePartDescription(PartsListView.SelectedItems(0).SubItems(1))
        End If
    End Sub

    ''' <summary>
    ''' Sub-item bounds are in the list view's client coordinates, so the list view's location plus
    ''' a 2-pixel offset places the box over the cell; Tag remembers the sub-item to update on
    ''' commit.
    ''' </summary>
    Private Sub RenamePartDescription(subItem As ListViewItem.ListViewSubItem)
        Dim rct As Rectangle = subItem.Bounds
        rct.X += PartsListView.Location.X + 2
        rct.Y += PartsListView.Location.Y + 2
        EditTextBox.Bounds = rct
        EditTextBox.Text = subItem.Text
        EditTextBox.Tag = subItem
        EditTextBox.Visible = True
        EditTextBox.BringToFront()
        EditTextBox.Focus()
    End Sub

    ''' <summary>
    ''' Needs both a selected part and a Tag; the text is stored under the selected part's key and
    ''' shown in the tagged sub-item, and an empty text is accepted.
    ''' </summary>
    Private Sub ProcessRenamePartDescription()
        If PartsListView.SelectedItems.Count > 0 AndAlso EditTextBox.Tag IsNot Nothing Then
            Dim indice As Integer = PartsListView.SelectedIndices(0)
            Dim partKey As String = SelectedPartKey()
            myParts.Details(partKey) = EditTextBox.Text
            Dim subItem As ListViewItem.ListViewSubItem = EditTextBox.Tag
            subItem.Text = EditTextBox.Text
            hasAnythingChanged = True
            UpdateWarnings()
        End If
    End Sub

    Private Sub MovePartUpButton_Click(sender As Object, e As EventArgs) Handles MovePartUpButton.Click
        MovePartUp()
    End Sub

    Private Sub MovePartDownButton_Click(sender As Object, e As EventArgs) Handles MovePartDownButton.Click
        MovePartDown()
    End Sub

    ''' <summary>
    ''' Called only when the move-up controls are enabled, which excludes the first row.
    ''' </summary>
    Private Sub MovePartUp()
        If PartsListView.SelectedItems.Count > 0 Then
            Dim current As Integer = PartsListView.SelectedIndices(0)
            ProcessMovePart(current, current - 1)
        End If
    End Sub

    Private Sub MovePartDown()
        If PartsListView.SelectedItems.Count > 0 Then
            Dim current As Integer = PartsListView.SelectedIndices(0)
            ProcessMovePart(current, current + 1)
        End If
    End Sub

    ''' <summary>
    ''' Order, partKeyList and the rows move in the same steps so indices stay aligned; the same
    ''' ListViewItem is reinserted with its check state captured before removal and set again after.
    ''' Each category's Parts is then reordered to follow Order, e.g. Order {A, B, C} with C moved
    ''' from 2 to 1 becomes {A, C, B} and a category holding {B, C} becomes {C, B}.
    ''' </summary>
    Private Sub ProcessMovePart(currentIndex As Integer, nextIndex As Integer)
        Dim partKey As String = partKeyList(currentIndex)
        myParts.Order.RemoveAt(currentIndex)
        myParts.Order.Insert(nextIndex, partKey)
        partKeyList.RemoveAt(currentIndex)
        partKeyList.Insert(nextIndex, partKey)
        Dim isChecked As Boolean = PartsListView.Items(currentIndex).Checked
        Dim lvi As ListViewItem = PartsListView.Items(currentIndex)
        PartsListView.BeginUpdate()
        PartsListView.Items.RemoveAt(currentIndex)
        PartsListView.Items.Insert(nextIndex, lvi)
        PartsListView.Items(nextIndex).Checked = isChecked
        PartsListView.Items(nextIndex).Selected = True
        PartsListView.EnsureVisible(nextIndex)
        PartsListView.EndUpdate()
        For Each ct In myCategories.Values
            Dim tmpParts As New List(Of String)
            For Each pt In ct.Parts
                tmpParts.Add(pt)
            Next
            ct.Parts.Clear()
            For Each po In myParts.Order
                If tmpParts.Contains(po) Then
                    ct.Parts.Add(po)
                End If
            Next
        Next
        hasAnythingChanged = True
    End Sub

    Private Sub MoveUpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveUpToolStripMenuItem.Click
        MovePartUp()
    End Sub

    Private Sub MoveDownToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveDownToolStripMenuItem.Click
        MovePartDown()
    End Sub

    Private Sub PartsListView_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles PartsListView.ItemDrag
        ' The dragged ListViewItem itself is the drag data, which DragDrop reads back to find its
        ' index.
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub PartsListView_DragEnter(sender As Object, e As DragEventArgs) Handles PartsListView.DragEnter
        ' Only ListViewItem data can be dropped here.
        If e.Data.GetDataPresent(GetType(ListViewItem)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Scrolls the list by bringing the row under the cursor into view; screen coordinates are
    ''' turned into client ones first.
    ''' </summary>
    Private Sub PartsListView_DragOver(sender As Object, e As DragEventArgs) Handles PartsListView.DragOver
        e.Effect = DragDropEffects.Move

        Dim listView = DirectCast(sender, ListView)
        Dim p = listView.PointToClient(New Point(e.X, e.Y))

        Dim item = listView.GetItemAt(p.X, p.Y)
        If item Is Nothing Then
            Return
        End If
        item.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Dropping on another row moves the dragged part to that row's index; dropping on empty space
    ''' or on itself does nothing.
    ''' </summary>
    Private Sub PartsListView_DragDrop(sender As Object, e As DragEventArgs) Handles PartsListView.DragDrop
        Dim listView = DirectCast(sender, ListView)
        Dim p = listView.PointToClient(New Point(e.X, e.Y))
        Dim targetItem = listView.GetItemAt(p.X, p.Y)
        Dim draggedItem = DirectCast(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
        If targetItem IsNot Nothing AndAlso Not draggedItem Is targetItem Then
            ProcessMovePart(PartsListView.Items.IndexOf(draggedItem), targetItem.Index)
        End If
    End Sub

    ''' <summary>
    ''' Asks only when the close is not from Apply and something changed; answering No cancels the
    ''' close. closingOk is reset at the end so it covers one close only.
    ''' </summary>
    Private Sub DatabaseCategoriesForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Logger.DebugStartHandler($"DatabaseCategoriesForm.DatabaseCategoriesForm_FormClosing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)
        If Not closingOk Then
            If hasAnythingChanged Then
                If MessageBox.Show("Are you sure you want to cancel any change you've made?", "Cancel all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        End If
        Logger.DebugEndHandler($"DatabaseCategoriesForm.DatabaseCategoriesForm_FormClosing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)
        closingOk = False
    End Sub

    ''' <summary>
    ''' Paired with the reset at the end of CategoryListView_AfterLabelEdit.
    ''' </summary>
    Private Sub CategoryListView_BeforeLabelEdit(sender As Object, e As LabelEditEventArgs) Handles CategoryListView.BeforeLabelEdit
        editingCategoryName = True
    End Sub
End Class
