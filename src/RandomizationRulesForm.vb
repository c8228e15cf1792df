' Lets the user edit the randomizer rules (a per-part probability and category, plus an optional
' character set that locks parts) on a private clone of the database randomizer, and writes that
' clone back only through Apply. Every edit goes through myRandomizer and then redraws the
' affected row or the whole list. The list views, list box and combo box take their row order from
' database data and map row positions back to keys through parallel key lists. Each control's Tag
' doubles as a guard: while it holds "refresh" the selection handlers skip the events that a
' rebuild fires, and for the in-place editors it carries the cell being edited. List selection
' changes are deferred to a timer tick, so a burst of events is handled once.
Imports System.IO
Public Class RandomizationRulesForm
    ''' <summary>
    ''' Set by every edit that alters myRandomizer and by loading rules or a set; Apply writes to
    ''' the database only when it is True, and closing without Apply asks for confirmation only when
    ''' it is True.
    ''' </summary>
    Private hasAnythingChanged As Boolean = False
    ''' <summary>
    ''' Raised by Apply just before Close so FormClosing skips the discard prompt; FormClosing
    ''' clears it again, so it covers a single close attempt.
    ''' </summary>
    Private closingOk As Boolean = False
    ''' <summary>
    ''' Working copy of the database randomizer; all edits land here, and it is handed to
    ''' database.OverwriteRandomizer only when Apply runs.
    ''' </summary>
    Private myRandomizer As RMXGEN_Randomizer

    ''' <summary>
    ''' Category keys in the order of database.Categories; entry i matches item i+1 in both category
    ''' controls, because item 0 is the default entry.
    ''' </summary>
    Private categoryKeyList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Part keys in the order of database.Parts.Order, kept parallel to PartsListView items so a
    ''' selected row index can be turned back into a part key.
    ''' </summary>
    Private partKeyList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Part keys of the rows in SetPartsListView, in the same order, so ItemCheck can map e.Index
    ''' to a part.
    ''' </summary>
    Private setPartKeyList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Minimum widths for the part, probability and category columns, applied after auto-sizing to
    ''' content so short or empty columns stay usable.
    ''' </summary>
    Private minimumPartColumnSizes As List(Of Integer) = New List(Of Integer) From {35, 70, 70}

    ''' <summary>
    ''' Stored in PartEditTextBox.Tag during an in-place edit: it holds the sub-item to rewrite and
    ''' the edit kind, and the Leave handler only commits kind "proba".
    ''' </summary>
    Private Structure EditedItem
        Public editType As String
        Public item As ListViewItem.ListViewSubItem
    End Structure

    ''' <summary>
    ''' Shown in place of an empty category string, which is how PartCategories stores "no
    ''' category"; it is always item 0 of both category controls.
    ''' </summary>
    Private Const defaultCategoryString As String = "-- Default --"
    ''' <summary>
    ''' Clears both flags, clones the rules and then builds the UI from the clone; SetupUI reads
    ''' myRandomizer, so the clone must exist first.
    ''' </summary>
    Private Sub RandomizationRulesForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Logger.DebugStartHandler("RandomizationRulesForm.RandomizationRulesForm_Load()", True)
        ColorScheme.ApplyFormColorScheme(Me, chosenColorScheme)
        hasAnythingChanged = False
        closingOk = False
        InitiateClones()
        SetupUI()
        Logger.DebugEndHandler("RandomizationRulesForm.RandomizationRulesForm_Load()", True)
    End Sub

    ''' <summary>
    ''' Closing after Apply, or closing with no change, goes straight through; otherwise answering
    ''' No to the prompt cancels the close and keeps the edits.
    ''' </summary>
    Private Sub RandomizationRulesForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Logger.DebugStartHandler($"RandomizationRulesForm.RandomizationRulesForm_FormClosing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)
        If (Not (closingOk)) AndAlso hasAnythingChanged Then
            If MessageBox.Show("Are you sure you want to cancel any change you've made?", "Cancel all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                e.Cancel = True
            End If
        End If
        Logger.DebugEndHandler($"RandomizationRulesForm.RandomizationRulesForm_FormClosing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)
        ' Cleared after every attempt, so a later close that does not come from Apply prompts
        ' again.
        closingOk = False
    End Sub

    ''' <summary>
    ''' Works on a copy so that Cancel leaves the database untouched; FixAnomalies runs on the copy
    ''' so the UI starts from a corrected state, and its returned list is not used here.
    ''' </summary>
    Private Sub InitiateClones()
        Logger.DebugStart("RandomizationRulesForm.InitiateClones()")
        myRandomizer = database.CloneRandomizer()
        myRandomizer.FixAnomalies()
        Logger.DebugEnd("RandomizationRulesForm.InitiateClones()")
    End Sub

    ''' <summary>
    ''' Builds the part rows first, because SelectPartCategory and UpdatePartActions read the
    ''' selection. LoadSetFile then re-reads the set file without replacing the locked parts and
    ''' rebuilds the part list again with the set locks shown.
    ''' </summary>
    Private Sub SetupUI()
        Logger.DebugStart("RandomizationRulesForm.SetupUI()")
        RefreshPartList()
        RefreshCategoryList()
        SelectPartCategory()
        LoadSetFile(True)
        UpdatePartActions()
        Logger.DebugEnd("RandomizationRulesForm.SetupUI()")
    End Sub

    ''' <summary>
    ''' Rebuilds the category combo box and list box with identical item order, so one index means
    ''' the same category in both.
    ''' </summary>
    Private Sub RefreshCategoryList()
        Logger.DebugStart("RandomizationRulesForm.RefreshCategoryList()")
        ' Marks both controls as refreshing while their items are cleared and refilled; the list
        ' box handler skips its commit while its Tag is set.
        PartEditComboBox.Tag = "refresh"
        CategoryListBox.Tag = "refresh"
        PartEditComboBox.BeginUpdate()
        CategoryListBox.BeginUpdate()
        PartEditComboBox.Items.Clear()
        CategoryListBox.Items.Clear()
        categoryKeyList = New List(Of String)

        ' Default entry first, so combo or list index n > 0 maps to categoryKeyList(n - 1), and
        ' index 0 means an empty category.
        PartEditComboBox.Items.Add(defaultCategoryString)
        CategoryListBox.Items.Add(defaultCategoryString)
        For Each kvp As KeyValuePair(Of String, RMXGEN_Category) In database.Categories
            categoryKeyList.Add(kvp.Key)
            PartEditComboBox.Items.Add(kvp.Value.Name)
            CategoryListBox.Items.Add(kvp.Value.Name)
        Next

        PartEditComboBox.EndUpdate()
        CategoryListBox.EndUpdate()
        PartEditComboBox.Tag = Nothing
        CategoryListBox.Tag = Nothing
        Logger.DebugEnd("RandomizationRulesForm.RefreshCategoryList()")

    End Sub


    ''' <summary>
    ''' Rebuilds every part row from database.Parts.Order. Each row shows the part name, then its
    ''' probability and category, or "&lt;Locked&gt;" placeholders in gray when the character set
    ''' owns the part.
    ''' </summary>
    Private Sub RefreshPartList()
        Logger.DebugStart("RandomizationRulesForm.RefreshPartList()")

        ' Remembered by position, not by key: after the rebuild, the row at the same index is
        ' selected again, or the first row if that index no longer exists.
        Dim previousSelect As Integer = SelectedPartIndex()
        ' Suppresses the deferred selection handling while rows are cleared and re-selected;
        ' callers run UpdatePartActions and SelectPartCategory themselves afterwards.
        PartsListView.Tag = "refresh"
        PartsListView.BeginUpdate()

        PartsListView.Items.Clear()
        partKeyList = New List(Of String)
        For Each partKey As String In database.Parts.Order
            partKeyList.Add(partKey)
            Dim newListItem As ListViewItem = PartsListView.Items.Add(database.Parts.Details(partKey))
            ' A part in the character set cannot be edited here, so its probability and category
            ' are hidden behind placeholders.
            If myRandomizer.CharacterSetParts.Contains(partKey) Then
                newListItem.SubItems.Add("<Locked>")
                newListItem.SubItems.Add("<Locked by set>")
                newListItem.ForeColor = SystemColors.GrayText
            Else
                newListItem.SubItems.Add($"{myRandomizer.PartProbabilities(partKey)} %")
                ' An empty category string is the stored form of the default category.
                If myRandomizer.PartCategories(partKey) = "" Then
                    newListItem.SubItems.Add(defaultCategoryString)
                Else
                    newListItem.SubItems.Add($"{myRandomizer.PartCategories(partKey)}")
                End If
                newListItem.ForeColor = SystemColors.ControlText
            End If

        Next
        ' Sizes columns 0 to 2 to their content, then widens any column below its minimum; for
        ' example, a probability column auto-sized to 40 is set to 70.
        For col As Integer = 0 To 2
            PartsListView.AutoResizeColumn(col, ColumnHeaderAutoResizeStyle.ColumnContent)
            If PartsListView.Columns(col).Width < minimumPartColumnSizes(col) Then PartsListView.Columns(col).Width = minimumPartColumnSizes(col)
        Next
        PartsListView.EndUpdate()
        ' Restores the earlier selection only if that index is still in range; with an empty list,
        ' nothing is selected.
        If (previousSelect > -1) AndAlso (PartsListView.Items.Count > previousSelect) Then
            PartsListView.Items(previousSelect).Selected = True
        ElseIf PartsListView.Items.Count > 0 Then
            PartsListView.Items(0).Selected = True
        End If
        PartsListView.Tag = Nothing
        Logger.DebugEnd("RandomizationRulesForm.RefreshPartList()")
    End Sub

    ''' <summary>
    ''' Runs the deferred handling for the list view stored in the timer's Tag, then clears the Tag
    ''' and stops, so one handling happens per burst of selection events.
    ''' </summary>
    Private Sub ListViewTimer_Tick(sender As Object, e As EventArgs) Handles ListViewTimer.Tick
        If ListViewTimer.Tag IsNot Nothing Then
            Select Case DirectCast(ListViewTimer.Tag, ListView).Name

                Case "PartsListView"
                    PartsListView_RealSelectedIndexChanged()
            End Select
            ListViewTimer.Tag = Nothing
            ListViewTimer.Stop()
        End If

    End Sub
    ''' <summary>
    ''' The effective selection-change logic: it re-enables or disables the actions for the newly
    ''' selected part and syncs the category controls to it.
    ''' </summary>
    Private Sub PartsListView_RealSelectedIndexChanged()
        Logger.DebugStartHandler("RandomizationRulesForm.PartsListView_RealSelectedIndexChanged()", PartsListView.Tag IsNot Nothing)
        UpdatePartActions()
        SelectPartCategory()
        Logger.DebugEndHandler("RandomizationRulesForm.PartsListView_RealSelectedIndexChanged()", PartsListView.Tag IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Selection events fire one after another as a row is deselected and another selected; only
    ''' the first starts the timer, and events during a refresh are ignored.
    ''' </summary>
    Private Sub PartsListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PartsListView.SelectedIndexChanged
        If PartsListView.Tag Is Nothing Then
            If ListViewTimer.Tag Is Nothing Then
                ListViewTimer.Tag = PartsListView
                ListViewTimer.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double-click on the probability sub-item (index 1) or the category sub-item (index 2)
    ''' opens the matching in-place editor; the name column and locked parts do nothing.
    ''' </summary>
    Private Sub PartsListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PartsListView.MouseDoubleClick
        Dim myHitTest As ListViewHitTestInfo = PartsListView.HitTest(e.Location)
        If (myHitTest.Item IsNot Nothing) AndAlso (myHitTest.SubItem IsNot Nothing) Then
            Logger.DebugStartHandler("RandomizationRulesForm.PartsListView_MouseDoubleClick()")
            ' Locked state is checked on the selected part, which is the row the double-click just
            ' selected.
            Dim readonlyItem As Boolean = IsAnyPartSelected() AndAlso myRandomizer.CharacterSetParts.Contains(SelectedPartKey())
            If Not readonlyItem Then
                Select Case myHitTest.Item.SubItems.IndexOf(myHitTest.SubItem)
                    Case 1
                        StartPartProbabilityEdition(myHitTest.SubItem)
                    Case 2
                        StartPartCategoryEdition(myHitTest.SubItem)
                End Select
            End If
            Logger.DebugEndHandler("RandomizationRulesForm.PartsListView_MouseDoubleClick()")
        End If

    End Sub


    ''' <summary>
    ''' Escape clears the Tag before hiding the box, so the Leave handler finds no pending edit and
    ''' the typed value is discarded. Enter only hides the box, and the Leave handler commits the
    ''' value.
    ''' </summary>
    Private Sub PartEditTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PartEditTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Logger.DebugStartHandler("RandomizationRulesForm.PartEditTextBox_KeyDown(e.KeyChar=Keys.Escape)")
            PartEditTextBox.Tag = Nothing
            PartEditTextBox.Visible = False
            Logger.DebugEndHandler("RandomizationRulesForm.PartEditTextBox_KeyDown(e.KeyChar=Keys.Escape)")
        End If
        If e.KeyCode = Keys.Enter Then
            Logger.DebugStartHandler("RandomizationRulesForm.PartEditTextBox_KeyDown(e.KeyChar=Keys.Enter)")
            PartEditTextBox.Visible = False
            ' Stops the Enter key from reaching the text box, so no newline is inserted and no
            ' beep sounds.
            e.SuppressKeyPress = True
            Logger.DebugEndHandler("RandomizationRulesForm.PartEditTextBox_KeyDown(e.KeyChar=Keys.Enter)")
        End If
    End Sub

    ''' <summary>
    ''' Also swallows the Return character at the KeyPress stage.
    ''' </summary>
    Private Sub PartEditTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PartEditTextBox.KeyPress
        If e.KeyChar = Chr(Keys.Return) Then
            Logger.DebugStartHandler("RandomizationRulesForm.PartEditTextBox_KeyPress(e.KeyChar=Keys.Enter)")
            e.KeyChar = vbNullChar
            Logger.DebugEndHandler("RandomizationRulesForm.PartEditTextBox_KeyPress(e.KeyChar=Keys.Enter)")
        End If
    End Sub

    ''' <summary>
    ''' Commits a pending in-place edit when the text box loses focus, which happens on Enter or on
    ''' clicking elsewhere; a Nothing Tag means the edit was cancelled with Escape.
    ''' </summary>
    Private Sub PartEditTextBox_Leave(sender As Object, e As EventArgs) Handles PartEditTextBox.Leave
        If PartEditTextBox.Tag IsNot Nothing Then
            Logger.DebugStartHandler("RandomizationRulesForm.PartEditTextBox_Leave()")
            PartEditTextBox.Visible = False
            Dim theEdit As EditedItem = DirectCast(PartEditTextBox.Tag, EditedItem)
            Select Case theEdit.editType
                Case "proba"
                    ProcessPartProbabilityEdition()
            End Select
            Logger.DebugEndHandler("RandomizationRulesForm.PartEditTextBox_Leave()")
        End If

    End Sub

    ''' <summary>
    ''' Commits only while Tag holds the edited sub-item set by StartPartCategoryEdition;
    ''' SelectPartCategory clears the Tag before it sets indexes, so programmatic changes do not
    ''' commit.
    ''' </summary>
    Private Sub PartEditComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PartEditComboBox.SelectedIndexChanged
        If PartEditComboBox.Tag IsNot Nothing Then
            Logger.DebugStartHandler("RandomizationRulesForm.PartEditComboBox_SelectedIndexChanged()")
            PartEditComboBox.Visible = False
            ProcessPartCategoryEdition(PartEditComboBox.SelectedIndex)
            PartEditComboBox.Tag = Nothing
            ' Re-syncs the category list box to the value just written.
            SelectPartCategory()
            Logger.DebugEndHandler("RandomizationRulesForm.PartEditComboBox_SelectedIndexChanged()")
        End If
    End Sub

    ''' <summary>
    ''' Losing focus only hides the combo box; a choice is committed solely through
    ''' SelectedIndexChanged.
    ''' </summary>
    Private Sub PartEditComboBox_Leave(sender As Object, e As EventArgs) Handles PartEditComboBox.Leave
        Logger.DebugStartHandler("RandomizationRulesForm.PartEditComboBox_Leave()")
        PartEditComboBox.Visible = False
        Logger.DebugEndHandler("RandomizationRulesForm.PartEditComboBox_Leave()")
    End Sub

    ''' <summary>
    ''' The buttons and context menu items all route to the shared Trigger methods, which check for
    ''' a selection themselves.
    ''' </summary>
    Private Sub EditProbabilityButton_Click(sender As Object, e As EventArgs) Handles EditProbabilityButton.Click
        Logger.DebugStartHandler("RandomizationRulesForm.EditProbabilityButton_Click()")
        TriggerEditPartProbability()
        Logger.DebugEndHandler("RandomizationRulesForm.EditProbabilityButton_Click()")
    End Sub

    Private Sub EditCategoryButton_Click(sender As Object, e As EventArgs) Handles EditCategoryButton.Click
        Logger.DebugStartHandler("RandomizationRulesForm.EditCategoryButton_Click()")
        TriggerEditPartCategory()
        Logger.DebugEndHandler("RandomizationRulesForm.EditCategoryButton_Click()")

    End Sub

    Private Sub EditProbabilityToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditProbabilityToolStripMenuItem.Click
        Logger.DebugStartHandler("RandomizationRulesForm.EditProbabilityToolStripMenuItem_Click()")
        TriggerEditPartProbability()
        Logger.DebugEndHandler("RandomizationRulesForm.EditProbabilityToolStripMenuItem_Click()")
    End Sub

    Private Sub SetProbabilityTo0ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetProbabilityTo0ToolStripMenuItem.Click
        Logger.DebugStartHandler("RandomizationRulesForm.SetProbabilityTo0ToolStripMenuItem_Click()")
        TriggerSetPartProbabilityToZero()
        Logger.DebugEndHandler("RandomizationRulesForm.SetProbabilityTo0ToolStripMenuItem_Click()")
    End Sub

    Private Sub SetProbabilityTo100ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetProbabilityTo100ToolStripMenuItem.Click
        Logger.DebugStartHandler("RandomizationRulesForm.SetProbabilityTo100ToolStripMenuItem_Click()")
        TriggerSetPartProbabilityToHundred()
        Logger.DebugEndHandler("RandomizationRulesForm.SetProbabilityTo100ToolStripMenuItem_Click()")
    End Sub


    Private Sub EditCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditCategoryToolStripMenuItem.Click
        Logger.DebugStartHandler("RandomizationRulesForm.EditCategoryToolStripMenuItem_Click()")
        TriggerEditPartCategory()
        Logger.DebugEndHandler("RandomizationRulesForm.EditCategoryToolStripMenuItem_Click()")

    End Sub

    Private Sub ResetCategoryToDefaultToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetCategoryToDefaultToolStripMenuItem.Click
        Logger.DebugStartHandler("RandomizationRulesForm.ResetCategoryToDefaultToolStripMenuItem_Click()")
        TriggerSetPartCategoryToDefault()
        Logger.DebugEndHandler("RandomizationRulesForm.ResetCategoryToDefaultToolStripMenuItem_Click()")
    End Sub

    ''' <summary>
    ''' A user pick in the list box assigns that category to the selected part; programmatic index
    ''' changes are skipped because SelectPartCategory and RefreshCategoryList set the Tag first.
    ''' </summary>
    Private Sub CategoryListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoryListBox.SelectedIndexChanged
        If CategoryListBox.Tag Is Nothing Then
            Logger.DebugStartHandler("RandomizationRulesForm.CategoryListBox_SelectedIndexChanged()")
            ProcessPartCategoryEdition(CategoryListBox.SelectedIndex)
            SelectPartCategory()
            Logger.DebugEndHandler("RandomizationRulesForm.CategoryListBox_SelectedIndexChanged()")
        End If
    End Sub

    ''' <summary>
    ''' Checking a set part locks it and unchecking unlocks it. Each real change sets the flag and
    ''' redraws the part list and actions; a state already matching the list is ignored, and
    ''' LoadSetFile's own check changes are skipped through the Tag guard.
    ''' </summary>
    Private Sub SetPartsListView_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles SetPartsListView.ItemCheck
        If SetPartsListView.Tag Is Nothing Then
            Logger.DebugStartHandler("RandomizationRulesForm.SetPartsListView_ItemCheck()")
            Dim editedItem As String = setPartKeyList(e.Index)
            ' ItemCheck fires before the check state changes, so the new state is read from
            ' e.NewValue.
            If e.NewValue = CheckState.Checked Then
                If Not (myRandomizer.CharacterSetParts.Contains(editedItem)) Then
                    myRandomizer.CharacterSetParts.Add(editedItem)
                    hasAnythingChanged = True
                    RefreshPartList()
                    UpdatePartActions()
                End If
            Else
                If myRandomizer.CharacterSetParts.Contains(editedItem) Then
                    myRandomizer.CharacterSetParts.Remove(editedItem)
                    hasAnythingChanged = True
                    RefreshPartList()
                    UpdatePartActions()
                End If
            End If
            Logger.DebugEndHandler("RandomizationRulesForm.SetPartsListView_ItemCheck()")
        End If
    End Sub

    ''' <summary>
    ''' Every part action needs a selected part that is not locked by the character set; otherwise
    ''' all seven controls are disabled.
    ''' </summary>
    Private Sub UpdatePartActions()
        Dim somethingIsSelected As Boolean = IsAnyPartSelected()
        Logger.DebugStart($"RandomizationRulesForm.UpdatePartActions(isSomethingSelected={somethingIsSelected})")
        Dim readOnlyPart As Boolean = somethingIsSelected AndAlso myRandomizer.CharacterSetParts.Contains(SelectedPartKey())
        EditProbabilityButton.Enabled = somethingIsSelected And Not (readOnlyPart)
        EditProbabilityToolStripMenuItem.Enabled = somethingIsSelected And Not (readOnlyPart)
        EditCategoryButton.Enabled = somethingIsSelected And Not (readOnlyPart)
        EditCategoryToolStripMenuItem.Enabled = somethingIsSelected And Not (readOnlyPart)
        ResetCategoryToDefaultToolStripMenuItem.Enabled = somethingIsSelected And Not (readOnlyPart)
        SetProbabilityTo0ToolStripMenuItem.Enabled = somethingIsSelected And Not (readOnlyPart)
        SetProbabilityTo100ToolStripMenuItem.Enabled = somethingIsSelected And Not (readOnlyPart)
        Logger.DebugEnd($"RandomizationRulesForm.UpdatePartActions(isSomethingSelected={somethingIsSelected})")
    End Sub

    Private Function IsAnyPartSelected() As Boolean
        Return PartsListView.SelectedIndices.Count > 0
    End Function

    ''' <summary>
    ''' Index of the first selected row, or -1 when nothing is selected.
    ''' </summary>
    Private Function SelectedPartIndex() As Integer
        If PartsListView.SelectedItems.Count > 0 Then
            Return PartsListView.SelectedIndices(0)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Maps the first selected row to its key through partKeyList; returns Nothing when nothing is
    ''' selected.
    ''' </summary>
    Private Function SelectedPartKey() As String
        If PartsListView.SelectedItems.Count > 0 Then
            Return partKeyList(PartsListView.SelectedIndices(0))
        Else
            Return Nothing
        End If
    End Function

    Private Sub TriggerEditPartProbability()
        If IsAnyPartSelected() Then
            Logger.DebugStart("RandomizationRulesForm.TriggerEditPartProbability()")
            StartPartProbabilityEdition(PartsListView.SelectedItems(0).SubItems(1))
            Logger.DebugEnd("RandomizationRulesForm.TriggerEditPartProbability()")
        End If
    End Sub

    ''' <summary>
    ''' Writes 0 straight into the rule and the row text without a full list rebuild; the flag is
    ''' set only if the value was above 0.
    ''' </summary>
    Private Sub TriggerSetPartProbabilityToZero()
        If IsAnyPartSelected() Then
            Logger.DebugStart("RandomizationRulesForm.TriggerSetPartProbabilityToZero()")
            Dim selectedIdx As Integer = SelectedPartIndex()
            Dim selectedPart As String = SelectedPartKey()
            If myRandomizer.PartProbabilities(selectedPart) > 0 Then
                myRandomizer.PartProbabilities(selectedPart) = 0
                PartsListView.Items(selectedIdx).SubItems(1).Text = "0 %"
                hasAnythingChanged = True
            End If
            Logger.DebugEnd("RandomizationRulesForm.TriggerSetPartProbabilityToZero()")
        End If

    End Sub

    ''' <summary>
    ''' Same as setting 0, with 100 and a check for values below 100.
    ''' </summary>
    Private Sub TriggerSetPartProbabilityToHundred()
        If IsAnyPartSelected() Then
            Logger.DebugStart("RandomizationRulesForm.TriggerSetPartProbabilityToHundred()")
            Dim selectedIdx As Integer = SelectedPartIndex()
            Dim selectedPart As String = SelectedPartKey()
            If myRandomizer.PartProbabilities(selectedPart) < 100 Then
                myRandomizer.PartProbabilities(selectedPart) = 100
                PartsListView.Items(selectedIdx).SubItems(1).Text = "100 %"
                hasAnythingChanged = True
            End If
            Logger.DebugEnd("RandomizationRulesForm.TriggerSetPartProbabilityToHundred()")
        End If

    End Sub


    Private Sub TriggerEditPartCategory()
        If IsAnyPartSelected() Then
            Logger.DebugStart("RandomizationRulesForm.TriggerEditPartCategory()")
            StartPartCategoryEdition(PartsListView.SelectedItems(0).SubItems(2))
            Logger.DebugEnd("RandomizationRulesForm.TriggerEditPartCategory()")
        End If
    End Sub

    ''' <summary>
    ''' Clears the category to the empty string that stands for the default and shows the default
    ''' label; nothing changes if the category is already empty.
    ''' </summary>
    Private Sub TriggerSetPartCategoryToDefault()
        If IsAnyPartSelected() Then
            Logger.DebugStart("RandomizationRulesForm.TriggerSetPartCategoryToDefault()")
            Dim selectedIdx As Integer = SelectedPartIndex()
            Dim selectedPart As String = SelectedPartKey()
            If myRandomizer.PartCategories(selectedPart) <> "" Then
                myRandomizer.PartCategories(selectedPart) = ""
                PartsListView.Items(selectedIdx).SubItems(2).Text = defaultCategoryString
                hasAnythingChanged = True
            End If
            Logger.DebugEnd("RandomizationRulesForm.TriggerSetPartCategoryToDefault()")
        End If
    End Sub

    ''' <summary>
    ''' Places PartEditTextBox over the probability cell, pre-filled with the number alone, and
    ''' records the cell in the Tag for the Leave handler to commit.
    ''' </summary>
    Private Sub StartPartProbabilityEdition(item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("RandomizationRulesForm.StartPartProbabilityEdition()")

        ' Scrolls the selected row into view so the sub-item bounds read next match what is on
        ' screen.
        PartsListView.EnsureVisible(PartsListView.SelectedIndices(0))
        Dim rct As Rectangle = item.Bounds
        ' Sub-item bounds are relative to the list view; adding its Location moves them into the
        ' coordinates of the list view's container, with a 2-pixel inset.
        rct.X += PartsListView.Location.X + 2
        rct.Y += PartsListView.Location.Y + 2
        ' Uses the full column width, since the bounds of a short cell may be narrower than the
        ' column.
        rct.Width = PartsListView.Columns(1).Width
        PartEditTextBox.Bounds = rct
        ' Strips the percent suffix: "35 %" splits to "35 " and trims to "35".
        PartEditTextBox.Text = Trim(Split(item.Text, "%").First)

        Dim thisEditedItem As EditedItem
        thisEditedItem.item = item
        thisEditedItem.editType = "proba"
        PartEditTextBox.Tag = thisEditedItem
        PartEditTextBox.Visible = True
        PartEditTextBox.BringToFront()
        PartEditTextBox.Focus()
        Logger.DebugEnd("RandomizationRulesForm.StartPartProbabilityEdition()")
    End Sub


    ''' <summary>
    ''' Places PartEditComboBox over the category cell and opens its drop-down; the Tag holding the
    ''' cell is what lets SelectedIndexChanged commit the choice.
    ''' </summary>
    Private Sub StartPartCategoryEdition(item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartTemplateKeyEdition()")

        PartsListView.EnsureVisible(PartsListView.SelectedIndices(0))
        Dim rct As Rectangle = item.Bounds
        rct.X += PartsListView.Location.X + 2
        rct.Y += PartsListView.Location.Y + 2
        PartEditComboBox.Bounds = rct
        PartEditComboBox.Tag = item
        PartEditComboBox.Visible = True
        PartEditComboBox.BringToFront()
        PartEditComboBox.Focus()
        PartEditComboBox.DroppedDown = True
        Logger.DebugEnd("DatabaseTemplatesForm.StartTemplateKeyEdition()")
    End Sub


    ''' <summary>
    ''' Validates the typed probability and stores it for the selected part. Text that does not
    ''' parse as an integer shows a message and leaves both the rule and the row unchanged.
    ''' </summary>
    Private Sub ProcessPartProbabilityEdition()
        If IsAnyPartSelected() Then
            Logger.DebugStart("RandomizationRulesForm.ProcessPartProbabilityEdition()")
            Dim thisEdit As EditedItem = PartEditTextBox.Tag
            Dim itemToEdit As ListViewItem.ListViewSubItem = thisEdit.item
            Dim editedPart As String = SelectedPartKey()
            ' Accepts a typed percent sign: "40%" and "40 %" both become "40".
            Dim validationTmp As String = Trim(PartEditTextBox.Text.Replace("%", ""))
            ' An empty box counts as 0.
            If String.IsNullOrEmpty(validationTmp) Then validationTmp = "0"
            Dim intermediateValidation As Integer
            If Int32.TryParse(validationTmp, intermediateValidation) Then
                ' Clamps into 0..100: 150 becomes 100 and -5 becomes 0.
                intermediateValidation = Math.Min(100, Math.Max(0, intermediateValidation))
                ' An existing entry is rewritten only when the value differs, so retyping the same
                ' number does not mark the form as changed; a missing entry is added.
                If myRandomizer.PartProbabilities.ContainsKey(editedPart) Then
                    If Not (intermediateValidation = myRandomizer.PartProbabilities(editedPart)) Then
                        myRandomizer.PartProbabilities(editedPart) = intermediateValidation
                        hasAnythingChanged = True
                    End If
                Else
                    myRandomizer.PartProbabilities.Add(editedPart, intermediateValidation)
                    hasAnythingChanged = True
                End If
                ' The row always shows the clamped value, for example "100 %" after typing 150.
                itemToEdit.Text = $"{intermediateValidation} %"
            Else
                MessageBox.Show("Probability must be an integer between 0 and 100.", "Incorrect probability value", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Logger.DebugEnd("RandomizationRulesForm.ProcessPartProbabilityEdition()")
        End If
    End Sub

    ''' <summary>
    ''' Assigns the category at combo or list index to the selected part: 0 means the empty default,
    ''' and n &gt; 0 means categoryKeyList(n - 1). For example, index 3 picks categoryKeyList(2).
    ''' </summary>
    Private Sub ProcessPartCategoryEdition(index As Integer)
        If IsAnyPartSelected() Then
            Logger.DebugStart("RandomizationRulesForm.ProcessPartCategoryEdition()")
            Dim editedPart As String = SelectedPartKey()
            Dim editedPartIndex As Integer = SelectedPartIndex()
            Dim editedCategory As String = ""
            If index > 0 Then editedCategory = categoryKeyList(index - 1)
            ' Writes the row's category cell through the selected index, not through the editor's
            ' Tag, so it works for both the combo box and the list box.
            Dim itemToEdit As ListViewItem.ListViewSubItem = PartsListView.Items(editedPartIndex).SubItems(2)
            If myRandomizer.PartCategories.ContainsKey(editedPart) Then
                myRandomizer.PartCategories(editedPart) = editedCategory
            Else
                myRandomizer.PartCategories.Add(editedPart, editedCategory)
                hasAnythingChanged = True
            End If
            hasAnythingChanged = True
            ' The row shows the category key, or the default label for index 0.
            itemToEdit.Text = If(index > 0, editedCategory, defaultCategoryString)
            Logger.DebugEnd("RandomizationRulesForm.ProcessPartCategoryEdition()")
        End If
    End Sub

    ''' <summary>
    ''' Both category controls are set to the selected part's category while the list box is
    ''' guarded. A category not found among the keys gives -1 and clears the selection.
    ''' </summary>
    Private Sub SelectPartCategory()
        Logger.DebugStart("RandomizationRulesForm.SelectPartCategory()")
        ' Clearing the combo Tag first keeps the index changes below from committing through
        ' PartEditComboBox_SelectedIndexChanged.
        PartEditComboBox.Tag = Nothing
        CategoryListBox.Tag = "refresh"
        If IsAnyPartSelected() Then
            CategoryListBox.Enabled = True
            Dim editedPart As String = SelectedPartKey()
            If myRandomizer.PartCategories(editedPart) = "" Then
                PartEditComboBox.SelectedIndex = 0
                CategoryListBox.SelectedIndex = 0
            Else
                Dim keyIndex As Integer = categoryKeyList.IndexOf(myRandomizer.PartCategories(editedPart))
                Dim fieldIndex As Integer = If(keyIndex >= 0, keyIndex + 1, -1)
                PartEditComboBox.SelectedIndex = fieldIndex
                CategoryListBox.SelectedIndex = fieldIndex
            End If
        Else
            CategoryListBox.Enabled = False
            PartEditComboBox.SelectedIndex = -1
            CategoryListBox.SelectedIndex = -1
        End If
        PartEditComboBox.Tag = Nothing
        CategoryListBox.Tag = Nothing
        Logger.DebugEnd("RandomizationRulesForm.SelectPartCategory()")
    End Sub

    ''' <summary>
    ''' Points the rules at the chosen set file and reloads it with reload True, so every part the
    ''' set uses becomes locked.
    ''' </summary>
    Private Sub LoadSetButton_Click(sender As Object, e As EventArgs) Handles LoadSetButton.Click
        Logger.DebugStartHandler("RandomizationRulesForm.LoadSetButton_Click()")
        Dim setOpenFileDialog As New OpenFileDialog With {
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Filter = "RMX-Gen Set file|*.rxgs3",
            .Multiselect = False,
            .Title = "Select a character set"
        }
        If setOpenFileDialog.ShowDialog() = DialogResult.OK Then
            Logger.Debug($"Selected file: {setOpenFileDialog.FileName}")
            myRandomizer.CharacterSetPath = setOpenFileDialog.FileName
            LoadSetFile(False, True)
            hasAnythingChanged = True
        End If
        Logger.DebugEndHandler("RandomizationRulesForm.LoadSetButton_Click()")
    End Sub

    ''' <summary>
    ''' Reads the character set file and fills SetPartsListView with the parts its resources use, in
    ''' database part order. With reload True, the locked parts become exactly those parts, all
    ''' checked. Otherwise the existing locks are kept as check states, and any lock the set does
    ''' not use is dropped. If no part results, the set is cleared.
    ''' </summary>
    Private Sub LoadSetFile(ignoreErrors As Boolean, Optional reload As Boolean = False)
        Logger.DebugStart($"RandomizationRulesForm.LoadSetFile(ignoreErrors={ignoreErrors},reload={reload})", PartsListView.Tag IsNot Nothing)
        Dim hasSetParts As Boolean = False
        SetPartsListView.Tag = "refresh"
        SetPartsListView.BeginUpdate()
        ' An empty path means no set, which falls through to the cleanup at the end.
        If myRandomizer.CharacterSetPath <> "" Then
            If File.Exists(myRandomizer.CharacterSetPath) Then
                Try
                    ' Any exception while reading or processing the file leads to the same
                    ' invalid-file message, unless ignoreErrors is set, as it is during SetupUI.
                    Dim characterSet As RMXGEN_CharacterJSON = CharacterHandler.LoadsRXGC3(myRandomizer.CharacterSetPath)
                    If characterSet.Elements.Count > 0 Then
                        Dim usedParts As HashSet(Of String) = New HashSet(Of String)
                        For Each elmt As RMXGEN_CharacterElementJSON In characterSet.Elements
                            ' Each element's resource is mapped to its part through the database;
                            ' unknown resources are logged and skipped, and resources with no part
                            ' contribute nothing.
                            If database.OrganizedResources.ContainsKey(elmt.Resource) Then
                                Dim foundRes As RMXGEN_OrganizedResource = database.OrganizedResources(elmt.Resource)
                                If Not String.IsNullOrEmpty(foundRes.Part) Then usedParts.Add(foundRes.Part)
                            Else
                                Logger.Warn($"Resource {elmt.Resource} missing from the database. Skipped.")
                            End If
                        Next

                        SetPartsListView.Tag = "refresh"
                        SetPartsListView.BeginUpdate()
                        SetPartsListView.Items.Clear()
                        setPartKeyList = New List(Of String)
                        ' On reload, the old locks are discarded so the new set defines them from
                        ' scratch.
                        If reload Then myRandomizer.CharacterSetParts = New List(Of String)
                        For Each part As String In database.Parts.Order
                            If usedParts.Contains(part) Then
                                hasSetParts = True
                                setPartKeyList.Add(part)
                                Dim itemDesc As String = database.Parts.Details(part)
                                Dim newListItem As ListViewItem = SetPartsListView.Items.Add(itemDesc)
                                If reload Then
                                    If Not (myRandomizer.CharacterSetParts.Contains(part)) Then myRandomizer.CharacterSetParts.Add(part)
                                    newListItem.Checked = True
                                Else
                                    newListItem.Checked = myRandomizer.CharacterSetParts.Contains(part)
                                End If

                            End If
                        Next

                        ' Copies the keys first, because removing items from a List while
                        ' enumerating it with For Each throws.
                        Dim elementsToBeRemoved As List(Of String) = New List(Of String)
                        For Each oldEndedPart As String In myRandomizer.CharacterSetParts
                            elementsToBeRemoved.Add(oldEndedPart)
                        Next
                        For Each oldEndedPart As String In elementsToBeRemoved
                            If Not (usedParts.Contains(oldEndedPart)) Then myRandomizer.CharacterSetParts.Remove(oldEndedPart)
                        Next
                        SetPartsListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
                        SetPartsListView.EndUpdate()
                        SetPartsListView.Tag = Nothing
                    Else
                        If Not (ignoreErrors) Then
                            ' This should be picked on the live handling, normally.
                            MessageBox.Show("The selected file is not a valid set file. Please select a true RXGS3 file.", "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                Catch ex As Exception
                    If Not (ignoreErrors) Then
                        ' This should be picked on the live handling, normally.
                        MessageBox.Show("The selected file is not a valid set file. Please select a true RXGS3 file.", "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End Try
            Else
                If Not (ignoreErrors) Then
                    ' This should be picked on the live handling, normally.
                    MessageBox.Show("The selected file is not a valid set file. Please select a true RXGS3 file.", "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If

        ' A set that contributes at least one part keeps its path and the Remove button. In every
        ' other case (no path, missing file, read failure, no elements, or no usable part) the
        ' path and the locked parts are cleared.
        If hasSetParts Then
            SetLabel.Text = $"Set: {Path.GetFileName(myRandomizer.CharacterSetPath)}"
            RemoveSetButton.Enabled = True
            PartsListView.Refresh()
        Else
            myRandomizer.CharacterSetPath = ""
            SetLabel.Text = "No set has been selected."
            RemoveSetButton.Enabled = False
            myRandomizer.CharacterSetParts = New List(Of String)
        End If
        SetPartsListView.EndUpdate()
        SetPartsListView.Tag = Nothing
        SetPartsListView.Visible = hasSetParts
        ' Redraws the part rows so newly locked or unlocked parts show their state, then refreshes
        ' which actions are enabled.
        RefreshPartList()
        UpdatePartActions()
        Logger.DebugEnd($"RandomizationRulesForm.LoadSetFile(ignoreErrors={ignoreErrors},reload={reload})", PartsListView.Tag IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Drops the set and every lock without touching probabilities or categories, then redraws so
    ''' the parts become editable again.
    ''' </summary>
    Private Sub RemoveSetButton_Click(sender As Object, e As EventArgs) Handles RemoveSetButton.Click
        myRandomizer.CharacterSetPath = ""
        myRandomizer.CharacterSetParts = New List(Of String)
        setPartKeyList = New List(Of String)
        SetPartsListView.Visible = False
        SetLabel.Text = "No set has been selected."
        RemoveSetButton.Enabled = False
        hasAnythingChanged = True
        RefreshPartList()
        UpdatePartActions()
    End Sub

    ''' <summary>
    ''' Replaces the working rules with a rules file and corrects them against the database, listing
    ''' any corrections. If loading or correcting throws, the rules revert to a clone taken
    ''' beforehand. The UI is rebuilt in every case, including a cancelled dialog.
    ''' </summary>
    Private Sub LoadRulesButton_Click(sender As Object, e As EventArgs) Handles LoadRulesButton.Click
        Logger.DebugStartHandler("RandomizationRulesForm.LoadRulesButton_Click()")
        Dim rxgr3Dialog As New OpenFileDialog With {
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Multiselect = False,
            .Title = "Select a randomizer rule file",
            .Filter = "RPG Maker Extended Generator Rules File (*.rxgr3)|*.rxgr3"
        }
        If rxgr3Dialog.ShowDialog() = DialogResult.OK Then
            Dim oldRandomizer As RMXGEN_Randomizer = myRandomizer.Clone()
            Try
                myRandomizer = DatabaseHandler.LoadRXGR3File(rxgr3Dialog.FileName)
                Dim anomalies As List(Of String) = myRandomizer.FixAnomalies()
                If anomalies.Count > 0 Then
                    MessageBox.Show($"The selected resource file was partially not compatible with the current database. Corrections have been made:{vbCrLf}{String.Join(vbCrLf, anomalies.ToArray)}", "Anomalies during rules loading", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                hasAnythingChanged = True
            Catch ex As Exception
                MessageBox.Show("Unable to load the selected file. Please make sure you've selected a randomizer rule file.", "Unable to load rules file.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                myRandomizer = DirectCast(oldRandomizer.Clone(), RMXGEN_Randomizer)
            End Try
        End If
        ' LoadSetFile inside SetupUI runs without reload, so locked parts from the loaded rules
        ' survive only if the set file still uses them.
        SetupUI()
        Logger.DebugEndHandler("RandomizationRulesForm.LoadRulesButton_Click()")
    End Sub

    ''' <summary>
    ''' Exports the working rules as they stand, including unapplied edits; exporting does not
    ''' change hasAnythingChanged or the database.
    ''' </summary>
    Private Sub SaveRulesButton_Click(sender As Object, e As EventArgs) Handles SaveRulesButton.Click
        Logger.DebugStartHandler("RandomizationRulesForm.SaveRulesButton_Click()")
        Dim rxgr3Dialog As New SaveFileDialog With {
            .CheckPathExists = True,
            .Filter = "RPG Maker Extended Generator Rules File (*.rxgr3)|*.rxgr3",
            .OverwritePrompt = True,
            .Title = "Enter the rules export filename."}
        If rxgr3Dialog.ShowDialog() = DialogResult.OK Then
            DatabaseHandler.SaveRXGR3File(rxgr3Dialog.FileName, myRandomizer)
        End If
        Logger.DebugEndHandler("RandomizationRulesForm.SaveRulesButton_Click()")

    End Sub


    ''' <summary>
    ''' Closing this way goes through FormClosing, which prompts when there are unapplied changes.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Logger.DebugStartHandler("RandomizationRulesForm.ButtonCancel_Click()")
        Me.Close()
        Logger.DebugEndHandler("RandomizationRulesForm.ButtonCancel_Click()")
    End Sub

    ''' <summary>
    ''' Writes the clone into the database and saves it only when something changed, then closes
    ''' with closingOk raised so no discard prompt appears.
    ''' </summary>
    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        Logger.DebugStartHandler($"RandomizationRulesForm.ApplyButton_Click(hasAnythingChanged={hasAnythingChanged})")
        If hasAnythingChanged Then
            database.OverwriteRandomizer(myRandomizer)
            DatabaseHandler.SaveDatabase(database)
        End If
        closingOk = True
        Me.Close()
        Logger.DebugEndHandler($"RandomizationRulesForm.ApplyButton_Click(hasAnythingChanged={hasAnythingChanged})")
    End Sub

    ''' <summary>
    ''' After confirmation, resets each probability to its default from DefaultRandomizerValue and
    ''' every category to the empty default, then redraws the list.
    ''' </summary>
    Private Sub ResetRulesButton_Click(sender As Object, e As EventArgs) Handles ResetRulesButton.Click
        Logger.DebugStartHandler("RandomizationRulesForm.ResetRulesButton_Click()")
        If MessageBox.Show("Are you sure you want to reset all rules to default values?", "Reset rules?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Iterates a snapshot of the entries, so assigning through the indexer does not
            ' disturb the enumeration.
            For Each kvp As KeyValuePair(Of String, Integer) In myRandomizer.PartProbabilities.ToList()

                Dim defaultValue As Integer = DefaultRandomizerValue(kvp.Key)
                If kvp.Value <> defaultValue Then
                    hasAnythingChanged = True
                    myRandomizer.PartProbabilities(kvp.Key) = defaultValue
                End If
            Next
            For Each kvp As KeyValuePair(Of String, String) In myRandomizer.PartCategories.ToList()
                myRandomizer.PartCategories(kvp.Key) = ""
            Next
            RefreshPartList()
            UpdatePartActions()
        End If
        Logger.DebugEndHandler("RandomizationRulesForm.ResetRulesButton_Click()")

    End Sub

    ''' <summary>
    ''' Default probability, as a percentage, for each known part key; for example "Beard" gives 10
    ''' and "Cloak" gives 50. Any other key, including parts added to the database later, gives 0.
    ''' </summary>
    Private Function DefaultRandomizerValue(part As String) As Integer
        Select Case part
            Case "Body"
                Return 100
            Case "Face"
                Return 100
            Case "FrontHair"
                Return 100
            Case "RearHair"
                Return 100
            Case "Beard"
                Return 10
            Case "Ears"
                Return 100
            Case "Eyes"
                Return 100
            Case "Eyebrows"
                Return 100
            Case "Nose"
                Return 100
            Case "Mouth"
                Return 100
            Case "FacialMark"
                Return 10
            Case "BeastEars"
                Return 10
            Case "Tail"
                Return 5
            Case "Wing"
                Return 5
            Case "Clothing"
                Return 100
            Case "Cloak"
                Return 50
            Case "AccA"
                Return 50
            Case "AccB"
                Return 50
            Case "Glasses"
                Return 5
            Case Else
                Return 0
        End Select
    End Function
End Class
