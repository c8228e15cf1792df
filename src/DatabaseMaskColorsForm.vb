' Edits the mask colors of the program's database on private copies and writes them back only when
' the user applies. On load the masks, gradient categories and resources are cloned, the mask list
' view is filled in sorted key order, and the first mask is selected. Every edit (key, name,
' color, propagation, categories, add, delete) changes the clones and the list view together, sets
' hasAnythingChanged and recounts the warnings. The code keeps entry i of maskColorsKeyList in
' step with row i of MaskColorListView, and SelectedMaskColorKey depends on that to map the
' selected row to a dictionary key. Apply overwrites the database, saves it and reinitializes the
' main form; closing any other way asks before discarding edits.
Imports System.ComponentModel
Public Class DatabaseMaskColorsForm
    ''' <summary>
    ''' Passed to the logger by the next selection-change handler so a selection made from code is
    ''' logged as such; the handler resets it to False when it ends.
    ''' </summary>
    Private debugMaskColorListViewProgrammatic As Boolean = False
    ''' <summary>
    ''' Set when the selection handler has skipped one empty-selection notification, so that only
    ''' the first of a pair is skipped; the handler clears it again when it completes.
    ''' </summary>
    Private debugCancelDoubleListViewEvent As Boolean = False
    Private warnings As List(Of RMXGEN_Warning) = New List(Of RMXGEN_Warning)
    Private maskColorsKeyList As List(Of String)
    ''' <summary>
    ''' Working copy of the database's mask colors, keyed by mask key; nothing reaches the database
    ''' until ApplyButton_Click.
    ''' </summary>
    Private myMaskColors As Dictionary(Of String, RMXGEN_MaskColor)
    ''' <summary>
    ''' Gradient category keys in the order their rows were added to GradientCategoryListView, so a
    ''' row index there is an index into this list.
    ''' </summary>
    Private gradientCategoriesKeyList As List(Of String)
    Private myGradientCategories As Dictionary(Of String, String)
    ''' <summary>
    ''' Working copy of the resources, kept so mask key renames and deletions can rewrite the mask
    ''' IDs of resource files.
    ''' </summary>
    Private myResources As Collections.Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource) = New Collections.Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource)

    ''' <summary>
    ''' Row selected before the latest selection change, or -1 for none; used to detect the
    ''' transient empty selection.
    ''' </summary>
    Private lastSelectedMaskColorIndex As Integer = -1

    ''' <summary>
    ''' Stored in EditLabelTextBox.Tag while an inline edit is open, recording whether the key or
    ''' the name is being edited and which cell receives the new text.
    ''' </summary>
    Private Structure EditedItem
        Public editType As String
        Public item As ListViewItem.ListViewSubItem
    End Structure

    ''' <summary>
    ''' Dirty flag; it decides whether Apply writes anything and whether closing asks for
    ''' confirmation.
    ''' </summary>
    Private hasAnythingChanged As Boolean = False
    ''' <summary>
    ''' Set only by Apply just before it closes, so the Closing handler can tell an apply from a
    ''' cancel.
    ''' </summary>
    Private closingOk As Boolean = False

    Private Sub DatabaseMaskColorsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Logger.DebugStartHandler("DatabaseMaskColorsForm.MainForm_Load()", False)
        ColorScheme.ApplyFormColorScheme(Me, Program.chosenColorScheme)
        ' State is reset here because the form may be loaded after an earlier session left these
        ' fields set.
        hasAnythingChanged = False
        closingOk = False
        lastSelectedMaskColorIndex = -1
        ' Clones must exist before SetupUI, which reads myMaskColors and myGradientCategories to
        ' build the rows.
        InitiateClones()
        SetupUI()
        UpdateWarnings()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.MainForm_Load()", False)
    End Sub

    Private Sub InitiateClones()
        Logger.DebugStart("DatabaseMaskColorsForm.InitiateClones()", False)
        ' All edits go to these copies; discarding the form leaves Program.database as it was.
        myMaskColors = Program.database.CloneMaskColors()
        myGradientCategories = Program.database.CloneGradientCategories()
        myResources = Program.database.CloneResources()
        Logger.DebugEnd("DatabaseMaskColorsForm.InitiateClones()", False)
    End Sub

    Private Sub SetupUI()
        Logger.DebugStart("DatabaseMaskColorsForm.SetupUI()", False)

        ' Sorting the keys fixes the row order, and this list becomes the row-index-to-key map
        ' used by every other method.
        maskColorsKeyList = myMaskColors.Keys.ToList
        maskColorsKeyList.Sort()
        MaskColorListView.BeginUpdate()
        MaskColorListView.Items.Clear()
        ' Each row's swatch is stored in the image list under the mask key, so the list is rebuilt
        ' together with the rows.
        ColorImageList.Images.Clear()
        For Each maskKey As String In maskColorsKeyList
            Dim newItem As ListViewItem = New ListViewItem(maskKey)
            newItem.SubItems.Add(myMaskColors(maskKey).Name)
            newItem.SubItems.Add(If(myMaskColors(maskKey).Propagates, "Yes", "No"))
            ' A 16 by 16 solid swatch of the mask's color; RenameMaskKey's 20-pixel offset leaves
            ' room for it.
            Dim colorBit As New Bitmap(16, 16)
            Using graphic As Graphics = Graphics.FromImage(colorBit), brush As New SolidBrush(myMaskColors(maskKey).Color.ToColor())
                graphic.FillRectangle(brush, New Rectangle(0, 0, 16, 16))
            End Using
            ColorImageList.Images.Add(maskKey, colorBit)
            newItem.ImageKey = maskKey
            MaskColorListView.Items.Add(newItem)
        Next
        MaskColorListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        MaskColorListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
        MaskColorListView.EndUpdate()

        GradientCategoryListView.BeginUpdate()
        GradientCategoryListView.Items.Clear()
        ' Check boxes stay off until a mask is selected; MaskColorListView_SelectedIndexChanged
        ' turns them on and ticks the selected mask's categories.
        GradientCategoryListView.CheckBoxes = False
        gradientCategoriesKeyList = New List(Of String)
        ' Rows follow the dictionary's enumeration order and gradientCategoriesKeyList records
        ' that same order, so both stay aligned by index.
        For Each kvp As KeyValuePair(Of String, String) In myGradientCategories
            gradientCategoriesKeyList.Add(kvp.Key)
            GradientCategoryListView.Items.Add(kvp.Value)
        Next
        GradientCategoryListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        GradientCategoryListView.EndUpdate()

        ' Selecting the first row raises the selection handler, which enables the edit controls;
        ' the flag makes that call log as programmatic.
        If MaskColorListView.Items.Count > 0 Then
            debugMaskColorListViewProgrammatic = True
            ' Set before selecting so the handler sees a previous index of 0.
            lastSelectedMaskColorIndex = 0
            MaskColorListView.Items(0).Selected = True
        End If

        Logger.DebugEnd("DatabaseMaskColorsForm.SetupUI()", False)
    End Sub

    Private Sub UpdateWarnings()
        Logger.DebugStart("DatabaseMaskColorsForm.UpdateWarnings()", False)
        ' A new list is built on each call rather than cleared.
        warnings = New List(Of RMXGEN_Warning)
        For Each maskEntry As KeyValuePair(Of String, RMXGEN_MaskColor) In myMaskColors
            ' One Info warning per mask that has no gradient category; with three uncategorized
            ' masks the button reads "Warnings (3)".
            If maskEntry.Value.categories.Count = 0 Then
                warnings.Add(New RMXGEN_Warning("Uncategorized mask color", $"Mask colors {maskEntry.Key} has no associated color category. The color won't be randomized.", RMXGEN_Warning.Severity.Info))
            End If
        Next
        WarningButton.Text = $"Warnings ({warnings.Count})"
        ' With zero warnings the button is disabled, so the warnings form never opens empty.
        WarningButton.Enabled = warnings.Count > 0
        Logger.DebugEnd("DatabaseMaskColorsForm.UpdateWarnings()", False)
    End Sub

    Private Sub WarningButton_Click(sender As Object, e As EventArgs) Handles WarningButton.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.WarningButton_Click()", False)
        Dim wf = New DatabaseWarningsForm(warnings)
        wf.Location = Me.Location
        ' Shown non-modally with this form as owner, placed at this form's position.
        wf.Show(Me)
        Logger.DebugEndHandler("DatabaseMaskColorsForm.WarningButton_Click()", False)
    End Sub

    Private Sub EditLabelTextBox_Leave(sender As Object, e As EventArgs) Handles EditLabelTextBox.Leave
        Logger.DebugStartHandler("DatabaseMaskColorsForm.EditLabelTextBox_Leave()", False)
        ' Hiding first keeps the box from lingering while the rename, which may show a message
        ' box, runs.
        EditLabelTextBox.Visible = False
        ProcessRenameMaskKeyOrName()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.EditLabelTextBox_Leave()", False)
    End Sub

    Private Sub EditLabelTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EditLabelTextBox.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.EditLabelTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
            ' Blanks the Enter character so it is not typed into the box; KeyDown does the actual
            ' closing.
            e.KeyChar = ""
            Logger.DebugEndHandler("DatabaseMaskColorsForm.EditLabelTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    Private Sub EditLabelTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles EditLabelTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.EditLabelTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
            ' Clearing the tag first cancels the edit: hiding the focused box moves focus and
            ' raises Leave, and with no tag ProcessRenameMaskKeyOrName matches neither edit type
            ' and the rename methods skip their work.
            EditLabelTextBox.Tag = Nothing
            EditLabelTextBox.Visible = False
            Logger.DebugEndHandler("DatabaseMaskColorsForm.EditLabelTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
        End If
        If e.KeyCode = Keys.Enter Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.EditLabelTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
            ' Hiding the focused box makes it lose focus, and the Leave handler then commits the
            ' text; the tag is kept so the commit happens.
            EditLabelTextBox.Visible = False
            e.SuppressKeyPress = True
            Logger.DebugEndHandler("DatabaseMaskColorsForm.EditLabelTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    Private Sub EditLabelComboBox_Leave(sender As Object, e As EventArgs) Handles EditLabelComboBox.Leave
        Logger.DebugStartHandler("DatabaseMaskColorsForm.EditLabelComboBox_Leave()", False)
        EditLabelComboBox.Visible = False
        Logger.DebugEndHandler("DatabaseMaskColorsForm.EditLabelComboBox_Leave()", False)
    End Sub

    Private Sub EditLabelComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditLabelComboBox.SelectedIndexChanged
        ' EditPropagation clears the tag while it presets the selection, so that preset is ignored
        ' here; only a choice made by the user applies.
        If EditLabelComboBox.Tag Is Nothing Then Return
        Logger.DebugStartHandler("DatabaseMaskColorsForm.EditLabelComboBox_SelectedIndexChanged()", False)
        EditLabelComboBox.Visible = False
        ' Index 0 is the "Yes" entry and 1 is "No", matching the preset in EditPropagation.
        Select Case EditLabelComboBox.SelectedIndex
            Case 0
                ProcessEditPropagation(True)
            Case 1
                ProcessEditPropagation(False)
        End Select
        Logger.DebugEndHandler("DatabaseMaskColorsForm.EditLabelComboBox_SelectedIndexChanged()", False)
    End Sub

    Private Sub MaskColorListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MaskColorListView.MouseDoubleClick
        Dim hitTest As ListViewHitTestInfo = MaskColorListView.HitTest(e.Location)
        If hitTest.Item IsNot Nothing AndAlso hitTest.SubItem IsNot Nothing Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.MaskColorListView_MouseDoubleClick()", False)
            ' The cell index picks the editor: column 0 is the key (or the color when the icon
            ' itself was hit), 1 the name, 2 the propagation flag.
            Select Case hitTest.Item.SubItems.IndexOf(hitTest.SubItem)
                Case 0 '  Key
                    If hitTest.Location = ListViewHitTestLocations.Image Then ' Color
                        EditColor()
                    Else ' label
                        RenameMaskKey(hitTest.SubItem)
                    End If
                Case 1 '  Name
                    RenameMaskName(hitTest.SubItem)
                Case 2 '  Propagates
                    EditPropagation(hitTest.SubItem)
            End Select
            Logger.DebugEndHandler("DatabaseMaskColorsForm.MaskColorListView_MouseDoubleClick()", False)
        End If
    End Sub

    Private Sub RenameMaskKey(subItem As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseMaskColorsForm.RenameMaskKey()", False)
        ' Assumes a selected row; a double-click on a row selects it before this runs, and the
        ' button and menu callers check the selection first.
        MaskColorListView.EnsureVisible(MaskColorListView.SelectedIndices(0))
        Dim locationSizeRect As Rectangle = subItem.Bounds
        ' Subitem bounds are relative to the list view; adding its location moves the box into the
        ' coordinate space of the list view's container. The extra 20 pixels skip the 16-pixel
        ' swatch so the box covers only the key text.
        locationSizeRect.X += MaskColorListView.Location.X + 20
        locationSizeRect.Y += MaskColorListView.Location.Y + 2
        ' Width is the first column minus the same 20 pixels, so the box ends at the column's
        ' right edge.
        locationSizeRect.Width = MaskColorListView.Columns(0).Width - 20
        EditLabelTextBox.Bounds = locationSizeRect
        EditLabelTextBox.Text = subItem.Text
        Dim item As EditedItem
        item.editType = "key"
        item.item = subItem
        ' The tag records the edit type and target cell for ProcessRenameMaskKeyOrName when the
        ' box loses focus.
        EditLabelTextBox.Tag = item
        EditLabelTextBox.Visible = True
        EditLabelTextBox.BringToFront()
        ' Focus is required: a commit only happens when the box later loses focus.
        EditLabelTextBox.Focus()
        Logger.DebugEnd("DatabaseMaskColorsForm.RenameMaskKey()", False)
    End Sub

    Private Sub RenameMaskName(subItem As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseMaskColorsForm.RenameMaskName()", False)
        MaskColorListView.EnsureVisible(MaskColorListView.SelectedIndices(0))
        Dim locationSizeRect As Rectangle = subItem.Bounds
        ' Same placement as RenameMaskKey but without the swatch offset, since the name column has
        ' no image; the width is the cell's own.
        locationSizeRect.X += MaskColorListView.Location.X + 2
        locationSizeRect.Y += MaskColorListView.Location.Y + 2
        EditLabelTextBox.Bounds = locationSizeRect
        EditLabelTextBox.Text = subItem.Text
        Dim item As EditedItem
        item.editType = "name"
        item.item = subItem
        EditLabelTextBox.Tag = item
        EditLabelTextBox.Visible = True
        EditLabelTextBox.BringToFront()
        EditLabelTextBox.Focus()
        Logger.DebugEnd("DatabaseMaskColorsForm.RenameMaskName()", False)
    End Sub

    Private Sub EditPropagation(subItem As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseMaskColorsForm.EditPropagation()", False)
        MaskColorListView.EnsureVisible(MaskColorListView.SelectedIndices(0))
        Dim locationSizeRect As Rectangle = subItem.Bounds
        locationSizeRect.X += MaskColorListView.Location.X + 2
        locationSizeRect.Y += MaskColorListView.Location.Y + 2
        EditLabelComboBox.Bounds = locationSizeRect
        ' The tag is cleared while SelectedIndex is preset so SelectedIndexChanged does not treat
        ' the preset as a user choice.
        EditLabelComboBox.Tag = Nothing
        EditLabelComboBox.SelectedIndex = If(subItem.Text = "Yes", 0, 1)
        ' Storing the cell arms the handler; from now on a selection change applies the
        ' propagation.
        EditLabelComboBox.Tag = subItem
        EditLabelComboBox.Visible = True
        EditLabelComboBox.BringToFront()
        EditLabelComboBox.Focus()
        ' Dropping the list open lets one click choose Yes or No.
        EditLabelComboBox.DroppedDown = True
        Logger.DebugEnd("DatabaseMaskColorsForm.EditPropagation()", False)
    End Sub

    Private Sub EditColor()
        Logger.DebugStart("DatabaseMaskColorsForm.EditColor()", False)
        Dim maskKey As String = SelectedMaskColorKey()
        ' No selected mask means no color to start from, so nothing opens.
        If maskKey Is Nothing Then Return
        Dim CD As ColorDialog = New ColorDialog
        CD.Color = myMaskColors(maskKey).Color.ToColor
        CD.AllowFullOpen = True
        CD.FullOpen = True
        CD.AnyColor = True

        ' Only OK applies; cancelling the dialog leaves the mask untouched.
        If (CD.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            ProcessChangeMaskColor(CD.Color)
        End If
        CD.Dispose()
        Logger.DebugEnd("DatabaseMaskColorsForm.EditColor()", False)
    End Sub

    Private Function SelectedMaskColorKey() As String
        ' The first selected row is used, and the key comes from maskColorsKeyList at the same
        ' index, which depends on rows and list staying aligned. Returns Nothing when no row is
        ' selected.
        If MaskColorListView.SelectedItems.Count > 0 Then
            Dim itemIndex As Integer = MaskColorListView.SelectedIndices(0)
            Return maskColorsKeyList(itemIndex)
        Else
            Return Nothing
        End If
    End Function

    Private Sub ProcessChangeMaskColor(newColor As Color)
        Dim maskKey As String = SelectedMaskColorKey()
        ' Cancel if same color
        If newColor.R = myMaskColors(maskKey).Color.R AndAlso newColor.G = myMaskColors(maskKey).Color.G AndAlso newColor.B = myMaskColors(maskKey).Color.B Then Return
        Logger.DebugStart("DatabaseMaskColorsForm.ProcessChangeMaskColor()", False)
        Dim existingMaskKey As String = Nothing
        ' Because the unchanged case already returned, a match here is another mask with the same
        ' RGB, e.g. picking 10,20,30 when mask B already uses 10,20,30 reports B and refuses the
        ' change.
        For Each existingMask As RMXGEN_MaskColor In myMaskColors.Values()
            If newColor.R = existingMask.Color.R AndAlso newColor.G = existingMask.Color.G AndAlso newColor.B = existingMask.Color.B Then
                existingMaskKey = existingMask.key
            End If
        Next
        If existingMaskKey IsNot Nothing Then
            MessageBox.Show($"Color RGB {newColor.R},{newColor.G},{newColor.B} is already in use by mask {existingMaskKey}. Please une another color.", "Cannot change mask color", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Logger.DebugEnd("DatabaseMaskColorsForm.ProcessChangeMaskColor()", False)
            Return
        End If
        myMaskColors(maskKey).Color = New RMXGEN_Color(newColor)
        ' Visual part
        Dim colorBit As New Bitmap(16, 16)
        Using graphic As Graphics = Graphics.FromImage(colorBit), brush As New SolidBrush(myMaskColors(maskKey).Color.ToColor())
            graphic.FillRectangle(brush, New Rectangle(0, 0, 16, 16))
        End Using
        ' An image-list key cannot be replaced in place, so the old swatch is removed and a new
        ' one added under the same key.
        ColorImageList.Images.RemoveByKey(maskKey)
        ColorImageList.Images.Add(maskKey, colorBit)
        ' Removing and re-adding an image can change the list's indices, so every row's ImageKey
        ' is assigned again to rebind each row to its swatch.
        For itemIndex As Integer = 0 To maskColorsKeyList.Count - 1
            MaskColorListView.Items(itemIndex).ImageKey = maskColorsKeyList(itemIndex)
        Next
        MaskColorListView.Refresh()
        ' Finally
        hasAnythingChanged = True
        UpdateWarnings()
        Logger.DebugEnd("DatabaseMaskColorsForm.ProcessChangeMaskColor()", False)
    End Sub

    ' Editing key or label
    Private Sub ProcessRenameMaskKeyOrName()
        Logger.DebugStart("DatabaseMaskColorsForm.ProcessRenameMaskKeyOrName()", False)
        ' Dispatches on the edit type that RenameMaskKey or RenameMaskName stored in the text
        ' box's tag.
        Select Case CType(EditLabelTextBox.Tag, EditedItem).editType
            Case "key"
                ProcessRenameMaskKey()
            Case "name"
                ProcessRenameMaskName()
        End Select
        Logger.DebugEnd("DatabaseMaskColorsForm.ProcessRenameMaskKeyOrName()", False)
    End Sub

    Private Sub ProcessRenameMaskKey()
        ' The tag check skips the commit when Escape cancelled the edit.
        If MaskColorListView.SelectedItems.Count > 0 AndAlso EditLabelTextBox.Tag IsNot Nothing Then
            Dim itemIndex As Integer = MaskColorListView.SelectedIndices(0)
            Dim oldItemKey As String = SelectedMaskColorKey()
            Dim newItemKey As String = EditLabelTextBox.Text
            ' An unchanged key is not a change and leaves the dirty flag alone.
            If oldItemKey = newItemKey Then Return
            Logger.DebugStart("DatabaseMaskColorsForm.ProcessRenameMaskKey()", False)
            ' Keys must be unique; a key that is already taken is refused and the cell keeps its
            ' old text.
            If myMaskColors.ContainsKey(newItemKey) Then
                MessageBox.Show($"Mask key {newItemKey} is already in use.", "Cannot rename mask key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Logger.DebugEnd("DatabaseMaskColorsForm.ProcessRenameMaskKey()", False)
                Return
            End If
            Dim item As ListViewItem.ListViewSubItem = CType(EditLabelTextBox.Tag, EditedItem).item
            item.Text = EditLabelTextBox.Text
            ' Mask list
            myMaskColors(oldItemKey).Key = newItemKey
            myMaskColors.Add(newItemKey, myMaskColors(oldItemKey))
            myMaskColors.Remove(oldItemKey)
            ' Keeps the row-to-key map aligned; the row stays where it is and is not re-sorted.
            maskColorsKeyList(itemIndex) = newItemKey
            ' Visual part
            ColorImageList.Images.RemoveByKey(oldItemKey)
            Dim colorBit As New Bitmap(16, 16)
            Using graphic As Graphics = Graphics.FromImage(colorBit), brush As New SolidBrush(myMaskColors(newItemKey).Color.ToColor())
                graphic.FillRectangle(brush, New Rectangle(0, 0, 16, 16))
            End Using
            ColorImageList.Images.Add(newItemKey, colorBit)
            For rowIndex As Integer = 0 To maskColorsKeyList.Count - 1
                MaskColorListView.Items(rowIndex).ImageKey = maskColorsKeyList(rowIndex)
            Next
            MaskColorListView.Refresh()
            ' Resources
            For Each resourceKVP As KeyValuePair(Of String, RMXGEN_Resource) In myResources
                For Each fileKVP As KeyValuePair(Of String, RMXGEN_ResourceFile) In resourceKVP.Value.files
                    If fileKVP.Value.maskID = oldItemKey Then
                        Logger.Debug($"Resource {resourceKVP.Key}.{fileKVP.Key} -> Change mask ID from {fileKVP.Value.maskID} to {newItemKey}.")
                        fileKVP.Value.maskID = newItemKey
                    End If
                Next
            Next
            ' Finally
            hasAnythingChanged = True
            UpdateWarnings()
            Logger.DebugEnd("DatabaseMaskColorsForm.ProcessRenameMaskKey()", False)
        End If
    End Sub

    Private Sub ProcessRenameMaskName()
        If MaskColorListView.SelectedItems.Count > 0 AndAlso EditLabelTextBox.Tag IsNot Nothing Then
            Logger.DebugStart("DatabaseMaskColorsForm.ProcessRenameMaskName()", False)
            Dim itemIndex As Integer = MaskColorListView.SelectedIndices(0)
            Dim itemKey As String = SelectedMaskColorKey()
            ' Only the display name changes; the key, swatch and resource links stay as they are.
            myMaskColors(itemKey).Name = EditLabelTextBox.Text
            Dim item As ListViewItem.ListViewSubItem = CType(EditLabelTextBox.Tag, EditedItem).item
            item.Text = EditLabelTextBox.Text
            hasAnythingChanged = True
            UpdateWarnings()
            Logger.DebugEnd("DatabaseMaskColorsForm.ProcessRenameMaskName()", False)
        End If
    End Sub

    ' Cancel button with Closing
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.ButtonCancel_Click()", False)
        ' Closing without setting closingOk lets the Closing handler ask before discarding
        ' changes.
        Me.Close()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.ButtonCancel_Click()", False)
    End Sub

    ' Apply and close button
    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        Logger.DebugStartHandler($"DatabaseMaskColorsForm.ApplyButton_Click(hasAnythingChanged={hasAnythingChanged})", False)
        ' With no change nothing is written or saved; the form just closes.
        If hasAnythingChanged Then
            Program.database.OverwriteMaskColors(myMaskColors)
            Program.database.OverwriteGradientCategories(myGradientCategories)
            Program.database.OverwriteResources(myResources)
            ' The working copies replace the database's data, the database is saved, and the main
            ' form is reinitialized to show the new data.
            DatabaseHandler.SaveDatabase(Program.database)
            MainFormManager.Reinitialize()
        End If
        ' Set before Close so the Closing handler skips the discard prompt.
        closingOk = True
        Me.Close()
        Logger.DebugEndHandler($"DatabaseMaskColorsForm.ApplyButton_Click(hasAnythingChanged={hasAnythingChanged})", False)
    End Sub

    Private Sub EditMaskKeyButton_Click(sender As Object, e As EventArgs) Handles EditMaskKeyButton.Click
        If MaskColorListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.EditMaskKeyButton_Click()", False)
            ' Column 0 of the selected row is the key cell that RenameMaskKey edits.
            RenameMaskKey(MaskColorListView.Items(MaskColorListView.SelectedIndices(0)).SubItems(0))
            Logger.DebugEndHandler("DatabaseMaskColorsForm.EditMaskKeyButton_Click()", False)
        End If
    End Sub

    Private Sub RenameMaskKeyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameMaskKeyToolStripMenuItem.Click
        If MaskColorListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.RenameMaskKeyToolStripMenuItem_Click()", False)
            RenameMaskKey(MaskColorListView.Items(MaskColorListView.SelectedIndices(0)).SubItems(0))
            Logger.DebugEndHandler("DatabaseMaskColorsForm.RenameMaskKeyToolStripMenuItem_Click()", False)
        End If
    End Sub

    Private Sub EditMaskNameButton_Click(sender As Object, e As EventArgs) Handles EditMaskNameButton.Click
        If MaskColorListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.EditMaskNameButton_Click()", False)
            ' Column 1 of the selected row is the name cell that RenameMaskName edits.
            RenameMaskName(MaskColorListView.Items(MaskColorListView.SelectedIndices(0)).SubItems(1))
            Logger.DebugEndHandler("DatabaseMaskColorsForm.EditMaskNameButton_Click()", False)
        End If
    End Sub

    Private Sub RenameMaskToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameMaskToolStripMenuItem.Click
        If MaskColorListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.RenameMaskToolStripMenuItem_Click()", False)
            RenameMaskName(MaskColorListView.Items(MaskColorListView.SelectedIndices(0)).SubItems(1))
            Logger.DebugEndHandler("DatabaseMaskColorsForm.RenameMaskToolStripMenuItem_Click()", False)
        End If
    End Sub

    Private Sub EditColorButton_Click(sender As Object, e As EventArgs) Handles EditColorButton.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.EditColorButton_Click()", False)
        EditColor()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.EditColorButton_Click()", False)
    End Sub

    Private Sub EditColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditColorToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.EditColorToolStripMenuItem_Click()", False)
        EditColor()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.EditColorToolStripMenuItem_Click()", False)
    End Sub

    Private Sub PropagatesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles PropagatesCheckBox.CheckedChanged
        ' A tag is present while code sets the box to mirror the selected mask; only a click by
        ' the user edits the mask.
        If PropagatesCheckBox.Tag IsNot Nothing Then Return
        Logger.DebugStartHandler("DatabaseMaskColorsForm.PropagatesCheckBox_CheckedChanged()", False)
        ProcessEditPropagation(PropagatesCheckBox.Checked)
        Logger.DebugEndHandler("DatabaseMaskColorsForm.PropagatesCheckBox_CheckedChanged()", False)
    End Sub

    Private Sub EnablePropagationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnablePropagationToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.EnablePropagationToolStripMenuItem_Click()", False)
        ProcessEditPropagation(True)
        Logger.DebugEndHandler("DatabaseMaskColorsForm.EnablePropagationToolStripMenuItem_Click()", False)
    End Sub

    Private Sub DisablePropagationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisablePropagationToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.DisablePropagationToolStripMenuItem_Click()", False)
        ProcessEditPropagation(False)
        Logger.DebugEndHandler("DatabaseMaskColorsForm.DisablePropagationToolStripMenuItem_Click()", False)
    End Sub

    Private Sub ProcessEditPropagation(state As Boolean)
        If MaskColorListView.SelectedItems.Count > 0 Then
            Dim itemIndex As Integer = MaskColorListView.SelectedIndices(0)
            Dim maskKey As String = SelectedMaskColorKey()
            ' Setting the current value again is ignored, so it does not mark the form dirty.
            If myMaskColors(maskKey).Propagates = state Then Return
            Logger.DebugStart($"DatabaseMaskColorsForm.ProcessEditPropagation(state={state})", False)
            myMaskColors(maskKey).Propagates = state
            ' Visual 1
            PropagatesCheckBox.Tag = "editing"
            If PropagatesCheckBox.Checked <> state Then PropagatesCheckBox.Checked = state
            PropagatesCheckBox.Tag = Nothing
            ' Visual 2
            Dim subItem As ListViewItem.ListViewSubItem = MaskColorListView.Items(itemIndex).SubItems(2)
            subItem.Text = If(state, "Yes", "No")
            ' Finally
            hasAnythingChanged = True
            UpdateWarnings()
            Logger.DebugEnd($"DatabaseMaskColorsForm.ProcessEditPropagation(state={state})", False)
        End If
    End Sub

    Private Sub GradientCategoryListView_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles GradientCategoryListView.ItemCheck
        ' A tag means the handler itself is ticking rows to mirror the selected mask, so those
        ' ticks are not edits.
        If GradientCategoryListView.Tag IsNot Nothing Then Return
        If MaskColorListView.SelectedIndices.Count > 0 Then
            Logger.DebugStartHandler("DatabaseMaskColorsForm.GradientCategoryListView_ItemCheck()", False)
            Dim maskKey As String = SelectedMaskColorKey()
            ' The row index maps to a category key through gradientCategoriesKeyList, which was
            ' filled in row order.
            Dim gradientCategoryKey As String = gradientCategoriesKeyList(e.Index)
            ' NewValue is the state the row is about to take; the Contains checks stop duplicates
            ' and ignore removals of absent categories, so only real changes mark the form dirty.
            If e.NewValue = CheckState.Checked Then
                If Not myMaskColors(maskKey).categories.Contains(gradientCategoryKey) Then
                    Logger.Debug($"Mask Color {maskKey} -> Adding gradient category {gradientCategoryKey}.")
                    myMaskColors(maskKey).categories.Add(gradientCategoryKey)
                    hasAnythingChanged = True
                    UpdateWarnings()
                End If
            ElseIf e.NewValue = CheckState.Unchecked Then
                If myMaskColors(maskKey).categories.Contains(gradientCategoryKey) Then
                    Logger.Debug($"Mask Color {maskKey} -> Removing gradient category {gradientCategoryKey}.")
                    myMaskColors(maskKey).categories.Remove(gradientCategoryKey)
                    hasAnythingChanged = True
                    UpdateWarnings()
                End If
            End If
            Logger.DebugEndHandler("DatabaseMaskColorsForm.GradientCategoryListView_ItemCheck()", False)
        End If
    End Sub

    Private Sub NewMaskButton_Click(sender As Object, e As EventArgs) Handles NewMaskButton.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.NewMaskButton_Click()", False)
        NewMask()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.NewMaskButton_Click()", False)
    End Sub

    Private Sub NewMaskToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewMaskToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.NewMaskToolStripMenuItem_Click()", False)
        NewMask()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.NewMaskToolStripMenuItem_Click()", False)
    End Sub

    Private Function GetAvailableMaskKey() As String
        Logger.DebugStart("DatabaseMaskColorsForm.GetAvailableMaskKey()", False)
        Dim id = 1
        Dim start = "NewMaskColor"
        ' Counts up from 1 to the first free suffix: with NewMaskColor1 and NewMaskColor2 taken,
        ' the result is NewMaskColor3.
        While myMaskColors.ContainsKey($"{start}{id}")
            id += 1
        End While
        start = $"{start}{id}"
        Logger.DebugEnd($"DatabaseMaskColorsForm.GetAvailableMaskKey() -> {start}", False)
        Return start
    End Function

    Private Function GetAvailableMaskColor() As RMXGEN_Color
        Logger.DebugStart("DatabaseMaskColorsForm.GetAvailableMaskColor()", False)
        ' Every color in use is collected so each candidate can be checked against all masks.
        Dim colorHashList As New HashSet(Of Color)
        For Each maskColor In myMaskColors.Values
            colorHashList.Add(maskColor.Color.ToColor)
        Next
        Dim current = Color.FromArgb(255, 0, 0, 0)
        ' Walks the RGB space with R fastest, then G, then B: after 255,0,0 the next candidate is
        ' 0,1,0. With 0,0,0 and 1,0,0 in use the result is 2,0,0.
        While colorHashList.Contains(current)
            Dim nextR As Integer = current.R + 1
            Dim nextG As Integer = current.G
            Dim nextB As Integer = current.B
            If nextR > 255 Then
                nextR = 0
                nextG = nextG + 1
            End If
            If nextG > 255 Then
                nextG = 0
                nextB = nextB + 1
            End If
            ' B past 255 means all 256*256*256 colors were tried and every one is in use, so
            ' Nothing is returned.
            If nextB > 255 Then
                Logger.DebugEnd($"DatabaseMaskColorsForm.GetAvailableMaskColor() -> Nothing", False)
                Return Nothing
            End If
            current = Color.FromArgb(255, nextR, nextG, nextB)
        End While
        Logger.DebugEnd($"DatabaseMaskColorsForm.GetAvailableMaskColor() -> ({current.R},{current.G},{current.B}", False)
        Return New RMXGEN_Color(current)
    End Function

    Private Sub NewMask()
        Logger.DebugStart("DatabaseMaskColorsForm.NewMask()", False)
        Dim newKey As String = GetAvailableMaskKey()
        Dim newColor As RMXGEN_Color = GetAvailableMaskColor()
        If newColor Is Nothing Then
            MessageBox.Show("Impossible to add a new mask color. You've reached the limit of 16,777,216 colors.", "No available mask colors left")
        End If
        ProcessAddMask(newKey, newColor)
        UpdateWarnings()
        ' The new row shows the key as its text and uses the key as image key, matching the swatch
        ' that ProcessAddMask stored.
        Dim newListViewItem As ListViewItem = MaskColorListView.Items.Add(newKey, newKey)
        ' The name starts out equal to the key, as ProcessAddMask sets it, and propagation starts
        ' at "No".
        newListViewItem.SubItems.Add(newKey)
        newListViewItem.SubItems.Add("No")
        ' Selecting the new row runs the selection handler, which enables the controls for it; the
        ' flag makes that call log as programmatic.
        debugMaskColorListViewProgrammatic = True
        newListViewItem.Selected = True
        MaskColorListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        MaskColorListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
        ' Opens the name editor at once so the user can name the new mask.
        RenameMaskName(newListViewItem.SubItems(1))
        Logger.DebugEnd("DatabaseMaskColorsForm.NewMask()", False)
    End Sub

    Private Sub ProcessAddMask(key As String, color As RMXGEN_Color)
        Logger.DebugStart($"DatabaseMaskColorsForm.ProcessAddMask(key={key},color=({color.R},{color.G},{color.B}))", False)
        ' The new mask uses its key as its name and starts with no propagation.
        myMaskColors.Add(key, New RMXGEN_MaskColor(key, key, color, False))
        ' The key is appended at the end of the key list because NewMask appends its row at the
        ' end of the list view, keeping both aligned by index.
        maskColorsKeyList.Add(key)
        ' Visuals
        Dim colorBit As New Bitmap(16, 16)
        Using graphic As Graphics = Graphics.FromImage(colorBit), brush As New SolidBrush(color.ToColor())
            graphic.FillRectangle(brush, New Rectangle(0, 0, 16, 16))
        End Using
        ColorImageList.Images.Add(key, colorBit)
        ' Finally
        hasAnythingChanged = True
        Logger.DebugEnd($"DatabaseMaskColorsForm.ProcessAddMask(key={key},color=({color.R},{color.G},{color.B}))", False)

    End Sub

    Private Sub DeleteMaskButton_Click(sender As Object, e As EventArgs) Handles DeleteMaskButton.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.DeleteMaskButton_Click()", False)
        DeleteMask()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.DeleteMaskButton_Click()", False)
    End Sub

    Private Sub DeleteMaskToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteMaskToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseMaskColorsForm.DeleteMaskToolStripMenuItem_Click()", False)
        DeleteMask()
        Logger.DebugEndHandler("DatabaseMaskColorsForm.DeleteMaskToolStripMenuItem_Click()", False)
    End Sub

    Private Sub DeleteMask()
        If MaskColorListView.SelectedItems.Count > 0 Then
            Logger.DebugStart("DatabaseMaskColorsForm.DeleteMask()", False)
            ' With the confirmation box unticked the delete happens without asking; otherwise only
            ' "Yes" proceeds.
            If Not RemovalConfirmationCheckBox.Checked OrElse MessageBox.Show("Are you sure you want to delete this mask color?The mask color will be removed from all resource files associated with it.Also, the corresponding mask color will be rendered useless on mask files.", "Confirm mask color deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' The key must be read before the key list entry is removed, because
                ' SelectedMaskColorKey looks the key up by row index.
                ProcessDeleteMask(SelectedMaskColorKey())
                Dim itemIndex As Integer = MaskColorListView.SelectedIndices(0)
                ' Key list entry and row are removed at the same index so the rest stay aligned.
                maskColorsKeyList.RemoveAt(itemIndex)
                MaskColorListView.Items.RemoveAt(itemIndex)
                hasAnythingChanged = True
                UpdateWarnings()
            End If
            Logger.DebugEnd("DatabaseMaskColorsForm.DeleteMask()", False)
        End If
    End Sub

    Private Sub ProcessDeleteMask(maskKey As String)
        Logger.DebugStart($"DatabaseMaskColorsForm.ProcessDeleteMask(key={maskKey})", False)
        ' After the mask is removed, every resource file that pointed to it is set to an empty
        ' mask ID.
        myMaskColors.Remove(maskKey)
        For Each resourceKVP As KeyValuePair(Of String, RMXGEN_Resource) In myResources
            For Each fileKVP As KeyValuePair(Of String, RMXGEN_ResourceFile) In resourceKVP.Value.files
                If fileKVP.Value.maskID = maskKey Then
                    Logger.Debug($"Resource {resourceKVP.Key}.{fileKVP.Key} -> Change mask ID from {fileKVP.Value.maskID} to empty.")
                    fileKVP.Value.maskID = ""
                End If
            Next
        Next
        Logger.DebugEnd($"DatabaseMaskColorsForm.ProcessDeleteMask(key={maskKey})", False)
    End Sub

    Private Sub DatabaseMaskColorsForm_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Logger.DebugStartHandler($"DatabaseMaskColorsForm.DatabaseMaskColorsForm_Closing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)
        ' Asks only when the close was not an apply and something changed; answering "No" cancels
        ' the close and keeps the edits.
        If Not closingOk AndAlso hasAnythingChanged AndAlso MessageBox.Show("Are you sure you want to cancel any change you've made?", "Cancel all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            e.Cancel = True
        End If
        Logger.DebugEndHandler($"DatabaseMaskColorsForm.DatabaseMaskColorsForm_Closing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)
        ' Reset after every attempt so a later close is checked again.
        closingOk = False
    End Sub

    Private Sub MaskColorListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MaskColorListView.SelectedIndexChanged
        Dim hasSelectedItem As Boolean = MaskColorListView.SelectedIndices.Count > 0
        If hasSelectedItem Then
            Logger.DebugStartHandler($"DatabaseMaskColorsForm.MaskColorListView_SelectedIndexChanged(index={MaskColorListView.SelectedIndices(0)})", debugMaskColorListViewProgrammatic)
        Else
            ' Changing from one row to another raises this handler twice, first with an empty
            ' selection. When a row was selected before, the first empty notification is skipped
            ' once, so the controls are not disabled and re-enabled in between.
            If lastSelectedMaskColorIndex > -1 And Not debugCancelDoubleListViewEvent Then
                debugCancelDoubleListViewEvent = True
                Return
            Else
                Logger.DebugStartHandler($"DatabaseMaskColorsForm.MaskColorListView_SelectedIndexChanged(index=Nothing)", debugMaskColorListViewProgrammatic)
            End If
        End If
        ' Remembers the current row, or -1 for none, for the next notification.
        lastSelectedMaskColorIndex = If(hasSelectedItem, MaskColorListView.SelectedIndices(0), -1)
        ' Enabling and disabling controls
        RenameMaskKeyToolStripMenuItem.Enabled = hasSelectedItem
        RenameMaskToolStripMenuItem.Enabled = hasSelectedItem
        EditColorToolStripMenuItem.Enabled = hasSelectedItem
        DeleteMaskToolStripMenuItem.Enabled = hasSelectedItem
        EditPropagationToolStripMenuItem.Enabled = hasSelectedItem
        EditMaskKeyButton.Enabled = hasSelectedItem
        EditMaskNameButton.Enabled = hasSelectedItem
        EditColorButton.Enabled = hasSelectedItem
        DeleteMaskButton.Enabled = hasSelectedItem
        PropagatesCheckBox.Enabled = hasSelectedItem
        ' Gradients
        If hasSelectedItem Then
            Dim maskKey As String = SelectedMaskColorKey()
            ' Only the propagation menu entry that would change the value is enabled.
            EnablePropagationToolStripMenuItem.Enabled = Not myMaskColors(maskKey).Propagates
            DisablePropagationToolStripMenuItem.Enabled = myMaskColors(maskKey).Propagates
            ' Under the tag, mirroring the flag into the check box does not count as an edit.
            PropagatesCheckBox.Tag = "editing"
            PropagatesCheckBox.Checked = myMaskColors(maskKey).Propagates
            PropagatesCheckBox.Tag = Nothing
            ' Under the tag, ticking the category rows to match the mask is ignored by
            ' GradientCategoryListView_ItemCheck.
            GradientCategoryListView.Tag = "editing"
            GradientCategoryListView.BeginUpdate()
            GradientCategoryListView.CheckBoxes = True
            For itemIndex As Integer = 0 To gradientCategoriesKeyList.Count - 1
                ' A row is ticked when the selected mask's categories contain the key at the same
                ' index.
                GradientCategoryListView.Items(itemIndex).Checked = myMaskColors(maskKey).categories.Contains(gradientCategoriesKeyList(itemIndex))
            Next
            GradientCategoryListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
            GradientCategoryListView.EndUpdate()
            GradientCategoryListView.Tag = Nothing
        Else
            EnablePropagationToolStripMenuItem.Enabled = False
            DisablePropagationToolStripMenuItem.Enabled = False
            GradientCategoryListView.Tag = "editing"
            GradientCategoryListView.BeginUpdate()
            ' With no mask selected the check boxes are hidden and all ticks cleared, so no
            ' category row can be edited.
            GradientCategoryListView.CheckBoxes = False
            For itemIndex As Integer = 0 To gradientCategoriesKeyList.Count - 1
                GradientCategoryListView.Items(itemIndex).Checked = False
            Next
            GradientCategoryListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
            GradientCategoryListView.EndUpdate()
            GradientCategoryListView.Tag = Nothing
        End If
        Logger.DebugEndHandler($"DatabaseMaskColorsForm.MaskColorListView_SelectedIndexChanged()", debugMaskColorListViewProgrammatic)
        debugMaskColorListViewProgrammatic = False
        debugCancelDoubleListViewEvent = False
    End Sub

    Private Sub EditLabelTextBox_TextChanged(sender As Object, e As EventArgs) Handles EditLabelTextBox.TextChanged

    End Sub
End Class
