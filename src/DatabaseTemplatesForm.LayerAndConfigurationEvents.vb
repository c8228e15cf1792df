' Handles user input for three list views on the template database form: the layer order list, the
' template configuration list and the list of templates available to a configuration. Selection
' changes are not handled at once; each list view's SelectedIndexChanged handler stores that list
' view in ListViewTimer.Tag and starts the timer, and the matching RealSelectedIndexChanged method
' does the actual refresh work. Double-clicks open an inline editor for the clicked column. Edit
' boxes use their Tag as the pending edit: Escape clears it to discard, while Enter or losing
' focus commits it through the matching Process method. Buttons and context menu items for the
' same action call the same Trigger method, so the two entry points cannot drift apart. Layers can
' also be reordered by drag and drop, and templates are added to or removed from a configuration
' through the item check boxes.
Imports System.ComponentModel

Partial Public Class DatabaseTemplatesForm
    Inherits Form

#Region "Parameters"

#End Region

#Region "Controls"

#End Region

#Region "Form events"

    ''' <summary>
    ''' Deferred selection work for the layer list. A non-Nothing Tag on the list view skips the
    ''' action update. The timer is still started in that case, because the list's own
    ''' SelectedIndexChanged handler does not check this Tag.
    ''' </summary>
    Private Sub LayerOrderListView_RealSelectedIndexChanged()
        Logger.DebugStartHandler($"DatabaseTemplatesForm.TemplateListView_RealSelectedIndexChanged(selectedCount={LayerOrderListView.SelectedItems.Count})", codeTriggerTemplateListView)
        If LayerOrderListView.Tag Is Nothing Then UpdateLayerActions()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.TemplateListView_RealSelectedIndexChanged(selectedCount={LayerOrderListView.SelectedItems.Count})", codeTriggerTemplateListView)
    End Sub

    ''' <summary>
    ''' Debounces selection changes. One click that moves the selection can raise
    ''' SelectedIndexChanged twice, once for the item that is deselected and once for the item that
    ''' is selected. Only the first change starts the timer while its Tag is Nothing, so the burst
    ''' leads to a single deferred refresh.
    ''' </summary>
    Private Sub LayerOrderListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LayerOrderListView.SelectedIndexChanged
        If ListViewTimer.Tag Is Nothing Then
            ' The Tag records which of the three list views started the timer. All three lists
            ' share this one timer, so whichever list changes first while the Tag is empty claims
            ' it.
            ListViewTimer.Tag = LayerOrderListView
            ListViewTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Maps the double-clicked column to an inline editor. Column 0 edits the key, column 1 the
    ''' associated part and column 2 the description. Clicks on empty space, and clicks on any
    ''' column after 2, do nothing.
    ''' </summary>
    Private Sub LayerOrderListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LayerOrderListView.MouseDoubleClick
        Dim layerListViewHitTestInfo As ListViewHitTestInfo = LayerOrderListView.HitTest(e.Location)

        ' HitTest returns Nothing for Item and SubItem when the point is not over a row cell. Both
        ' are checked before SubItems.IndexOf is used.
        If layerListViewHitTestInfo.Item IsNot Nothing AndAlso layerListViewHitTestInfo.SubItem IsNot Nothing Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.LayerOrderListView_MouseDoubleClick()", False)
            Select Case layerListViewHitTestInfo.Item.SubItems.IndexOf(layerListViewHitTestInfo.SubItem)
                Case 0
                    StartLayerKeyEdition(layerListViewHitTestInfo.SubItem)
                Case 1
                    StartLayerPartEdition(layerListViewHitTestInfo.SubItem)
                Case 2
                    StartLayerDescriptionEdition(layerListViewHitTestInfo.SubItem)
            End Select
            Logger.DebugEndHandler($"DatabaseTemplatesForm.LayerOrderListView_MouseDoubleClick()", False)
        End If
    End Sub

    ''' <summary>
    ''' Keyboard handling for the inline layer text editor. Escape discards the edit and Enter
    ''' commits it. Both keys work by hiding the box, and hiding a focused control moves the focus
    ''' away, which raises the Leave handler below.
    ''' </summary>
    Private Sub LayerEditTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles LayerEditTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.LayerEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
            ' Clearing the Tag first makes the Leave handler, which runs when the box is hidden,
            ' return early. The edit is thrown away instead of saved.
            LayerEditTextBox.Tag = Nothing
            LayerEditTextBox.Visible = False
            Logger.DebugEndHandler($"DatabaseTemplatesForm.LayerEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
        End If

        ' Enter leaves the Tag set, so the Leave handler raised by hiding the box still sees the
        ' pending edit and commits it.
        If e.KeyCode = Keys.Enter Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.LayerEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
            LayerEditTextBox.Visible = False
            ' Stops the Enter key from reaching the text box as a key press, which keeps it from
            ' producing a character or a beep.
            e.SuppressKeyPress = True
            Logger.DebugEndHandler($"DatabaseTemplatesForm.LayerEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    ''' <summary>
    ''' A second guard against Enter. Replacing carriage return, which is Chr(13), with a null
    ''' character means the single-line box never receives it.
    ''' </summary>
    Private Sub LayerEditTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LayerEditTextBox.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.LayerEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
            e.KeyChar = vbNullChar
            Logger.DebugEndHandler($"DatabaseTemplatesForm.LayerEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    ''' <summary>
    ''' Commits an inline layer text edit when the editor loses focus. The edit is committed whether
    ''' focus left because Enter was pressed or because the user clicked elsewhere.
    ''' </summary>
    Private Sub LayerEditTextBox_Leave(sender As Object, e As EventArgs) Handles LayerEditTextBox.Leave
        ' A Nothing Tag means no edit is pending, either because Escape cancelled it or because no
        ' edit was started. Returning here is what makes Escape a discard.
        If LayerEditTextBox.Tag Is Nothing Then
            Return
        End If

        Logger.DebugStartHandler($"DatabaseTemplatesForm.LayerEditTextBox_Leave()", False)

        LayerEditTextBox.Visible = False
        Dim editedItem As EditedItem = If(LayerEditTextBox.Tag Is Nothing, New EditedItem, DirectCast(LayerEditTextBox.Tag, EditedItem))

        ' The EditedItem in the Tag says which field the box is editing. Only "key" and
        ' "description" are committed here, because the part column is edited through the combo
        ' box. Any other editType just leaves the box hidden.
        Select Case editedItem.editType
            Case "key"
                ProcessLayerKeyEdition()
            Case "description"
                ProcessLayerDescriptionEdition()
        End Select

        Logger.DebugEndHandler($"DatabaseTemplatesForm.LayerEditTextBox_Leave()", False)
    End Sub

    ''' <summary>
    ''' Hides the part combo box when it loses focus and commits nothing. If the user leaves without
    ''' picking an entry, the part stays unchanged.
    ''' </summary>
    Private Sub LayerEditComboBox_Leave(sender As Object, e As EventArgs) Handles LayerEditComboBox.Leave
        Logger.DebugStartHandler($"DatabaseTemplatesForm.LayerEditComboBox_Leave()", False)
        LayerEditComboBox.Visible = False
        Logger.DebugEndHandler($"DatabaseTemplatesForm.LayerEditComboBox_Leave()", False)
    End Sub

    ''' <summary>
    ''' Commits a part edit as soon as an entry is picked. While the combo box Tag is Nothing, index
    ''' changes are ignored, so filling or resetting its list without a Tag set does not count as an
    ''' edit.
    ''' </summary>
    Private Sub LayerEditComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LayerEditComboBox.SelectedIndexChanged
        If LayerEditComboBox.Tag Is Nothing Then
            Return
        End If

        Logger.DebugStartHandler($"DatabaseTemplatesForm.LayerEditComboBox_SelectedIndexChanged()", False)
        LayerEditComboBox.Visible = False
        ' The selected index is passed on, not the text. The value is a position in the combo box
        ' list, and it can be -1 if the selection was cleared.
        ProcessLayerPartEdition(LayerEditComboBox.SelectedIndex)
        Logger.DebugEndHandler($"DatabaseTemplatesForm.LayerEditComboBox_SelectedIndexChanged()", False)
    End Sub

    ''' <summary>
    ''' Each layer button and its context menu item below only log and call the same Trigger method.
    ''' Any change to what an action does belongs in that Trigger method, so both entry points stay
    ''' the same.
    ''' </summary>
    Private Sub NewLayerButton_Click(sender As Object, e As EventArgs) Handles NewLayerButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.NewLayerButton_Click()", False)
        TriggerNewLayer()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.NewLayerButton_Click()", False)
    End Sub

    Private Sub EditLayerKeyButton_Click(sender As Object, e As EventArgs) Handles EditLayerKeyButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditLayerKeyButton_Click()", False)
        TriggerEditLayerKey()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditLayerKeyButton_Click()", False)
    End Sub

    Private Sub EditLayerPartButton_Click(sender As Object, e As EventArgs) Handles EditLayerPartButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditLayerPartButton_Click()", False)
        TriggerEditLayerPart()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditLayerPartButton_Click()", False)
    End Sub

    Private Sub EditLayerDescriptionButton_Click(sender As Object, e As EventArgs) Handles EditLayerDescriptionButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditLayerDescriptionButton_Click()", False)
        TriggerEditLayerDescription()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditLayerDescriptionButton_Click()", False)
    End Sub

    Private Sub MoveLayerUpButton_Click(sender As Object, e As EventArgs) Handles MoveLayerUpButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.MoveLayerUpButton_Click()", False)
        TriggerMoveLayerUp()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.MoveLayerUpButton_Click()", False)
    End Sub

    Private Sub MoveLayerDownButton_Click(sender As Object, e As EventArgs) Handles MoveLayerDownButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.MoveLayerDownButton_Click()", False)
        TriggerMoveLayerDown()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.MoveLayerDownButton_Click()", False)
    End Sub

    Private Sub RemoveLayerButton_Click(sender As Object, e As EventArgs) Handles RemoveLayerButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.RemoveLayerButton_Click()", False)
        TriggerRemoveLayer()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.RemoveLayerButton_Click()", False)
    End Sub

    ''' <summary>
    ''' Context menu counterparts of the layer buttons above. They call the same Trigger methods.
    ''' </summary>
    Private Sub NewLayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewLayerToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.NewLayerToolStripMenuItem_Click()", False)
        TriggerNewLayer()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.NewLayerToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditLayerKeyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditLayerKeyToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditLayerKeyToolStripMenuItem_Click()", False)
        TriggerEditLayerKey()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditLayerKeyToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditLayerAssociatedPartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditLayerAssociatedPartToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditLayerAssociatedPartToolStripMenuItem_Click()", False)
        TriggerEditLayerPart()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditLayerAssociatedPartToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditLayerDescriptionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditLayerDescriptionToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditLayerDescriptionToolStripMenuItem_Click()", False)
        TriggerEditLayerDescription()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditLayerDescriptionToolStripMenuItem_Click()", False)
    End Sub

    Private Sub MoveLayerUpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveLayerUpToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.MoveLayerUpToolStripMenuItem_Click()", False)
        TriggerMoveLayerUp()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.MoveLayerUpToolStripMenuItem_Click()", False)
    End Sub

    Private Sub MoveLayerDownToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveLayerDownToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.MoveLayerDownToolStripMenuItem_Click()", False)
        TriggerMoveLayerDown()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.MoveLayerDownToolStripMenuItem_Click()", False)
    End Sub

    Private Sub RemoveLayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveLayerToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.RemoveLayerToolStripMenuItem_Click()", False)
        TriggerRemoveLayer()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.RemoveLayerToolStripMenuItem_Click()", False)
    End Sub

    ''' <summary>
    ''' Starts a move-only drag that carries the ListViewItem itself, so the drop handler can find
    ''' its current index in the same list.
    ''' </summary>
    Private Sub LayerOrderListView_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles LayerOrderListView.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Accepts the drag only when its data holds a ListViewItem. Files or text dragged in from
    ''' outside show the no-drop cursor.
    ''' </summary>
    Private Sub LayerOrderListView_DragEnter(sender As Object, e As DragEventArgs) Handles LayerOrderListView.DragEnter
        If e.Data.GetDataPresent(GetType(ListViewItem)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Runs repeatedly while the pointer moves over the list during a drag.
    ''' </summary>
    Private Sub LayerOrderListView_DragOver(sender As Object, e As DragEventArgs) Handles LayerOrderListView.DragOver
        e.Effect = DragDropEffects.Move

        Dim listView As ListView = sender
        ' The drag event gives screen coordinates, but GetItemAt needs client coordinates, so the
        ' point is converted first.
        Dim targetPoint As Point = listView.PointToClient(New Point(e.X, e.Y))
        Dim targetItem As ListViewItem = listView.GetItemAt(targetPoint.X, targetPoint.Y)

        If targetItem IsNot Nothing Then
            ' Scrolls the item under the pointer into view. Dragging near the top or bottom edge
            ' of a long list then reveals the neighbouring rows.
            targetItem.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Moves a dragged layer to the row it is dropped on. For example, dropping the item at index 3
    ''' onto the item at index 1 calls ProcessLayerMove(3, 1).
    ''' </summary>
    Private Sub LayerOrderListView_DragDrop(sender As Object, e As DragEventArgs) Handles LayerOrderListView.DragDrop
        Dim listView As ListView = sender
        Dim targetPoint As Point = listView.PointToClient(New Point(e.X, e.Y))
        Dim targetItem As ListViewItem = listView.GetItemAt(targetPoint.X, targetPoint.Y)
        Dim draggedItem As ListViewItem = e.Data.GetData(GetType(ListViewItem))

        ' A drop on empty space below the last row finds no target item, and a drop onto the
        ' dragged item itself would be a no-op. Both cases are ignored.
        If targetItem IsNot Nothing AndAlso draggedItem IsNot targetItem Then
            ProcessLayerMove(LayerOrderListView.Items.IndexOf(draggedItem), targetItem.Index)
        End If
    End Sub

    ''' <summary>
    ''' Deferred selection work for the configuration list. The order matters: the available
    ''' template list is rebuilt for the newly selected configuration before its actions are updated
    ''' and the preview is redrawn from it.
    ''' </summary>
    Private Sub TemplateConfigurationListView_RealSelectedIndexChanged()
        Logger.DebugStartHandler($"DatabaseTemplatesForm.TemplateConfigurationListView_RealSelectedIndexChanged(selectedCount={TemplateConfigurationListView.SelectedItems.Count})", False)
        UpdateTemplateConfigurationActions()
        UpdateAvailableTemplateList()
        UpdateAvailableTemplateActions()
        RefreshPreview()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.TemplateConfigurationListView_RealSelectedIndexChanged(selectedCount={TemplateConfigurationListView.SelectedItems.Count})", False)
    End Sub

    ''' <summary>
    ''' Debounced like the layer list, except that a non-Nothing Tag on this list view returns
    ''' before the timer starts. Selection changes made while the Tag is set trigger no deferred
    ''' refresh at all.
    ''' </summary>
    Private Sub TemplateConfigurationListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TemplateConfigurationListView.SelectedIndexChanged
        If TemplateConfigurationListView.Tag IsNot Nothing Then
            Return
        End If

        If ListViewTimer.Tag Is Nothing Then
            ListViewTimer.Tag = TemplateConfigurationListView
            ListViewTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Column 0 edits the configuration key, column 1 the name and column 2 the description.
    ''' Double-clicks outside a cell, or on later columns, are ignored.
    ''' </summary>
    Private Sub TemplateConfigurationListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TemplateConfigurationListView.MouseDoubleClick
        Dim templateConfigurationListViewHitTestInfo As ListViewHitTestInfo = TemplateConfigurationListView.HitTest(e.Location)

        If templateConfigurationListViewHitTestInfo.Item IsNot Nothing AndAlso templateConfigurationListViewHitTestInfo.SubItem IsNot Nothing Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.TemplateConfigurationListView_MouseDoubleClick()", False)
            Select Case templateConfigurationListViewHitTestInfo.Item.SubItems.IndexOf(templateConfigurationListViewHitTestInfo.SubItem)
                Case 0
                    StartTemplateConfigurationKeyEdition(templateConfigurationListViewHitTestInfo.SubItem)
                Case 1
                    StartTemplateConfigurationNameEdition(templateConfigurationListViewHitTestInfo.SubItem)
                Case 2
                    StartTemplateConfigurationDescriptionEdition(templateConfigurationListViewHitTestInfo.SubItem)
            End Select
            Logger.DebugEndHandler($"DatabaseTemplatesForm.TemplateConfigurationListView_MouseDoubleClick()", False)
        End If
    End Sub

    ''' <summary>
    ''' Same Escape and Enter contract as the layer editor. Escape clears the Tag and hides the box,
    ''' and Leave then discards the edit. Enter only hides the box, and Leave then commits it.
    ''' </summary>
    Private Sub TemplateConfigurationEditTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TemplateConfigurationEditTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.TemplateConfigurationEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
            TemplateConfigurationEditTextBox.Tag = Nothing
            TemplateConfigurationEditTextBox.Visible = False
            Logger.DebugEndHandler($"DatabaseTemplatesForm.TemplateConfigurationEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
        End If

        If e.KeyCode = Keys.Enter Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.TemplateConfigurationEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
            TemplateConfigurationEditTextBox.Visible = False
            e.SuppressKeyPress = True
            Logger.DebugEndHandler($"DatabaseTemplatesForm.TemplateConfigurationEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    ''' <summary>
    ''' Replaces carriage return with a null character so Enter never reaches the configuration text
    ''' box as input.
    ''' </summary>
    Private Sub TemplateConfigurationEditTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TemplateConfigurationEditTextBox.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.TemplateConfigurationEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
            e.KeyChar = vbNullChar
            Logger.DebugEndHandler($"DatabaseTemplatesForm.TemplateConfigurationEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    ''' <summary>
    ''' Commits a configuration edit on focus loss, but only when the Tag still holds a pending
    ''' EditedItem. The Tag is cleared by Escape.
    ''' </summary>
    Private Sub TemplateConfigurationEditTextBox_Leave(sender As Object, e As EventArgs) Handles TemplateConfigurationEditTextBox.Leave
        If TemplateConfigurationEditTextBox.Tag Is Nothing Then
            Return
        End If

        Logger.DebugStartHandler($"DatabaseTemplatesForm.TemplateConfigurationEditTextBox_Leave()", False)

        TemplateConfigurationEditTextBox.Visible = False
        Dim editedItem As EditedItem = If(TemplateConfigurationEditTextBox.Tag Is Nothing, New EditedItem, DirectCast(TemplateConfigurationEditTextBox.Tag, EditedItem))

        ' Configuration text edits cover all three columns, so "name" is handled here as well as
        ' "key" and "description". An unknown editType commits nothing.
        Select Case editedItem.editType
            Case "key"
                ProcessTemplateConfigurationKeyEdition()
            Case "name"
                ProcessTemplateConfigurationNameEdition()
            Case "description"
                ProcessTemplateConfigurationDescriptionEdition()
        End Select

        Logger.DebugEndHandler($"DatabaseTemplatesForm.TemplateConfigurationEditTextBox_Leave()", False)
    End Sub

    ''' <summary>
    ''' Each configuration button and its context menu item below only log and call a shared Trigger
    ''' method.
    ''' </summary>
    Private Sub NewConfigurationButton_Click(sender As Object, e As EventArgs) Handles NewConfigurationButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.NewConfigurationButton_Click()", False)
        TriggerNewTemplateConfiguration()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.NewConfigurationButton_Click()", False)
    End Sub

    Private Sub DuplicateConfigurationButton_Click(sender As Object, e As EventArgs) Handles DuplicateConfigurationButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.DuplicateConfigurationButton_Click()", False)
        TriggerDuplicateTemplateConfiguration()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.DuplicateConfigurationButton_Click()", False)
    End Sub

    Private Sub EditConfigurationKeyButton_Click(sender As Object, e As EventArgs) Handles EditConfigurationKeyButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditConfigurationKeyButton_Click()", False)
        TriggerEditTemplateConfigurationKey()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditConfigurationKeyButton_Click()", False)
    End Sub

    Private Sub EditConfigurationNameButton_Click(sender As Object, e As EventArgs) Handles EditConfigurationNameButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditConfigurationNameButton_Click()", False)
        TriggerEditTemplateConfigurationName()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditConfigurationNameButton_Click()", False)
    End Sub

    Private Sub EditConfigurationDescriptionButton_Click(sender As Object, e As EventArgs) Handles EditConfigurationDescriptionButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditConfigurationDescriptionButton_Click()", False)
        TriggerEditTemplateConfigurationDescription()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditConfigurationDescriptionButton_Click()", False)
    End Sub

    Private Sub RemoveConfigurationButton_Click(sender As Object, e As EventArgs) Handles RemoveConfigurationButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.RemoveConfigurationButton_Click()", False)
        TriggerRemoveTemplateConfiguration()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.RemoveConfigurationButton_Click()", False)
    End Sub

    ''' <summary>
    ''' Context menu entries that mirror the configuration buttons above. They call the same Trigger
    ''' methods.
    ''' </summary>
    Private Sub NewTemplateConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewTemplateConfigurationToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.NewTemplateConfigurationToolStripMenuItem_Click()", False)
        TriggerNewTemplateConfiguration()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.NewTemplateConfigurationToolStripMenuItem_Click()", False)
    End Sub

    Private Sub DuplicateTemplateConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DuplicateTemplateConfigurationToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.DuplicateTemplateConfigurationToolStripMenuItem_Click()", False)
        TriggerDuplicateTemplateConfiguration()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.DuplicateTemplateConfigurationToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateConfigurationKeyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditTemplateConfigurationKeyToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditTemplateConfigurationKeyToolStripMenuItem_Click()", False)
        TriggerEditTemplateConfigurationKey()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditTemplateConfigurationKeyToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateConfigurationNameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditTemplateConfigurationNameToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditTemplateConfigurationNameToolStripMenuItem_Click()", False)
        TriggerEditTemplateConfigurationName()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditTemplateConfigurationNameToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateConfigurationDescriptionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditTemplateConfigurationDescriptionToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditTemplateConfigurationDescriptionToolStripMenuItem_Click()", False)
        TriggerEditTemplateConfigurationDescription()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditTemplateConfigurationDescriptionToolStripMenuItem_Click()", False)
    End Sub

    Private Sub RemoveTemplateConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveTemplateConfigurationToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.RemoveTemplateConfigurationToolStripMenuItem_Click()", False)
        TriggerRemoveTemplateConfiguration()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.RemoveTemplateConfigurationToolStripMenuItem_Click()", False)
    End Sub

    ''' <summary>
    ''' Deferred selection work for the available template list. The preview template is set from
    ''' the current selection before RefreshPreview runs, so the preview draws the newly selected
    ''' template.
    ''' </summary>
    Private Sub AvailableTemplatesListView_RealSelectedIndexChanged()
        Logger.DebugStartHandler($"DatabaseTemplatesForm.AvailableTemplatesListView_RealSelectedIndexChanged()", codeTriggerAvailableTemplateListView)
        UpdateAvailableTemplateActions()
        selectedPreviewTemplate = SelectedAvailableTemplateKey()
        RefreshPreview()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.AvailableTemplatesListView_RealSelectedIndexChanged()", codeTriggerAvailableTemplateListView)
    End Sub

    ''' <summary>
    ''' Debounced through the shared timer. A non-Nothing Tag on this list view suppresses the timer
    ''' start entirely.
    ''' </summary>
    Private Sub AvailableTemplatesListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AvailableTemplatesListView.SelectedIndexChanged
        If AvailableTemplatesListView.Tag IsNot Nothing Then
            Return
        End If

        If ListViewTimer.Tag Is Nothing Then
            ListViewTimer.Tag = AvailableTemplatesListView
            ListViewTimer.Start()
        End If
    End Sub

    Private Sub AvailableTemplatesListView_MouseClick(sender As Object, e As MouseEventArgs) Handles AvailableTemplatesListView.MouseDown
        ' Recorded on every press so ItemCheck can tell check box clicks from double-clicks
        ' elsewhere on the item. Mono raises ItemCheck between MouseDown and MouseUp, and no
        ' MouseClick for a check box click.
        availableTemplateDoubleClickLocation = e.Location
    End Sub

    ''' <summary>
    ''' Opens position or export editing for a template, but only when a configuration and an
    ''' available template are both selected and that template is already in the configuration's
    ''' Templates. Templates that are not part of the configuration have no position or export value
    ''' to edit.
    ''' </summary>
    Private Sub AvailableTemplatesListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles AvailableTemplatesListView.MouseDoubleClick
        ' Because "And" is used, not "AndAlso", both selection checks run even when the first is
        ' False.
        If Not (IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected()) Then
            Return
        End If

        Dim templateConfiguration As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()
        Dim templateKey As String = SelectedAvailableTemplateKey()
        ' The selected template key must exist in the configuration's Templates dictionary.
        ' Otherwise the double-click is ignored.
        If templateConfiguration.Templates.ContainsKey(templateKey) = False Then
            Return
        End If

        Dim availableTemplateListViewHitTestInfo As ListViewHitTestInfo = AvailableTemplatesListView.HitTest(e.Location)

        If availableTemplateListViewHitTestInfo.Item IsNot Nothing AndAlso availableTemplateListViewHitTestInfo.SubItem IsNot Nothing Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.AvailableTemplatesListView_MouseDoubleClick()", False)

            ' Column 1 edits the position and column 2 the export setting. Column 0 is not
            ' editable here, so double-clicking a template's first column does nothing.
            Select Case availableTemplateListViewHitTestInfo.Item.SubItems.IndexOf(availableTemplateListViewHitTestInfo.SubItem)
                Case 1
                    StartAvailableTemplatePositionEdition(availableTemplateListViewHitTestInfo.SubItem)
                Case 2
                    StartAvailableTemplateExportEdition(availableTemplateListViewHitTestInfo.SubItem)
            End Select
            Logger.DebugEndHandler($"DatabaseTemplatesForm.AvailableTemplatesListView_MouseDoubleClick()", False)
        End If
    End Sub

    ''' <summary>
    ''' Lets a check box change through only when the mouse press recorded on MouseDown falls inside
    ''' the item's check box area. Checks changed by code while codeTriggerAvailableTemplateListView
    ''' is True are let through without any handling.
    ''' </summary>
    Private Sub AvailableTemplatesListView_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles AvailableTemplatesListView.ItemCheck
        If codeTriggerAvailableTemplateListView = True Then
            Return
        End If

        Dim changedItem As ListViewItem = AvailableTemplatesListView.Items(e.Index)
        ' The check box area is assumed to be a 16 by 16 square, offset 4 pixels right and 2 down
        ' from the item bounds. For an item whose bounds start at (0, 40), the box covers x from 4
        ' to 19 and y from 42 to 57.
        Dim itemCheckBoxRectangle As New Rectangle(changedItem.Bounds.Left + 4, changedItem.Bounds.Top + 2, 16, 16)

        ' A press elsewhere on the row, such as a double-click meant to open an editor, can still
        ' toggle the check state. Setting NewValue back to CurrentValue cancels that toggle. With
        ' the example item above, a press at (100, 50) is reverted and a press at (10, 50) is
        ' accepted.
        If Not itemCheckBoxRectangle.Contains(availableTemplateDoubleClickLocation) Then
            e.NewValue = e.CurrentValue
        Else
            Logger.DebugStartHandler($"DatabaseTemplatesForm.AvailableTemplatesListView_ItemCheck(e.NewValue={e.NewValue})", False)
            ' The flag is raised while the clicked item is selected, so any ItemCheck raised
            ' during that selection is ignored by the guard above. Selecting first means the item
            ' whose box was clicked is the selected one when the add or remove runs.
            codeTriggerAvailableTemplateListView = True
            changedItem.Selected = True
            codeTriggerAvailableTemplateListView = False

            ' Checked adds the template to the selected configuration and Unchecked removes it.
            ' Indeterminate matches neither branch, so nothing is done.
            If e.NewValue = CheckState.Checked Then
                ProceedAddTemplateToConfiguration()
            ElseIf e.NewValue = CheckState.Unchecked Then
                ProceedRemoveTemplateFromConfiguration()
            End If
            Logger.DebugEndHandler($"DatabaseTemplatesForm.AvailableTemplatesListView_ItemCheck()", False)
        End If
    End Sub

    ''' <summary>
    ''' Same Escape and Enter contract as the other inline editors. Escape clears the Tag before
    ''' hiding the box so Leave discards the edit. Enter only hides the box so Leave commits it.
    ''' </summary>
    Private Sub AvailableTemplateEditTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles AvailableTemplateEditTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.AvailableTemplateEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
            AvailableTemplateEditTextBox.Tag = Nothing
            AvailableTemplateEditTextBox.Visible = False
            Logger.DebugEndHandler($"DatabaseTemplatesForm.AvailableTemplateEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
        End If

        If e.KeyCode = Keys.Enter Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.AvailableTemplateEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
            AvailableTemplateEditTextBox.Visible = False
            e.SuppressKeyPress = True
            Logger.DebugEndHandler($"DatabaseTemplatesForm.AvailableTemplateEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    ''' <summary>
    ''' Removes the carriage return produced by Enter, so the available template text box never
    ''' receives it.
    ''' </summary>
    Private Sub AvailableTemplateEditTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles AvailableTemplateEditTextBox.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            Logger.DebugStartHandler($"DatabaseTemplatesForm.AvailableTemplateEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
            e.KeyChar = vbNullChar
            Logger.DebugEndHandler($"DatabaseTemplatesForm.AvailableTemplateEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    ''' <summary>
    ''' Commits a position or export edit when the editor loses focus and a pending EditedItem is
    ''' still in the Tag.
    ''' </summary>
    Private Sub AvailableTemplateEditTextBox_Leave(sender As Object, e As EventArgs) Handles AvailableTemplateEditTextBox.Leave
        If AvailableTemplateEditTextBox.Tag Is Nothing Then
            Return
        End If

        Logger.DebugStartHandler($"DatabaseTemplatesForm.AvailableTemplateEditTextBox_Leave()", False)

        AvailableTemplateEditTextBox.Visible = False
        Dim editedItem As EditedItem = If(AvailableTemplateEditTextBox.Tag Is Nothing, New EditedItem, DirectCast(AvailableTemplateEditTextBox.Tag, EditedItem))

        ' Only "position" and "export" are edited through this text box. Any other editType hides
        ' the box without a commit.
        Select Case editedItem.editType
            Case "position"
                ProcessAvailableTemplatePositionEdition()
            Case "export"
                ProcessAvailableTemplateExportEdition()
        End Select

        Logger.DebugEndHandler($"DatabaseTemplatesForm.AvailableTemplateEditTextBox_Leave()", False)
    End Sub

    ''' <summary>
    ''' Each available template button and its context menu item below only log and call a shared
    ''' Trigger method.
    ''' </summary>
    Private Sub EditAvailableTemplatePositionButton_Click(sender As Object, e As EventArgs) Handles EditAvailableTemplatePositionButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditAvailableTemplatePositionButton_Click()", False)
        TriggerEditAvailableTemplatePosition()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditAvailableTemplatePositionButton_Click()", False)
    End Sub

    ''' <summary>
    ''' Unlike the manual position edit, this opens no editor and only calls the automatic
    ''' repositioning Trigger method.
    ''' </summary>
    Private Sub AutomaticTemplatePositionButton_Click(sender As Object, e As EventArgs) Handles AutomaticTemplatePositionButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.AutomaticTemplatePositionButton_Click()", False)
        TriggerAutomaticAvailableTemplatePosition()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.AutomaticTemplatePositionButton_Click()", False)
    End Sub

    ''' <summary>
    ''' This button and the exported spritesets menu item below both call
    ''' TriggerEditAvailableTemplateExport, which edits the export column (column 2 in the
    ''' double-click handler).
    ''' </summary>
    Private Sub EditExportTemplatePositionButton_Click(sender As Object, e As EventArgs) Handles EditExportTemplatePositionButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditExportTemplatePositionButton_Click()", False)
        TriggerEditAvailableTemplateExport()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditExportTemplatePositionButton_Click()", False)
    End Sub

    Private Sub ManuallyEditTemplatePositionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManuallyEditTemplatePositionToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.ManuallyEditTemplatePositionToolStripMenuItem_Click()", False)
        TriggerEditAvailableTemplatePosition()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.ManuallyEditTemplatePositionToolStripMenuItem_Click()", False)
    End Sub

    Private Sub AutomaticallyRepositionTemplateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutomaticallyRepositionTemplateToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.AutomaticallyRepositionTemplateToolStripMenuItem_Click()", False)
        TriggerAutomaticAvailableTemplatePosition()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.AutomaticallyRepositionTemplateToolStripMenuItem_Click()", False)
    End Sub

    ''' <summary>
    ''' Menu counterpart of EditExportTemplatePositionButton. It uses the same export Trigger
    ''' method.
    ''' </summary>
    Private Sub EditTemplateNumberOfExportedSpritesetsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditTemplateNumberOfExportedSpritesetsToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.EditTemplateNumberOfExportedSpritesetsToolStripMenuItem_Click()", False)
        TriggerEditAvailableTemplateExport()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.EditTemplateNumberOfExportedSpritesetsToolStripMenuItem_Click()", False)
    End Sub

#End Region

End Class
