''' <summary>
''' Edits working copies of the database's gradients, gradient categories and mask colors, plus the
''' current character, and writes them back to Program.database only when Apply is pressed after a
''' change. Load clones the data, fills the template, part, resource and file-or-mask combo boxes,
''' the category filter, the gradient list and the category list, then builds the warnings.
''' Selecting a gradient row hosts a generated or a manual child form in GradientOptionsPanel. That
''' child's temporary gradient drives the preview and is committed through UpdateManualGradient.
''' Parallel key lists map control indices to dictionary keys and must stay in step with their
''' controls. Boolean flags mute event handlers during programmatic updates, and hasAnythingChanged
''' decides whether closing asks for confirmation and whether Apply saves.
''' </summary>
Public Class DatabaseGradientsForm
    ''' <summary>
    ''' Rebuilt from scratch by each UpdateWarnings call and handed to DatabaseWarningsForm by the
    ''' warning button.
    ''' </summary>
    Private warnings As New List(Of RMXGEN_Warning)

    ''' <summary>
    ''' Set by every edit path. FormClosing reads it to decide whether to ask before discarding, and
    ''' ApplyButton_Click reads it to decide whether to write the working copies back and save.
    ''' </summary>
    Private hasAnythingChanged As Boolean = False
    ''' <summary>
    ''' Set to True only by ApplyButton_Click just before Close, so FormClosing skips the discard
    ''' prompt. FormClosing resets it to False on every call.
    ''' </summary>
    Private closingOk As Boolean = False

    ''' <summary>
    ''' RefreshOptionWindow sets the other child field to Nothing whenever it creates one of these,
    ''' so at most one of the two is non-Nothing at a time.
    ''' </summary>
    Private childGradientFormGenerated As DatabaseGradientGeneratedForm
    Private childGradientFormManual As DatabaseGradientManualForm

    ''' <summary>
    ''' Comes from the constructor. It changes the window title and is ANDed into the enabled state
    ''' of both remove buttons and their menu items.
    ''' </summary>
    Private deletionAllowed As Boolean

    ''' <summary>
    ''' Working copy of the gradients. Dictionary order is used as list order, so reorders, inserts
    ''' and renames rebuild the whole dictionary instead of editing it in place.
    ''' </summary>
    Private myGradients As New Dictionary(Of String, RMXGEN_Gradient)
    ''' <summary>
    ''' Maps a category key to its display text. Every entry this form adds (Other, new and renamed
    ''' categories) uses the same string for both, and several lookups rely on that match.
    ''' </summary>
    Private myGradientCategories As Dictionary(Of String, String)
    ''' <summary>
    ''' Working copy of the mask colors. This form changes only their Categories lists, on category
    ''' rename and removal.
    ''' </summary>
    Private myMaskColors As New Dictionary(Of String, RMXGEN_MaskColor)
    ''' <summary>
    ''' Clone of the current character. Gradient renames rewrite its mask color references, and
    ''' Apply hands a clone of it back to CharacterHandler.
    ''' </summary>
    Private myCharacter As RMXGEN_Character

    ''' <summary>
    ''' Index 0 is "All", then category keys in myGradientCategories order. Each index matches the
    ''' same index in FilterGradientsComboBox.
    ''' </summary>
    Private gradientCategoryKeyList As New List(Of String)
    ''' <summary>
    ''' Keys of the rows currently shown in GradientListView, in row order. Every row index used in
    ''' this form is mapped to a gradient key through this list.
    ''' </summary>
    Private gradientKeyList As New List(Of String)
    ''' <summary>
    ''' Template keys in the same order as the template names shown in TemplateComboBox.
    ''' </summary>
    Private templateKeyList As New List(Of String)
    ''' <summary>
    ''' Part keys sorted alphabetically, one per PartComboBox item.
    ''' </summary>
    Private partKeyList As New List(Of String)
    ''' <summary>
    ''' Keys of the resources belonging to the selected part, one per ResourceComboBox item.
    ''' </summary>
    Private resourceKeyList As New List(Of String)
    ''' <summary>
    ''' In Files coloring mode, one key per FileOrMaskComboBox item. In mask mode it holds only the
    ''' non-mask picture files, and the combo box follows maskColorKeyList instead.
    ''' </summary>
    Private fileOrMaskKeyList As New List(Of String)
    ''' <summary>
    ''' Filled only in mask mode, with the keys of the files flagged IsMaskFile.
    ''' </summary>
    Private fileOrMaskKeyMaskList As New List(Of String)
    ''' <summary>
    ''' In mask mode, one mask color key per FileOrMaskComboBox item.
    ''' </summary>
    Private maskColorKeyList As New List(Of String)
    ''' <summary>
    ''' Category keys sorted, with "Other" always kept as the last entry, one per CategoryListView
    ''' row.
    ''' </summary>
    Private categoryKeyList As New List(Of String)

    ''' <summary>
    ''' Captured before BeginEdit because AfterLabelEdit only supplies the new label, not the key
    ''' being renamed.
    ''' </summary>
    Private editedCategoryKey As String

    ''' <summary>
    ''' While True, FilterGradientsComboBox_SelectedIndexChanged returns at once. This lets
    ''' RefreshGradientFilterComboBox restore the selection without rebuilding the gradient list;
    ''' its callers rebuild the list themselves.
    ''' </summary>
    Private debugCodeFlagFilterGradientsComboBox As Boolean = False
    ''' <summary>
    ''' Alternates so that GradientListView_SelectedIndexChanged handles only every other event once
    ''' a selection exists. A click that moves the selection raises the event for the deselect and
    ''' again for the select. Code that selects a row programmatically sets this to True first, so
    ''' the single event it raises is handled.
    ''' </summary>
    Private debugCancelDoubleGradientListViewEvent As Boolean = False
    ''' <summary>
    ''' Stays -1 until RefreshGradientList first selects a row. While it is -1, every selection
    ''' event is handled and none is skipped.
    ''' </summary>
    Private lastSelectedGradientColorIndex As Integer = -1
    ''' <summary>
    ''' True only inside ProcessMoveGradient, so the remove, insert and select on the moved row do
    ''' not reload the option window or the preview.
    ''' </summary>
    Private disableGradientRefresh As Boolean = False

    ''' <summary>
    ''' True while a combo box cascade runs, so nested handlers refill their lists without each
    ''' redrawing the preview. The outer handler redraws it once at the end.
    ''' </summary>
    Private inRefresh As Boolean = False

#Region "Initialization"
    Public Sub New(deletionAllowed As Boolean)
        MyBase.New()

        Me.InitializeComponent()
        Me.deletionAllowed = deletionAllowed

        inRefresh = False
    End Sub

    Private Sub DatabaseGradientsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If deletionAllowed Then
            Text = "RPG Maker Extended Generator - Gradient colors"
        Else
            Text = "RPG Maker Extended Generator - Gradient colors (no deletion allowed)"
        End If


        ColorScheme.ApplyFormColorScheme(Me, Program.chosenColorScheme)

        ' Both children start as Nothing so the first RefreshOptionWindow clears the panel and
        ' builds a fresh child form.
        Me.childGradientFormGenerated = Nothing
        Me.childGradientFormManual = Nothing

        debugCodeFlagFilterGradientsComboBox = False
        debugCancelDoubleGradientListViewEvent = False

        ' Reset on every load because the same instance could be shown again after an earlier
        ' close.
        Me.hasAnythingChanged = False
        Me.closingOk = False

        ' Order matters. The refresh methods read the cloned dictionaries, so the clones come
        ' first, and UpdateWarnings needs the categories and gradients to be present.
        InitiateClones()
        SetupUI()
        UpdateWarnings()
    End Sub

    ''' <summary>
    ''' Edits go to these copies and reach Program.database only through the Overwrite calls in
    ''' ApplyButton_Click, so closing without applying drops them.
    ''' </summary>
    Private Sub InitiateClones()
        myGradients = Program.database.CloneGradients
        myGradientCategories = Program.database.CloneGradientCategories
        myMaskColors = Program.database.CloneMaskColors
        myCharacter = DirectCast(CharacterHandler.CurrentCharacter().Clone(), RMXGEN_Character)
    End Sub

    ''' <summary>
    ''' Templates are filled before parts. Selecting part 0 cascades into resources and then into
    ''' RefreshFileOrMaskList, which needs a template selected. The filter combo is filled before
    ''' the gradient list because the list reads the current filter.
    ''' </summary>
    Private Sub SetupUI()
        RefreshTemplateList()
        RefreshPartList()
        RefreshGradientFilterComboBox()
        RefreshGradientList()
        RefreshCategoryList()
    End Sub

    ''' <summary>
    ''' Gradients whose Category is not among the category display values give one Warn entry each.
    ''' Every category other than "Other" that has no gradients gives one Info entry.
    ''' </summary>
    Private Sub UpdateWarnings()
        warnings = New List(Of RMXGEN_Warning)

        ' Orphan gradient check
        Dim otherGradientCategories As New Dictionary(Of String, List(Of String))
        ' Keyed by the missing category name, with the gradients that use it.
        Dim orphanGradientCategories As New Dictionary(Of String, List(Of String))

        ' For each existing category, we create the list of its gradients
        For Each c As String In myGradientCategories.Values
            ' Keys are display values, because a gradient's Category is compared against values,
            ' not keys.
            otherGradientCategories.Add(c, New List(Of String))
        Next

        ' Example: categories Hair, Skin and Other, with gradient A in Hair and B in Eyes. B goes
        ' under orphan "Eyes" and Skin stays empty, so the button reads "Warnings (2)". An empty
        ' Other adds nothing.
        For Each d As KeyValuePair(Of String, RMXGEN_Gradient) In myGradients
            Dim c As String = d.Value.Category
            If otherGradientCategories.ContainsKey(c) Then
                otherGradientCategories.Item(c).Add(d.Key)
            Else
                If Not orphanGradientCategories.ContainsKey(c) Then
                    orphanGradientCategories.Add(c, New List(Of String))
                End If
                orphanGradientCategories.Item(c).Add(d.Key)
            End If
        Next

        ' One warning per orphaned gradient, not per missing category.
        For Each orphanCategory As KeyValuePair(Of String, List(Of String)) In orphanGradientCategories
            For Each g As String In orphanCategory.Value
                Me.warnings.Add(New RMXGEN_Warning("Orphan gradient", String.Format("Gradient {0} is associated with gradient category {1}, which doesn't exist. The gradient color cannot be selected.", g, orphanCategory.Key), RMXGEN_Warning.Severity.Warn))
            Next
        Next

        ' Non used gradient category ?
        For Each nonUsedCategory As KeyValuePair(Of String, List(Of String)) In otherGradientCategories
            ' "Other" is exempt because RefreshCategoryList always recreates it, so it cannot be
            ' removed.
            If (nonUsedCategory.Value.Count = 0 And nonUsedCategory.Key <> "Other") Then
                Me.warnings.Add(New RMXGEN_Warning("Orphan gradient category", String.Format("Gradient category {0} isn't associated with any gradient, making it useless.", nonUsedCategory.Key), RMXGEN_Warning.Severity.Info))
            End If
        Next

        ' The button is disabled when there is nothing to show.
        WarningButton.Text = String.Format("Warnings ({0})", warnings.Count)
        WarningButton.Enabled = warnings.Count > 0
    End Sub
#End Region

#Region "User Interface refresh"
    ''' <summary>
    ''' Rebuilds categoryKeyList as the sorted keys with "Other" moved to the end. Example: keys
    ''' Skin, Other, Hair give rows Hair, Skin, "Other [Non editable]".
    ''' </summary>
    Private Sub RefreshCategoryList()
        categoryKeyList = myGradientCategories.Keys.ToList
        ' "Other" is taken out before sorting so it is not placed among the other names.
        If categoryKeyList.Contains("Other") Then
            categoryKeyList.Remove("Other")
        End If
        categoryKeyList.Sort()
        categoryKeyList.Add("Other")

        ' We make sure that Other rule exists
        If Not myGradientCategories.ContainsKey("Other") Then
            ' Guarantees the trailing "Other" entry has a dictionary entry. NewCategory inserts
            ' before the last list entry, and gradients and mask colors fall back to "Other" when
            ' their category is removed.
            myGradientCategories.Add("Other", "Other")
        End If

        CategoryListView.BeginUpdate()

        CategoryListView.Items.Clear()

        ' Stops one short of the end so the final entry, "Other", gets the distinct label below.
        ' Row indices still match categoryKeyList indices.
        For t As Integer = 0 To categoryKeyList.Count - 2
            CategoryListView.Items.Add(categoryKeyList(t))
        Next

        ' This row maps to "Other" in categoryKeyList. CategoryListView_SelectedIndexChanged and
        ' the double-click handler keep it from being renamed or removed.
        CategoryListView.Items.Add("Other [Non editable]")

        CategoryListView.EndUpdate()
    End Sub

    ''' <summary>
    ''' The combo box shows template names, while templateKeyList keeps the keys at the same
    ''' indices.
    ''' </summary>
    Private Sub RefreshTemplateList()
        Me.templateKeyList = New List(Of String)

        TemplateComboBox.BeginUpdate()

        TemplateComboBox.Items.Clear()

        For Each t As KeyValuePair(Of String, RMXGEN_Template) In Program.database.Templates
            Me.templateKeyList.Add(t.Key)
            ' Entries come from Program.database, not from the working copies, because this form
            ' does not edit templates.
            TemplateComboBox.Items.Add(t.Value.Name)
        Next

        TemplateComboBox.EndUpdate()

        ' Selecting the first template raises TemplateComboBox_SelectedIndexChanged. During Load
        ' no resource is selected yet, so RefreshFileOrMaskList returns at once.
        If TemplateComboBox.Items.Count > 0 Then
            TemplateComboBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub RefreshPartList()
        ' Sorted so the combo box order is stable. Each item is the Details value itself, which
        ' the combo box displays as text.
        Me.partKeyList = Program.database.Parts.Details.Keys.ToList

        partKeyList.Sort()

        PartComboBox.BeginUpdate()

        PartComboBox.Items.Clear()

        For t As Integer = 0 To Me.partKeyList.Count - 1
            ' The item index equals the index of its key in partKeyList.
            PartComboBox.Items.Add(Program.database.Parts.Details.Item(Me.partKeyList(t)))
        Next

        PartComboBox.EndUpdate()

        ' Raises PartComboBox_SelectedIndexChanged, which fills the resource list, which in turn
        ' fills the file-or-mask list.
        If PartComboBox.Items.Count > 0 Then
            PartComboBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub RefreshResourceList()
        ' Resource keys are sorted first so the filtered list comes out sorted too.
        Dim resourceList As List(Of String) = Program.database.Resources.Keys.ToList

        resourceList.Sort()

        Me.resourceKeyList = New List(Of String)

        ResourceComboBox.BeginUpdate()

        ResourceComboBox.Items.Clear()

        ' With no part selected, the combo box and resourceKeyList are left empty, and
        ' RefreshPreview later clears the picture.
        If PartComboBox.SelectedIndex > -1 Then
            Dim partKey As String = partKeyList(PartComboBox.SelectedIndex)

            For t As Integer = 0 To resourceList.Count - 1
                Dim resourceKey As String = resourceList(t)
                If (Program.database.Resources(resourceKey).Part = partKey) Then
                    Me.resourceKeyList.Add(resourceKey)
                    ResourceComboBox.Items.Add(resourceKey)
                End If
            Next
        End If

        ResourceComboBox.EndUpdate()

        ' Raises ResourceComboBox_SelectedIndexChanged, which refills the file-or-mask list for
        ' this resource.
        If ResourceComboBox.Items.Count > 0 Then
            ResourceComboBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub RefreshFileOrMaskList()
        ' Both a template and a resource are needed to know which files to list.
        If (TemplateComboBox.SelectedIndex = -1 Or ResourceComboBox.SelectedIndex = -1) Then
            Exit Sub
        End If

        Dim templateKey As String = templateKeyList(TemplateComboBox.SelectedIndex)
        Dim resourceKey As String = resourceKeyList(ResourceComboBox.SelectedIndex)

        ' The selected template's Coloring mode decides whether the third combo box lists files or
        ' mask colors, and RefreshPreview makes the same choice.
        If Program.database.Templates(templateKey).Coloring = RMXGEN_Template.COLOR_MODE.Files Then
            RefreshFileList()
        Else
            RefreshMaskList()
        End If

        ' Raises FileOrMaskComboBox_SelectedIndexChanged. Inside a cascade inRefresh is True, so
        ' the preview waits for the outer handler.
        If FileOrMaskComboBox.Items.Count > 0 Then
            FileOrMaskComboBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub RefreshFileList()
        Dim templateKey As String = Me.templateKeyList(TemplateComboBox.SelectedIndex)
        Dim resourceKey As String = Me.resourceKeyList(ResourceComboBox.SelectedIndex)

        FileOrMaskLabel.Text = "File"

        FileOrMaskComboBox.BeginUpdate()

        FileOrMaskComboBox.Items.Clear()

        Me.fileOrMaskKeyList.Clear()

        ' Only files of this resource tagged with the selected template are listed, shown by their
        ' key.
        For Each f As KeyValuePair(Of String, RMXGEN_ResourceFile) In Program.database.Resources(resourceKey).Files
            If f.Value.Template = templateKey Then
                Me.fileOrMaskKeyList.Add(f.Key)
                FileOrMaskComboBox.Items.Add(f.Key)
            End If
        Next

        FileOrMaskComboBox.EndUpdate()
    End Sub

    Private Sub RefreshMaskList()
        Dim templateKey As String = Me.templateKeyList(TemplateComboBox.SelectedIndex)
        Dim resourceKey As String = Me.resourceKeyList(ResourceComboBox.SelectedIndex)

        ' The combo box lists these mask colors, and RefreshPreviewMask indexes this list with the
        ' combo box's selected index.
        Me.maskColorKeyList = Program.database.OrganizedResources(resourceKey).Masks(True)

        FileOrMaskLabel.Text = "Mask color"

        FileOrMaskComboBox.BeginUpdate()

        FileOrMaskComboBox.Items.Clear()

        Me.fileOrMaskKeyList.Clear()
        Me.fileOrMaskKeyMaskList.Clear()

        ' Splits the resource's files for this template into mask files and picture files. The
        ' preview uses the first of each.
        For Each f As KeyValuePair(Of String, RMXGEN_ResourceFile) In Program.database.Resources(resourceKey).Files
            If f.Value.Template = templateKey Then
                If f.Value.IsMaskFile Then
                    Me.fileOrMaskKeyMaskList.Add(f.Key)
                Else
                    Me.fileOrMaskKeyList.Add(f.Key)
                End If
            End If
        Next

        ' Names come from Program.database.MaskColors, not from the working copy, so mask color
        ' edits made here do not change these labels.
        For Each m As String In maskColorKeyList
            FileOrMaskComboBox.Items.Add(Program.database.MaskColors(m).Name)
        Next

        FileOrMaskComboBox.EndUpdate()
    End Sub

    Private Sub RefreshGradientFilterComboBox()
        ' Read before Items.Clear resets the selection, so the same filter can be selected again
        ' afterwards.
        Dim selectedCategory As String = SelectedGradientCategoryFilter()

        FilterGradientsComboBox.BeginUpdate()
        EditGradientLabelComboBox.BeginUpdate()

        FilterGradientsComboBox.Items.Clear()
        EditGradientLabelComboBox.Items.Clear()

        ' "All" sits at index 0 and SelectedGradientCategoryFilter turns it into Nothing.
        Me.gradientCategoryKeyList = New List(Of String) From {"All"}
        FilterGradientsComboBox.Items.Add("All")

        For Each category As KeyValuePair(Of String, String) In myGradientCategories
            Me.gradientCategoryKeyList.Add(category.Key)
            FilterGradientsComboBox.Items.Add(category.Value)
            ' The inline category editor gets the same values without "All", because a gradient
            ' cannot be given "All".
            EditGradientLabelComboBox.Items.Add(category.Value)
        Next

        FilterGradientsComboBox.EndUpdate()
        EditGradientLabelComboBox.EndUpdate()

        If FilterGradientsComboBox.Items.Count > 0 Then
            debugCodeFlagFilterGradientsComboBox = True
            ' The previous key is searched among the display values, which works because keys and
            ' values are equal here. After a rename the old key is gone, so the filter falls back
            ' to "All".
            If (selectedCategory IsNot Nothing) AndAlso (FilterGradientsComboBox.Items.Contains(selectedCategory)) Then
                FilterGradientsComboBox.SelectedIndex = FilterGradientsComboBox.Items.IndexOf(selectedCategory)
            Else
                FilterGradientsComboBox.SelectedIndex = 0
            End If
            debugCodeFlagFilterGradientsComboBox = False
        End If
    End Sub
#End Region

    Private Sub DatabaseGradientsForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Logger.DebugStartHandler($"DatabaseGradientsForm.DatabaseGradientsForm_FormClosing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)

        ' Cancel, the title bar close button and any other close all arrive here. The prompt
        ' appears only when the close did not come from Apply and something was changed. Answering
        ' No keeps the form open.
        If Not closingOk Then
            If hasAnythingChanged Then
                If MessageBox.Show("Are you sure you want to cancel any change you've made?", "Cancel all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        End If

        Logger.DebugEndHandler($"DatabaseGradientsForm.DatabaseGradientsForm_FormClosing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)
        ' Always cleared, so a later close that does not come from Apply prompts again.
        Me.closingOk = False
    End Sub

#Region "Gradient list"
    Private Sub FilterGradientsComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FilterGradientsComboBox.SelectedIndexChanged
        ' Skips the rebuild while RefreshGradientFilterComboBox restores the selection itself.
        If debugCodeFlagFilterGradientsComboBox Then
            Exit Sub
        End If
        If FilterGradientsComboBox.SelectedIndex > -1 Then
            RefreshGradientList()
        End If
    End Sub

    Private Function SelectedGradientCategoryFilter() As String
        ' Index 0 ("All") and no selection both return Nothing, which RefreshGradientList,
        ' GetAvailableGradientKey and NewGradient treat as "no filter".
        If FilterGradientsComboBox.SelectedIndex > 0 Then
            Return gradientCategoryKeyList(FilterGradientsComboBox.SelectedIndex)
        Else
            Return Nothing
        End If
    End Function

    Private Function SelectedGradientKey() As String
        ' Only the first selected row counts. Its index is mapped through gradientKeyList because
        ' rows follow the filter.
        If GradientListView.SelectedIndices.Count > 0 Then
            Return gradientKeyList(GradientListView.SelectedIndices(0))
        Else
            Return Nothing
        End If
    End Function

    Private Sub RefreshGradientList(Optional selectedKey As String = Nothing)
        Dim currentFilter As String = SelectedGradientCategoryFilter()

        GradientListView.BeginUpdate()
        GradientListView.Items.Clear()
        ' Images are keyed by gradient key, and each row refers to its image by that same key.
        GradientImageList.Images.Clear()

        Me.gradientKeyList = New List(Of String)

        For Each gradientEntry As KeyValuePair(Of String, RMXGEN_Gradient) In myGradients
            If currentFilter Is Nothing OrElse gradientEntry.Value.Category = currentFilter Then
                ' Copy the 16 pixels preview version, in order to speed up operations
                If Program.database.GeneratedBorderlessGradientIcons16.ContainsKey(gradientEntry.Key) Then
                    ' A cached 16-pixel icon is reused when present. UpdateManualGradient removes
                    ' the cached entry for an edited gradient, so that gradient is rendered again
                    ' from Icon(16, False).
                    GradientImageList.Images.Add(gradientEntry.Key, Program.database.GeneratedBorderlessGradientIcons16(gradientEntry.Key))
                Else
                    GradientImageList.Images.Add(gradientEntry.Key, gradientEntry.Value.Icon(16, False))
                End If
                Me.gradientKeyList.Add(gradientEntry.Key)
                Dim itm As ListViewItem = GradientListView.Items.Add(gradientEntry.Key, gradientEntry.Key)
                itm.SubItems.Add(gradientEntry.Value.Category)
            End If
        Next

        ' Both columns are fitted to their content, then the category column is kept at least 60
        ' pixels wide.
        GradientListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        GradientListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)

        ' Example: a content width of 45 becomes 60, while 80 stays 80.
        GradientListView.Columns(1).Width = Math.Max(60, GradientListView.Columns(1).Width)

        GradientListView.EndUpdate()

        ' The requested key is reselected only if it passes the current filter. Otherwise the
        ' first row is selected, or nothing when the list is empty. The flag is set first so the
        ' selection event this raises is handled.
        If (selectedKey IsNot Nothing) AndAlso (gradientKeyList.Contains(selectedKey)) Then
            debugCancelDoubleGradientListViewEvent = True
            Dim index As Integer = gradientKeyList.IndexOf(selectedKey)
            GradientListView.Items(index).Selected = True
            GradientListView.EnsureVisible(index)
            lastSelectedGradientColorIndex = index
        Else
            If GradientListView.Items.Count > 0 Then
                debugCancelDoubleGradientListViewEvent = True
                GradientListView.Items(0).Selected = True
                lastSelectedGradientColorIndex = 0
            End If
        End If
    End Sub

    Private Sub GradientListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GradientListView.SelectedIndexChanged
        ' Button states and the option window are updated only on events that pass the alternation
        ' below.
        Dim selected As Boolean = GradientListView.SelectedIndices.Count > 0

        ' Once a selection exists, an event arriving with the flag False is skipped and sets it
        ' True, so the next one is handled. Example: a click from row 2 to row 5 raises a deselect
        ' event, which is skipped, then a select event, which is handled.
        If (lastSelectedGradientColorIndex > -1) And (Not debugCancelDoubleGradientListViewEvent) Then
            debugCancelDoubleGradientListViewEvent = True
            Exit Sub
        Else
            ' During ProcessMoveGradient nothing is refreshed, and the flag is reset instead.
            If disableGradientRefresh Then
                debugCancelDoubleGradientListViewEvent = False
                Exit Sub
            End If

            RenameGradientButton.Enabled = selected
            RenameGradientToolStripMenuItem.Enabled = selected
            DuplicateGradientButton.Enabled = selected
            DuplicateGradientToolStripMenuItem.Enabled = selected
            EditGradientCategoryButton.Enabled = selected
            EditGradientCategoryToolStripMenuItem.Enabled = selected
            RemoveGradientButton.Enabled = selected And deletionAllowed
            RemoveGradientToolStripMenuItem.Enabled = selected And deletionAllowed
            ' Up is enabled only for rows after the first and Down only for rows before the last.
            ' Indices refer to the filtered rows, so the first visible row can be moved only
            ' downward.
            MoveGradientUpButton.Enabled = selected AndAlso GradientListView.SelectedIndices(0) > 0
            MoveUpToolStripMenuItem.Enabled = selected AndAlso GradientListView.SelectedIndices(0) > 0
            MoveGradientDownButton.Enabled = selected AndAlso GradientListView.SelectedIndices(0) < GradientListView.Items.Count - 1
            MoveDownToolStripMenuItem.Enabled = selected AndAlso GradientListView.SelectedIndices(0) < GradientListView.Items.Count - 1

            ' The option window comes first because RefreshPreview takes its gradient from the
            ' child form that RefreshOptionWindow has just loaded.
            RefreshOptionWindow()
            RefreshPreview()

            debugCancelDoubleGradientListViewEvent = False
        End If
    End Sub

    Sub RefreshOptionWindow()
        Dim selected As Boolean = GradientListView.SelectedIndices.Count > 0

        If selected Then
            Dim gradientKey As String = SelectedGradientKey()

            ' The gradient's Type selects the child form kind. A child of the same kind is reused
            ' and given the new gradient. Switching kinds disposes the panel's controls and
            ' creates the other kind.
            If myGradients(gradientKey).Type = RMXGEN_Gradient.RMXGEN_GradientType.Generated Then
                ' The other child field is set to Nothing when a new child is created, which keeps
                ' GetGradient and ApplyButton_Click working with the child that is actually shown.
                If childGradientFormGenerated Is Nothing Then
                    ClearGradientOptionsPanel()
                    childGradientFormManual = Nothing

                    childGradientFormGenerated = New DatabaseGradientGeneratedForm(Me, myGradients(gradientKey))
                    FormManager.SetupChildForm(childGradientFormGenerated, GradientOptionsPanel)

                    ' Matches the SuspendLayout in ClearGradientOptionsPanel, which runs before
                    ' each new child is created.
                    GradientOptionsPanel.ResumeLayout()
                Else
                    childGradientFormGenerated.RefreshWithNewGradient(myGradients(gradientKey))
                End If
            Else
                If childGradientFormManual Is Nothing Then
                    ClearGradientOptionsPanel()
                    childGradientFormGenerated = Nothing

                    childGradientFormManual = New DatabaseGradientManualForm(Me, myGradients(gradientKey))
                    FormManager.SetupChildForm(childGradientFormManual, GradientOptionsPanel)

                    GradientOptionsPanel.ResumeLayout()
                Else
                    childGradientFormManual.RefreshWithNewGradient(myGradients(gradientKey))
                End If
            End If
        End If
    End Sub

    Private Sub ClearGradientOptionsPanel()
        GradientOptionsPanel.SuspendLayout()
        ' Layout stays suspended until RefreshOptionWindow has added the new child and calls
        ' ResumeLayout.
        For Each child As Control In GradientOptionsPanel.Controls
            child.Dispose()
        Next
        GradientOptionsPanel.Controls.Clear()
    End Sub

    Private Sub GradientListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GradientListView.MouseDoubleClick
        Dim itm As ListViewHitTestInfo = GradientListView.HitTest(e.Location)

        ' A double-click must land on both an item and a sub-item, so clicks on empty space do
        ' nothing.
        If itm.Item Is Nothing Or itm.SubItem Is Nothing Then
            Exit Sub
        End If

        Logger.DebugStartHandler("DatabaseGradientsForm.GradientListView_MouseDoubleClick()", False)

        ' A double-click on the name column starts a rename unless it lands on the icon, and one
        ' on the category column opens the category dropdown.
        Select Case itm.Item.SubItems.IndexOf(itm.SubItem)
            Case 0
                If itm.Location <> ListViewHitTestLocations.Image Then
                    ShowEditGradientKey(itm.SubItem)
                End If
            Case 1
                ShowEditGradientCategory(itm.SubItem)
        End Select

        Logger.DebugEndHandler("DatabaseGradientsForm.GradientListView_MouseDoubleClick()", False)
    End Sub

    Private Sub ShowEditGradientKey(subItem As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseGradientsForm.ShowEditGradientKey()", False)

        GradientListView.EnsureVisible(GradientListView.SelectedIndices(0))

        ' The sub-item bounds are relative to the list. Adding the list's Location places the
        ' editor in the parent's coordinates, and the extra 20 pixels skip the icon. Example: a
        ' sub-item at (0, 40) in a list at (10, 50) gives an editor at (30, 92), 20 pixels
        ' narrower than column 0.
        Dim rowBounds As Rectangle = subItem.Bounds
        rowBounds.X = rowBounds.X + GradientListView.Location.X + 20
        rowBounds.Y = rowBounds.Y + GradientListView.Location.Y + 2
        ' The width is the name column minus the icon space, so the editor does not cover the
        ' category column.
        rowBounds.Width = GradientListView.Columns(0).Width - 20

        EditGradientLabelTextBox.Bounds = rowBounds
        EditGradientLabelTextBox.Text = subItem.Text
        ' Tag keeps the original name so Escape can restore it.
        EditGradientLabelTextBox.Tag = subItem.Text
        EditGradientLabelTextBox.Visible = True

        EditGradientLabelTextBox.BringToFront()
        EditGradientLabelTextBox.Focus()

        Logger.DebugEnd("DatabaseGradientsForm.ShowEditGradientKey()", False)
    End Sub

    Private Sub ShowEditGradientCategory(subItem As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseGradientsForm.ShowEditGradientCategory()", False)

        GradientListView.EnsureVisible(GradientListView.SelectedIndices(0))

        Dim rowBounds As Rectangle = subItem.Bounds
        rowBounds.X = rowBounds.X + GradientListView.Location.X + 2
        rowBounds.Y = rowBounds.Y + GradientListView.Location.Y + 2

        EditGradientLabelComboBox.Bounds = rowBounds
        ' Tag is cleared so that setting SelectedIndex next is ignored by
        ' EditGradientLabelComboBox_SelectedIndexChanged. Setting Tag afterwards makes only the
        ' user's pick commit. An orphan category is not in the items, so nothing is preselected.
        EditGradientLabelComboBox.Tag = Nothing
        EditGradientLabelComboBox.SelectedIndex = EditGradientLabelComboBox.Items.IndexOf(subItem.Text)
        ' From here on, a change of selection counts as the user's choice and triggers
        ' ProcessEditGradientCategory.
        EditGradientLabelComboBox.Tag = subItem
        EditGradientLabelComboBox.Visible = True

        EditGradientLabelComboBox.BringToFront()
        EditGradientLabelComboBox.Focus()

        ' The list opens at once, so the user picks with a single click.
        EditGradientLabelComboBox.DroppedDown = True

        Logger.DebugEnd("DatabaseGradientsForm.ShowEditGradientKey()", False)
    End Sub

    Private Sub EditGradientLabelTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles EditGradientLabelTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Logger.DebugStartHandler("DatabaseGradientsForm.EditGradientLabelTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
            ' Putting the original text back means that when the rename is committed on Leave,
            ' EditGradientKey finds no change and renames nothing.
            EditGradientLabelTextBox.Text = CStr(EditGradientLabelTextBox.Tag)
            EditGradientLabelTextBox.Visible = False
            Logger.DebugEndHandler("DatabaseGradientsForm.EditGradientLabelTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
        End If

        If e.KeyCode = Keys.Enter Then
            Logger.DebugStartHandler("DatabaseGradientsForm.EditGradientLabelTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
            ' Hiding the editor ends the edit, and EditGradientLabelTextBox_Leave commits the
            ' rename. SuppressKeyPress keeps Enter from reaching the textbox.
            EditGradientLabelTextBox.Visible = False
            e.SuppressKeyPress = True
            Logger.DebugEndHandler("DatabaseGradientsForm.EditGradientLabelTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    Private Sub EditGradientLabelTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EditGradientLabelTextBox.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            Logger.DebugStartHandler("DatabaseGradientsForm.EditGradientLabelTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
            ' The carriage return is blanked so a single-line textbox does not act on Enter.
            e.KeyChar = Chr(0)
            Logger.DebugEndHandler("DatabaseGradientsForm.EditGradientLabelTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    Private Sub EditGradientLabelTextBox_Leave(sender As Object, e As EventArgs) Handles EditGradientLabelTextBox.Leave
        Logger.DebugStartHandler("DatabaseGradientsForm.EditGradientLabelTextBox_Leave()", False)
        ' Leave is the single commit point for renames, whether they end with Enter, a click
        ' elsewhere or a focus change.
        EditGradientLabelTextBox.Visible = False
        EditGradientKey()
        Logger.DebugEndHandler("DatabaseGradientsForm.EditGradientLabelTextBox_Leave()", False)
    End Sub

    Private Sub EditGradientLabelComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditGradientLabelComboBox.SelectedIndexChanged
        ' If tag isn't assigned, it is an intermediary update, that we don't want to take into account
        If EditGradientLabelComboBox.Tag Is Nothing Then
            Exit Sub
        End If

        Logger.DebugStartHandler("DatabaseGradientsForm.EditGradientLabelComboBox_SelectedIndexChanged()", False)
        ' Hidden before processing, so the overlay is gone before the list may be rebuilt.
        EditGradientLabelComboBox.Visible = False
        ProcessEditGradientCategory()
        Logger.DebugEndHandler("DatabaseGradientsForm.EditGradientLabelComboBox_SelectedIndexChanged()", False)
    End Sub

    Private Sub EditGradientLabelComboBox_Leave(sender As Object, e As EventArgs) Handles EditGradientLabelComboBox.Leave
        Logger.DebugStartHandler("DatabaseGradientsForm.EditGradientLabelComboBox_Leave()", False)
        ' Leaving without a new pick only hides the dropdown, and the category stays unchanged.
        EditGradientLabelComboBox.Visible = False
        Logger.DebugEndHandler("DatabaseGradientsForm.EditGradientLabelComboBox_Leave()", False)
    End Sub
#End Region

#Region "Gradient preview"
    Private Sub ResourceComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ResourceComboBox.SelectedIndexChanged
        If ResourceComboBox.SelectedIndex = -1 Then
            Exit Sub
        End If

        ' Only the outermost handler draws the preview. Example: picking a part sets inRefresh,
        ' RefreshResourceList selects resource 0, this handler then refills files only, the file
        ' handler skips, and the part handler finally calls RefreshPreview once.
        If Not inRefresh Then
            inRefresh = True
            RefreshFileOrMaskList()
            inRefresh = False

            RefreshPreview()
        Else
            ' When nested inside another cascade, only the list is refreshed, and the outer
            ' handler draws the preview.
            RefreshFileOrMaskList()
        End If
    End Sub

    Private Sub TemplateComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TemplateComboBox.SelectedIndexChanged
        If TemplateComboBox.SelectedIndex = -1 Then
            Exit Sub
        End If

        If Not inRefresh Then
            inRefresh = True
            RefreshFileOrMaskList()
            inRefresh = False

            RefreshPreview()
        Else
            RefreshFileOrMaskList()
        End If
    End Sub

    Private Sub PartComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PartComboBox.SelectedIndexChanged
        If PartComboBox.SelectedIndex = -1 Then
            Exit Sub
        End If

        If Not inRefresh Then
            inRefresh = True
            RefreshResourceList()
            inRefresh = False

            RefreshPreview()
        Else
            RefreshResourceList()
        End If

    End Sub

    Private Sub FileOrMaskComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FileOrMaskComboBox.SelectedIndexChanged
        ' Only a direct user pick redraws here. Picks made during a cascade leave the preview to
        ' the outer handler.
        If Not inRefresh Then
            RefreshPreview()
        End If
    End Sub

    Sub RefreshPreview()
        ' A cascade in progress ends with its own RefreshPreview call.
        If inRefresh Then
            Exit Sub
        End If

        ' Any of the four combo boxes lacking a selection clears the picture instead of indexing
        ' past the key lists.
        If FileOrMaskComboBox.SelectedIndex = -1 Or TemplateComboBox.SelectedIndex = -1 Or PartComboBox.SelectedIndex = -1 Or ResourceComboBox.SelectedIndex = -1 Then
            PreviewPictureBox.Image = Nothing
            Exit Sub
        End If

        Dim templateKey As String = Me.templateKeyList(TemplateComboBox.SelectedIndex)

        ' Uses the same Coloring test as RefreshFileOrMaskList, so the combo box contents and the
        ' preview path always agree.
        If Program.database.Templates(templateKey).Coloring = RMXGEN_Template.COLOR_MODE.Files Then
            RefreshPreviewFile()
        Else
            RefreshPreviewMask()
        End If
    End Sub

    Private Function GetGradient() As RMXGEN_Gradient
        Dim gradient As RMXGEN_Gradient = Nothing

        ' The child's temporaryGradient holds unsaved edits, so the preview shows them before they
        ' are committed. It returns Nothing when no child exists yet, and the preview then stays
        ' blank.
        If childGradientFormManual IsNot Nothing Then
            gradient = childGradientFormManual.temporaryGradient
        ElseIf childGradientFormGenerated IsNot Nothing Then
            gradient = childGradientFormGenerated.temporaryGradient
        End If

        Return gradient
    End Function

    Private Sub RefreshPreviewFile()
        Dim resourceKey As String = Me.resourceKeyList(ResourceComboBox.SelectedIndex)
        Dim fileKey As String = fileOrMaskKeyList(FileOrMaskComboBox.SelectedIndex)
        Dim resourceName As String = Program.database.Resources(resourceKey).Files(fileKey).Name
        ' The picture path is ResourceDirectory, then the file's Name as a folder, then the file
        ' key plus ".png". Example: key "body01" with Name "Body" gives
        ' ResourceDirectory\Body\body01.png.
        Dim previewPicture As String = String.Format("{0}.png", fileKey)
        Dim previewPath As String = IO.Path.Combine(IO.Path.Combine(Program.database.ResourceDirectory, resourceName), previewPicture)

        ' A missing picture or a missing child gradient clears the preview instead of raising an
        ' error.
        If IO.File.Exists(previewPath) Then
            Dim gradient As RMXGEN_Gradient = GetGradient()
            If gradient IsNot Nothing Then
                Dim preview As New Bitmap(previewPath)
                Dim processed As Bitmap = ImageProcessor.ProcessColorBitmapWithFile(preview, gradient)
                PreviewPictureBox.Image = processed
            Else
                PreviewPictureBox.Image = Nothing
            End If
        Else
            PreviewPictureBox.Image = Nothing
        End If
    End Sub

    Private Sub RefreshPreviewMask()
        Dim resourceKey As String = Me.resourceKeyList(ResourceComboBox.SelectedIndex)
        ' In mask mode the combo box follows maskColorKeyList, so its index selects the mask color
        ' to recolor.
        Dim maskColorKey As String = Me.maskColorKeyList(FileOrMaskComboBox.SelectedIndex)

        ' At least one picture file and one mask file are needed. The first of each is used, and
        ' both are looked up in the folder named after the picture file.
        If fileOrMaskKeyMaskList.Count > 0 And fileOrMaskKeyList.Count > 0 Then
            Dim fileKey As String = fileOrMaskKeyList(0)
            Dim maskKey As String = fileOrMaskKeyMaskList(0)
            Dim resourceName As String = Program.database.Resources(resourceKey).Files(fileKey).Name
            Dim previewPicture As String = String.Format("{0}.png", fileKey)
            Dim maskPicture As String = String.Format("{0}.png", maskKey)
            Dim previewPath As String = IO.Path.Combine(IO.Path.Combine(Program.database.ResourceDirectory, resourceName), previewPicture)
            Dim maskPath As String = IO.Path.Combine(IO.Path.Combine(Program.database.ResourceDirectory, resourceName), maskPicture)

            If IO.File.Exists(previewPath) And IO.File.Exists(maskPath) Then
                Dim gradient As RMXGEN_Gradient = GetGradient()
                If gradient IsNot Nothing Then
                    ' Only the selected mask color is given a gradient in the map passed to
                    ' ColorBitmapWithMask.
                    Dim colors As New Dictionary(Of String, RMXGEN_Gradient) From {{maskColorKey, gradient}}
                    Dim preview As New Bitmap(previewPath)
                    Dim mask As New Bitmap(maskPath)
                    Dim processed As Bitmap = ImageProcessor.ColorBitmapWithMask(preview, mask, colors)
                    PreviewPictureBox.Image = processed
                Else
                    PreviewPictureBox.Image = Nothing
                End If
            Else
                PreviewPictureBox.Image = Nothing
            End If
        Else
            PreviewPictureBox.Image = Nothing
        End If
    End Sub

    Public Sub UpdateManualGradient()
        Dim gradientKey As String = SelectedGradientKey()
        Dim gradient As RMXGEN_Gradient = GetGradient()
        If gradientKey IsNot Nothing And gradient IsNot Nothing Then
            ' The working copy dates from the row's selection, so the name and category edited
            ' since then are kept from myGradients.
            Dim stored As RMXGEN_Gradient = DirectCast(gradient.Clone(), RMXGEN_Gradient)
            ' The clone is stored rather than the child's own instance, so later child edits do
            ' not reach myGradients until committed again.
            stored.Name = myGradients(gradientKey).Name
            stored.Category = myGradients(gradientKey).Category
            myGradients(gradientKey) = stored

            ' We destroy No Border and Thin Border gradients, as they need to be redone
            If Program.database.GeneratedBorderlessGradientIcons16.ContainsKey(gradientKey) Then
                ' These caches belong to Program.database itself, not to the working copies, so
                ' they are cleared at once for this key even if the form is later cancelled.
                Program.database.GeneratedBorderlessGradientIcons16.Remove(gradientKey)
            End If
            If Program.database.GeneratedBorderedGradientIcons24.ContainsKey(gradientKey) Then
                Program.database.GeneratedBorderedGradientIcons24.Remove(gradientKey)
            End If

            ' The list is rebuilt to show the new icon and keeps this key selected if the filter
            ' still shows it.
            RefreshGradientList(gradientKey)

            Me.hasAnythingChanged = True
        End If
    End Sub
#End Region

#Region "General buttons"
    Private Sub WarningButton_Click(sender As Object, e As EventArgs) Handles WarningButton.Click
        Logger.DebugStartHandler("DatabaseGradientsForm.WarningButton_Click()", False)

        ' The form opens modeless at this form's position, owned by this form, and receives the
        ' current warnings list.
        Dim subForm As New DatabaseWarningsForm(warnings) With {.Location = Me.Location}
        subForm.Show(Me)

        Logger.DebugEndHandler("DatabaseGradientsForm.WarningButton_Click()", False)
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Logger.DebugStartHandler("DatabaseGradientsForm.ButtonCancel_Click()", False)
        ' Closes without setting closingOk, so FormClosing asks before discarding any changes.
        Me.Close()
        Logger.DebugEndHandler("DatabaseGradientsForm.ButtonCancel_Click()", False)
    End Sub

    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        Logger.DebugStartHandler($"DatabaseGradientsForm.ApplyButton_Click(hasAnythingChanged={hasAnythingChanged})", False)

        ' At most one child exists, so at most one of these two prompts appears. Answering Yes
        ' commits the child's edits through UpdateManualGradient, which sets hasAnythingChanged.
        If childGradientFormManual IsNot Nothing Then
            If childGradientFormManual.HasGradientBeenModified() Then
                If MessageBox.Show("The selected gradient modifications have not been applied. Do you want to apply them before closing?", "Apply gradient changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    UpdateManualGradient()
                End If
            End If
        End If

        If childGradientFormGenerated IsNot Nothing Then
            If childGradientFormGenerated.HasGradientBeenModified() Then
                If MessageBox.Show("The selected gradient modifications have not been applied. Do you want to apply them before closing?", "Apply gradient changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    UpdateManualGradient()
                End If
            End If
        End If

        ' Categories and gradients are written before RegenerateGradientIcons so the icons are
        ' built from the new gradients. The database is then saved and the main form
        ' reinitialized. Without changes, nothing is written.
        If hasAnythingChanged Then
            Program.database.OverwriteGradientCategories(Me.myGradientCategories)
            Program.database.OverwriteGradients(Me.myGradients)
            Program.database.RegenerateGradientIcons()
            Program.database.OverwriteMaskColors(Me.myMaskColors)

            ' A clone is handed over, not the working instance.
            CharacterHandler.SetCurrentCharacter(DirectCast(myCharacter.Clone(), RMXGEN_Character))

            DatabaseHandler.SaveDatabase(Program.database)

            MainFormManager.Reinitialize()
        End If

        ' Set just before Close so FormClosing skips the discard prompt.
        Me.closingOk = True
        Me.Close()

        Logger.DebugEndHandler($"DatabaseGradientsForm.ApplyButton_Click(hasAnythingChanged={hasAnythingChanged})", False)
    End Sub
#End Region

#Region "Gradient category"
    Private Sub CategoryListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoryListView.SelectedIndexChanged
        ' The trailing "Other" entry counts as no selection, so it cannot be renamed or removed
        ' through these controls.
        Dim selected As Boolean = CategoryListView.SelectedItems.Count > 0 AndAlso categoryKeyList(CategoryListView.SelectedIndices(0)) <> "Other"

        RenameCategoryButton.Enabled = selected
        RenameCateogryToolStripMenuItem.Enabled = selected
        RemoveCategoryButton.Enabled = selected And deletionAllowed
        RemoveCategoryToolStripMenuItem.Enabled = selected And deletionAllowed
    End Sub

    Private Sub CategoryListView_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles CategoryListView.AfterLabelEdit
        If e.Label IsNot Nothing AndAlso CategoryListView.SelectedItems.Count > 0 Then
            ' A Nothing label means the edit ended without a new text. A name that is already a
            ' key, including the current one, cancels the edit and shows a message.
            If Not myGradientCategories.ContainsKey(e.Label) Then
                ProcessRenameCategory(editedCategoryKey, e.Label)

                UpdateWarnings()
            Else
                e.CancelEdit = True
                MessageBox.Show(String.Format("Gradient category name {0} is already in use.", e.Label), "Cannot rename gradient category", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Private Sub RenameCategoryButton_Click(sender As Object, e As EventArgs) Handles RenameCategoryButton.Click
        If CategoryListView.SelectedItems.Count > 0 Then
            ' The key is captured now because AfterLabelEdit only receives the new text.
            editedCategoryKey = categoryKeyList(CategoryListView.SelectedIndices(0))
            CategoryListView.SelectedItems(0).BeginEdit()
        End If
    End Sub

    Private Sub RenameCateogryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameCateogryToolStripMenuItem.Click
        If CategoryListView.SelectedItems.Count > 0 Then
            editedCategoryKey = categoryKeyList(CategoryListView.SelectedIndices(0))
            CategoryListView.SelectedItems(0).BeginEdit()
        End If
    End Sub

    Private Sub CategoryListView_DoubleClick(sender As Object, e As EventArgs) Handles CategoryListView.DoubleClick
        ' The double-click path checks "Other" itself, since it is not gated by the rename
        ' button's enabled state.
        If CategoryListView.SelectedItems.Count > 0 AndAlso categoryKeyList(CategoryListView.SelectedIndices(0)) <> "Other" Then
            editedCategoryKey = categoryKeyList(CategoryListView.SelectedIndices(0))
            CategoryListView.SelectedItems(0).BeginEdit()
        End If
    End Sub

    Private Sub ProcessRenameCategory(categoryKey As String, newValue As String)
        ' The old key is replaced by the new name, used as both key and display value.
        myGradientCategories.Remove(categoryKey)
        myGradientCategories.Add(newValue, newValue)
        ' The entry is replaced in place so categoryKeyList keeps matching the rows, whose label
        ' the edit has already changed.
        categoryKeyList(categoryKeyList.IndexOf(categoryKey)) = newValue

        For Each gradient As RMXGEN_Gradient In myGradients.Values
            If gradient.Category = categoryKey Then
                gradient.Category = newValue
            End If
        Next

        ' Each mask color that lists the old category gets the new name at the same position.
        For Each maskColor As RMXGEN_MaskColor In myMaskColors.Values
            If maskColor.Categories.Contains(categoryKey) Then
                maskColor.Categories(maskColor.Categories.IndexOf(categoryKey)) = newValue
            End If
        Next

        Me.hasAnythingChanged = True

        ' The old key no longer exists, so if it was the active filter, the filter falls back to
        ' "All" and the list shows every gradient.
        RefreshGradientFilterComboBox()
        RefreshGradientList()
    End Sub

    Private Sub RemoveCategoryButton_Click(sender As Object, e As EventArgs) Handles RemoveCategoryButton.Click
        RemoveCategory()
    End Sub

    Private Sub RemoveCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveCategoryToolStripMenuItem.Click
        RemoveCategory()
    End Sub

    Private Sub RemoveCategory()
        If CategoryListView.SelectedItems.Count > 0 Then
            ' The confirmation is asked only when RemovalConfirmationCheckBox is checked.
            ' Unchecked, removal is immediate.
            If Not RemovalConfirmationCheckBox.Checked OrElse MessageBox.Show("Are you sure you want to delete this gradient category? All associated gradients will be moved to the 'Other' category. Mask colors will also lose this category and will be assigned to 'Other' if they have no categories left.", "Confirm gradient category deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ProcessRemoveCategory(categoryKeyList(CategoryListView.SelectedIndices(0)))
                ' The selected index is still valid here because the row is removed only on the
                ' next line.
                categoryKeyList.RemoveAt(CategoryListView.SelectedIndices(0))

                CategoryListView.Items.Remove(CategoryListView.SelectedItems(0))

                editedCategoryKey = Nothing

                UpdateWarnings()
            End If
        End If
    End Sub

    Private Sub ProcessRemoveCategory(categoryKey As String)
        myGradientCategories.Remove(categoryKey)

        ' Gradients of the removed category move to "Other", which RefreshCategoryList keeps in
        ' the dictionary.
        For Each gradient As RMXGEN_Gradient In myGradients.Values
            If gradient.Category = categoryKey Then
                gradient.Category = "Other"
            End If
        Next

        For Each maskColor As RMXGEN_MaskColor In myMaskColors.Values
            If maskColor.Categories.Contains(categoryKey) Then
                maskColor.Categories.Remove(categoryKey)
            End If
            ' Runs for every mask color. One left with no categories, including one that had none
            ' before, gets "Other". Example: [Hair] with Hair removed becomes [Other].
            If maskColor.Categories.Count = 0 Then
                maskColor.Categories.Add("Other")
            End If
        Next

        Me.hasAnythingChanged = True

        UpdateWarnings()
        RefreshGradientFilterComboBox()
        RefreshGradientList()
    End Sub

    Private Sub NewCategoryButton_Click(sender As Object, e As EventArgs) Handles NewCategoryButton.Click
        NewCategory()
    End Sub

    Private Sub NewCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewCategoryToolStripMenuItem.Click
        NewCategory()
    End Sub

    Private Function GetAvailableCategoryKey() As String
        ' Returns the first unused "NewCategoryN" counting from 1. Example: with only NewCategory2
        ' present it returns NewCategory1, and with 1 and 2 present it returns NewCategory3.
        Dim baseString As String = "NewCategory"
        Dim index As Integer = 1

        While myGradientCategories.ContainsKey($"{baseString}{index}")
            index += 1
        End While

        baseString = $"{baseString}{index}"

        Return baseString
    End Function

    Private Sub NewCategory()
        Dim myCount As Integer = Me.categoryKeyList.Count
        Dim newCategoryKey As String = GetAvailableCategoryKey()

        ' Inserted just before the last entry, which is always "Other". Example: [Hair, Skin,
        ' Other] has count 3, so the new key goes to index 2. It stays unsorted until the next
        ' RefreshCategoryList.
        Me.categoryKeyList.Insert(myCount - 1, newCategoryKey)

        myGradientCategories.Add(newCategoryKey, newCategoryKey)

        CategoryListView.Items.Insert(myCount - 1, newCategoryKey)
        CategoryListView.Items(myCount - 1).Selected = True
        editedCategoryKey = newCategoryKey
        ' The rename starts at once, and AfterLabelEdit renames from editedCategoryKey, which was
        ' set just above.
        CategoryListView.Items(myCount - 1).BeginEdit()

        Me.hasAnythingChanged = True

        RefreshGradientFilterComboBox()
    End Sub
#End Region

#Region "Gradient list functions"
    Private Sub MoveGradientUpButton_Click(sender As Object, e As EventArgs) Handles MoveGradientUpButton.Click
        MoveGradientUp()
    End Sub
    Private Sub MoveGradientDownButton_Click(sender As Object, e As EventArgs) Handles MoveGradientDownButton.Click
        MoveGradientDown()
    End Sub

    Private Sub MoveGradientUp()
        If GradientListView.SelectedItems.Count > 0 Then
            Dim index As Integer = GradientListView.SelectedIndices(0)

            ' The Up button is disabled on the first row, so this button never asks for index -1.
            ProcessMoveGradient(index, index - 1)
        End If
    End Sub

    Private Sub MoveGradientDown()
        If GradientListView.SelectedItems.Count > 0 Then
            Dim index As Integer = GradientListView.SelectedIndices(0)

            ProcessMoveGradient(index, index + 1)
        End If
    End Sub

    Private Sub GradientListView_DragEnter(sender As Object, e As DragEventArgs) Handles GradientListView.DragEnter
        ' Only a dragged ListViewItem is accepted, so outside data such as files shows the no-drop
        ' cursor.
        If e.Data.GetDataPresent(GetType(ListViewItem)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub GradientListView_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles GradientListView.ItemDrag
        ' The dragged item itself becomes the drag data, and DragDrop reads it back.
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub GradientListView_DragOver(sender As Object, e As DragEventArgs) Handles GradientListView.DragOver
        e.Effect = DragDropEffects.Move

        Dim mylbox As ListView = CType(sender, ListView)
        ' Drag coordinates are in screen space and are converted before hit testing.
        Dim p As Point = mylbox.PointToClient(New Point(e.X, e.Y))
        Dim itm As ListViewItem = mylbox.GetItemAt(p.X, p.Y)

        If itm Is Nothing Then
            Exit Sub
        End If

        ' Scrolls the row under the cursor into view, so dragging near an edge scrolls the list.
        itm.EnsureVisible()
    End Sub

    Private Sub GradientListView_DragDrop(sender As Object, e As DragEventArgs) Handles GradientListView.DragDrop
        Dim mylbox As ListView = CType(sender, ListView)
        Dim p As Point = mylbox.PointToClient(New Point(e.X, e.Y))
        Dim targetItem As ListViewItem = mylbox.GetItemAt(p.X, p.Y)
        Dim sourceItem As ListViewItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)

        ' A drop on empty space or on the dragged row itself does nothing. Otherwise the source
        ' takes the target's index.
        If targetItem IsNot Nothing AndAlso sourceItem IsNot targetItem Then
            ProcessMoveGradient(GradientListView.Items.IndexOf(sourceItem), targetItem.Index)
        End If
    End Sub

    Private Sub ProcessMoveGradient(currentIndex As Integer, nextIndex As Integer)
        ' Suppresses option and preview refreshes while the same gradient is removed, reinserted
        ' and reselected.
        disableGradientRefresh = True

        Dim key As String = gradientKeyList(currentIndex)
        ' The same ListViewItem object is moved, so its image key and category sub-item come
        ' along.
        Dim itm As ListViewItem = GradientListView.Items(currentIndex)

        GradientListView.BeginUpdate()
        GradientListView.Items.RemoveAt(currentIndex)
        GradientListView.Items.Insert(nextIndex, itm)
        GradientListView.Items(nextIndex).Selected = True
        GradientListView.EnsureVisible(nextIndex)

        GradientListView.EndUpdate()

        Dim selectedCategory As String = SelectedGradientCategoryFilter()

        Dim allKeys As List(Of String) = myGradients.Keys.ToList

        ' Both positions are looked up in the full key order before gradientKeyList changes.
        ' Example: the full order is A,B,C and the filter shows A,C. Moving C up gives indices 2
        ' and 0, so the full order becomes C,A,B.
        Dim currentAllIndex As Integer = currentIndex
        Dim nextAllIndex As Integer = nextIndex

        For t As Integer = 0 To allKeys.Count - 1
            If allKeys(t) = gradientKeyList(currentIndex) Then
                currentAllIndex = t
            ElseIf allKeys(t) = gradientKeyList(nextIndex) Then
                nextAllIndex = t
            End If
        Next

        ' The visible key list is reordered exactly like the rows above, keeping indices matched.
        gradientKeyList.RemoveAt(currentIndex)
        gradientKeyList.Insert(nextIndex, key)

        allKeys.RemoveAt(currentAllIndex)
        allKeys.Insert(nextAllIndex, key)

        Dim gradientsCP As New Dictionary(Of String, RMXGEN_Gradient)

        For Each t As KeyValuePair(Of String, RMXGEN_Gradient) In myGradients
            gradientsCP.Add(t.Key, DirectCast(t.Value.Clone(), RMXGEN_Gradient))
        Next

        myGradients = New Dictionary(Of String, RMXGEN_Gradient)

        ' The dictionary is rebuilt in the new key order because a Dictionary cannot be reordered
        ' in place.
        For t As Integer = 0 To allKeys.Count - 1
            myGradients.Add(allKeys(t), DirectCast(gradientsCP(allKeys(t)).Clone(), RMXGEN_Gradient))
        Next

        disableGradientRefresh = False
        Me.hasAnythingChanged = True
    End Sub

#End Region

#Region "Gradient buttons"
    Private Sub NewGradientButton_Click(sender As Object, e As EventArgs) Handles NewGradientButton.Click
        NewGradient()
    End Sub

    Private Sub NewGradientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewGradientToolStripMenuItem.Click
        NewGradient()
    End Sub

    Private Function GetAvailableGradientKey(filter As String) As String
        ' Without a filter the base is "New color", otherwise "New <filter> color", followed by
        ' the first free number. Example: with filter Hair and "New Hair color 1" taken, it
        ' returns "New Hair color 2".
        Dim baseString As String = If(filter Is Nothing, "New color", $"New {filter} color")
        Dim index As Integer = 1

        While myGradients.ContainsKey($"{baseString} {index}")
            index += 1
        End While

        baseString = $"{baseString} {index}"

        Return baseString
        End Function

    Private Sub NewGradient()
        Dim selectedCategory As String = SelectedGradientCategoryFilter()
        Dim myGradientKey As String = GetAvailableGradientKey(selectedCategory)

        Dim d As New ColorDialog With {.AllowFullOpen = True, .Color = Color.Black, .FullOpen = True}
        If d.ShowDialog = DialogResult.OK Then
            ' The generated gradient starts from three stops: white at 0, the picked color at 127
            ' and black at 255. Its category is the active filter, or "Other" when "All" is shown.
            ' Cancelling the dialog adds nothing.
            Dim newGradient As New RMXGEN_Gradient With {
                .Name = myGradientKey,
                .Type = RMXGEN_Gradient.RMXGEN_GradientType.Generated,
                .Data = New Dictionary(Of Byte, RMXGEN_Color) From {
                    {0, New RMXGEN_Color(Color.White)},
                    {127, New RMXGEN_Color(d.Color)},
                    {255, New RMXGEN_Color(Color.Black)}
                },
                .Category = If(selectedCategory Is Nothing, "Other", selectedCategory)
            }

            ' The new gradient's category matches the filter, so the row appended to the visible
            ' list belongs there.
            AddGradient(myGradientKey, newGradient)
        End If
    End Sub

    Private Sub AddGradient(newKey As String, newGradient As RMXGEN_Gradient)
        'We get the full list of gradients

        Dim allKeys As List(Of String) = myGradients.Keys.ToList

        'Now, really crazy move here...
        '... We add the gradient key at the end of the visible part of the list.
        '... Then we create a new temporary gradient color dictionary from existing ones, and insert the new gradient where needed
        '... Finally, we clean the original list and insert in it the temporary gradient color dictionary.
        'The reason is that the gradient color dictionary is *not sortable*, unlike the list. (keys must be unique, for a start)
        Dim previousKeyIndex As Integer = If(gradientKeyList.Count > 0, allKeys.IndexOf(gradientKeyList.Last), -1)
        ' previousKeyIndex is the full-list position of the last visible key, or -1 when no row is
        ' visible. Example: the full order is A,B,C and rows A,B are visible, so the index is 1
        ' and the result is A,B,New,C. The key is appended because the row is added at the end.
        gradientKeyList.Add(newKey)

        Dim tempGradients As New Dictionary(Of String, RMXGEN_Gradient)

        For t As Integer = 0 To allKeys.Count - 1
            Dim currentKey As String = allKeys(t)
            ' Existing gradients are cloned into the new dictionary, while the new gradient is
            ' inserted as given, right after the last visible key.
            tempGradients.Add(currentKey, DirectCast(myGradients(currentKey).Clone(), RMXGEN_Gradient))
            If t = previousKeyIndex Then
                tempGradients.Add(newKey, newGradient)
            End If
        Next

        ' No visible gradient to follow: the new gradient goes at the end
        If Not tempGradients.ContainsKey(newKey) Then
            ' No visible key was matched, so the new gradient goes to the end of the full order.
            tempGradients.Add(newKey, newGradient)
        End If

        myGradients = New Dictionary(Of String, RMXGEN_Gradient)

        For Each t As KeyValuePair(Of String, RMXGEN_Gradient) In tempGradients
            myGradients.Add(t.Key, t.Value)
        Next

        ' The icon is rendered directly because no cached entry exists for a new key.
        GradientImageList.Images.Add(newKey, myGradients(newKey).Icon(16, False))

        GradientListView.BeginUpdate()

        Dim itm As ListViewItem = GradientListView.Items.Add(newKey, newKey)
        itm.SubItems.Add(myGradients(newKey).Category)

        GradientListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        GradientListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)

        GradientListView.Columns(1).Width = Math.Max(60, GradientListView.Columns(1).Width)

        GradientListView.EndUpdate()

        GradientListView.EnsureVisible(GradientListView.Items.Count - 1)
        GradientListView.Items(GradientListView.Items.Count - 1).Selected = True
        ' Opens the name editor on the new row, so the user can replace the generated name at
        ' once. Leave commits it.
        ShowEditGradientKey(itm.SubItems(0))
        Me.hasAnythingChanged = True
    End Sub

    Private Sub RenameGradientButton_Click(sender As Object, e As EventArgs) Handles RenameGradientButton.Click
        If GradientListView.SelectedItems.Count > 0 Then
            ShowEditGradientKey(GradientListView.SelectedItems(0).SubItems(0))
        End If
    End Sub

    Private Sub RenameGradientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameGradientToolStripMenuItem.Click
        If GradientListView.SelectedItems.Count > 0 Then
            ShowEditGradientKey(GradientListView.SelectedItems(0).SubItems(0))
        End If
    End Sub

    Private Sub EditGradientCategoryButton_Click(sender As Object, e As EventArgs) Handles EditGradientCategoryButton.Click
        If GradientListView.SelectedItems.Count > 0 Then
            ShowEditGradientCategory(GradientListView.SelectedItems(0).SubItems(1))
        End If
    End Sub

    Private Sub EditGradientCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditGradientCategoryToolStripMenuItem.Click
        If GradientListView.SelectedItems.Count > 0 Then
            ShowEditGradientCategory(GradientListView.SelectedItems(0).SubItems(1))
        End If
    End Sub

    Private Sub DuplicateGradientButton_Click(sender As Object, e As EventArgs) Handles DuplicateGradientButton.Click
        DuplicateGradient()
    End Sub

    Private Sub DuplicateGradientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DuplicateGradientToolStripMenuItem.Click
        DuplicateGradient()
    End Sub

    Private Sub DuplicateGradient()
        If GradientListView.SelectedItems.Count > 0 Then
            ' The row index is mapped to a key through gradientKeyList, since rows follow the
            ' filter.
            Dim gradientToDuplicate As RMXGEN_Gradient = myGradients(Me.gradientKeyList(GradientListView.SelectedIndices(0)))

            Dim myGradientKey As String = GetAvailableGradientKey(gradientToDuplicate.Category)
            Dim newGradient As RMXGEN_Gradient = DirectCast(gradientToDuplicate.Clone(), RMXGEN_Gradient)
            newGradient.Name = myGradientKey

            AddGradient(myGradientKey, newGradient)
        End If
    End Sub

    Private Sub ProcessEditGradientCategory()
        If GradientListView.SelectedItems.Count > 0 Then
            Dim selectedGradientKey As String = gradientKeyList(GradientListView.SelectedIndices(0))
            ' The picked item is a category display value and is stored as the gradient's
            ' Category. UpdateWarnings compares that field against the display values.
            Dim selectedGradientCategory As String = EditGradientLabelComboBox.SelectedItem.ToString()

            ' Picking the same category changes nothing and does not set hasAnythingChanged.
            If selectedGradientCategory <> myGradients(selectedGradientKey).Category Then
                GradientListView.Items(GradientListView.SelectedIndices(0)).SubItems(1).Text = selectedGradientCategory
                myGradients(selectedGradientKey).Category = selectedGradientCategory
                hasAnythingChanged = True
                Dim currentCategory As String = SelectedGradientCategoryFilter()
                ' With a specific filter active, the filter switches to the new category so the
                ' gradient stays visible. Setting SelectedItem rebuilds the list through the
                ' filter handler, then the rebuild below reselects the edited gradient.
                If (currentCategory IsNot Nothing) AndAlso (selectedGradientCategory <> currentCategory) Then
                    FilterGradientsComboBox.SelectedItem = selectedGradientCategory
                    RefreshGradientList(selectedGradientKey)
                End If
                UpdateWarnings()
            End If
        End If
    End Sub

    Private Sub EditGradientKey()
        If GradientListView.SelectedItems.Count > 0 Then
            ' The current key comes from the selected row, and the new key from the textbox text
            ' that Escape may have reset.
            Dim oldvalue As String = gradientKeyList(GradientListView.SelectedIndices(0))
            Dim newvalue As String = EditGradientLabelTextBox.Text

            If oldvalue <> newvalue Then
                ' A name that is already in use is refused with a message. The row keeps its old
                ' name.
                If Not myGradients.ContainsKey(newvalue) Then
                    ProcessEditGradientKey()
                    UpdateWarnings()
                Else
                    MessageBox.Show(String.Format("Gradient name {0} is already in use.", newvalue), "Cannot rename gradient", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
    End Sub

    Private Sub ProcessEditGradientKey()
        If GradientListView.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim oldValue As String = gradientKeyList(GradientListView.SelectedIndices(0))
        Dim newValue As String = EditGradientLabelTextBox.Text
        Dim gradientsCP As New Dictionary(Of String, RMXGEN_Gradient)

        For Each t As KeyValuePair(Of String, RMXGEN_Gradient) In myGradients
            If t.Key = oldValue Then
                ' Name is set on the existing instance before cloning, so both the old object and
                ' the stored copy carry the new name.
                t.Value.Name = newValue
                gradientsCP.Add(newValue, DirectCast(t.Value.Clone(), RMXGEN_Gradient))
            Else
                gradientsCP.Add(t.Key, DirectCast(t.Value.Clone(), RMXGEN_Gradient))
            End If
        Next

        myGradients = New Dictionary(Of String, RMXGEN_Gradient)

        For Each t As KeyValuePair(Of String, RMXGEN_Gradient) In gradientsCP
            myGradients.Add(t.Key, DirectCast(t.Value.Clone(), RMXGEN_Gradient))
        Next

        ' The row text and gradientKeyList are updated in place rather than through a list
        ' rebuild, so the selection and the scroll position are kept.
        GradientListView.Items(GradientListView.SelectedIndices(0)).SubItems(0).Text = newValue
        gradientKeyList(gradientKeyList.IndexOf(oldValue)) = newValue

        ' ToList takes a snapshot, so values can be reassigned while iterating. Every character
        ' reference to the old key, global or per element, points to the new key afterwards.
        For Each t As KeyValuePair(Of String, String) In myCharacter.PropagatedMaskColors.ToList
            If t.Value = oldValue Then
                myCharacter.PropagatedMaskColors(t.Key) = newValue
            End If
        Next

        For Each t As RMXGEN_CharacterElement In myCharacter.Elements
            ' The same rewrite is done for each element's own MaskColors.
            For Each t2 As KeyValuePair(Of String, String) In t.MaskColors.ToList
                If t2.Value = oldValue Then
                    t.MaskColors(t2.Key) = newValue
                End If
            Next
        Next

        Me.hasAnythingChanged = True
    End Sub

    Private Sub RemoveGradientButton_Click(sender As Object, e As EventArgs) Handles RemoveGradientButton.Click
        RemoveGradient()
    End Sub

    Private Sub RemoveGradientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveGradientToolStripMenuItem.Click
        RemoveGradient()
    End Sub

    Private Sub RemoveGradient()
        If GradientListView.SelectedItems.Count > 0 Then
            ' The confirmation is asked only when RemovalConfirmationCheckBox is checked, as for
            ' category removal.
            If Not RemovalConfirmationCheckBox.Checked OrElse MessageBox.Show("Are you sure you want to delete this gradient?", "Confirm gradient category deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ProcessRemoveGradient(gradientKeyList(GradientListView.SelectedIndices(0)))

                UpdateWarnings()
            End If
        End If
    End Sub

    Private Sub ProcessRemoveGradient(gradientKey As String)
        ' After the removal the list is rebuilt, and with no selectedKey given it selects the
        ' first visible row.
        myGradients.Remove(gradientKey)

        Me.hasAnythingChanged = True

        UpdateWarnings()
        RefreshGradientList()
    End Sub
#End Region

#Region "Gradient export & import"
    Private Sub ExportGradientsButton_Click(sender As Object, e As EventArgs) Handles ExportGradientsButton.Click
        ' The export form receives the working copy, so it sees edits not yet applied.
        Dim subForm As New DatabaseGradientExportForm(myGradients)

        subForm.ShowDialog(Parent)
    End Sub

    Private Sub ImportGradientsButton_Click(sender As Object, e As EventArgs) Handles ImportGradientsButton.Click
        Dim d As New OpenFileDialog With {
                .CheckFileExists = True
            }

        d.CheckPathExists = True
        d.Multiselect = False
        d.Title = "Select a gradient file"
        d.Filter = "Gradient files (*.png, *.rxgg3, *.rxgg2)|*.png;*.rxgg3;*.rxgg2|Gradients PNG files (*.png)|*.png|RPG Maker Extended Generator Gradient file v3 (*.rxgg3)|*.rxgg3|RPG Maker Extended Generator Gradient file v2 (*.rxgg2)|*.rxgg2"

        If d.ShowDialog = DialogResult.OK Then
            ' The extension is lowercased so ".PNG" and ".png" are treated the same. Other
            ' extensions can be reached only by typing a name past the dialog's filter.
            Select Case IO.Path.GetExtension(d.FileName).ToLowerInvariant()
                Case ".png" : ImportGradientsPNG(d.FileName)
                Case ".rxgg3" : ImportGradientsRXGG3(d.FileName)
                Case ".rxgg2" : ImportGradientsRXGG2(d.FileName)
                Case Else
                    MessageBox.Show("Please import a gradient file. It should be a PNG file or an RXGG2 file.", "Wrong gradient file format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select
        End If
    End Sub

    Private Sub ImportGradientsPNG(filePath As String)
        Try
            Dim sizeOk As Boolean
            Using tempFile As New Bitmap(filePath)
                ' Using disposes the bitmap before the loader opens the file again. The picture
                ' must be exactly 256 pixels wide with a height divisible by 4. Example: 256×40
                ' passes, while 256×42 or 255×40 fails.
                sizeOk = tempFile.Height Mod 4 = 0 And tempFile.Width = 256
            End Using

            If sizeOk Then
                Dim myNewGradient As List(Of RMXGEN_Gradient) = GradientHandler.LoadGradientFile(filePath)

                ' The file name without extension is passed as the import name, while the RXGG
                ' imports pass an empty name. hasAnythingChanged is set after the dialog closes,
                ' whatever the user did there.
                Dim importForm As New DatabaseGradientImportForm(IO.Path.GetFileNameWithoutExtension(filePath), myGradients, myNewGradient)

                importForm.ShowDialog(Parent)

                Me.hasAnythingChanged = True

                UpdateWarnings()
                RefreshGradientList()
            Else
                MessageBox.Show("Please import a gradient file picture. It should be a 256 pixels wide picture, with 4-pixels high gradients.", "Wrong picture format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            ' Any failure while reading or importing gets the same generic message.
            MessageBox.Show("The selected file is not a gradient picture file.", "Wrong file format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub ImportGradientsRXGG3(filePath As String)
        Try
            Dim myNewGradient As List(Of RMXGEN_Gradient) = GradientHandler.LoadRXGG3File(filePath)
            ' Read errors show the exception's own message instead of a generic one.
            Dim importForm As New DatabaseGradientImportForm("", myGradients, myNewGradient)

            importForm.ShowDialog(Parent)

            Me.hasAnythingChanged = True

            UpdateWarnings()
            RefreshGradientList()
        Catch ex As Exception
            MessageBox.Show($"Error while reading RXGG3 file : {ex.Message}", "Wrong file format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub ImportGradientsRXGG2(filePath As String)
        Try
            ' Same flow as the RXGG3 import, through the RXGG2 loader.
            Dim myNewGradient As List(Of RMXGEN_Gradient) = GradientHandler.LoadRXGG2File(filePath)
            Dim importForm As New DatabaseGradientImportForm("", myGradients, myNewGradient)

            importForm.ShowDialog(Parent)

            Me.hasAnythingChanged = True

            UpdateWarnings()
            RefreshGradientList()
        Catch ex As Exception
            MessageBox.Show($"Error while reading RXGG2 file : {ex.Message}", "Wrong file format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region
End Class
