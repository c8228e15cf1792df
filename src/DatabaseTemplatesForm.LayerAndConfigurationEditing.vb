' Handles in-place editing for three lists on the form: the layers of the selected template, the
' template configurations, and the available templates. A Display...EditionTextBox method lays a
' text box over the clicked list cell and stores an EditedItem in its Tag. The matching
' Process...Edition method later reads that Tag, checks the trimmed text, writes it into
' myTemplates or myTemplateConfigurations, and copies it back into the cell. Key renames replace
' the dictionary entry and also patch the ordered key list, which must stay index-aligned with its
' ListView, and any resource file references. Most edits set hasAnythingChanged, and
' GetFreeTemplateLocation picks the free spot nearest the origin for a template inside a
' configuration.
Partial Public Class DatabaseTemplatesForm
    Inherits System.Windows.Forms.Form

    ' Codetrigger

    ' Layer part handling
    Private Sub StartLayerDescriptionEdition(item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartLayerDescriptionEdition()", False)
        ' Column 2 of the layer list holds the description; the shared helper records
        ' "description" as the edit type in the text box Tag.
        DisplayLayerEditionTextBox(item, 2, "description")
        Logger.DebugEnd("DatabaseTemplatesForm.StartLayerDescriptionEdition()", False)
    End Sub
    Private Sub ProcessLayerKeyEdition()
        ' And evaluates both checks, so both selection helpers always run; the body only runs when
        ' a template and a layer are selected.
        If IsAnyTemplateSelected() And IsAnyLayerSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessLayerKeyEdition()", False)
            ' The sub-item being edited comes from the EditedItem stored in the text box Tag when
            ' the editor was shown, so this must run after the text box was displayed.
            Dim item = DirectCast(LayerEditTextBox.Tag, EditedItem).item

            Dim selectedTemplateIndex = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey = Me.SelectedTemplateKey()
            Dim selectedIndex = SelectedLayerIndex()
            Dim selectedLayerKey = SelectedLayer()
            Dim newKey = Trim(LayerEditTextBox.Text)

            ' Sanity checks and user information
            If String.IsNullOrEmpty(newKey) Then
                MessageBox.Show("Layer key cannot be left empty.", "Incorrect layer key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Logger.DebugEnd("DatabaseTemplatesForm.ProcessLayerKeyEdition()", False)
                Exit Sub
            ElseIf newKey = selectedLayerKey Then
                Logger.DebugEnd("DatabaseTemplatesForm.ProcessLayerKeyEdition()", False)
                Exit Sub
            ElseIf myTemplates(selectedTemplateKey).Layers.ContainsKey(newKey) Then
                MessageBox.Show($"Layer key {newKey} is already in use.", "Cannot edit layer key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Logger.DebugEnd("DatabaseTemplatesForm.ProcessLayerKeyEdition()", False)
                Exit Sub
            End If

            ' Get needed items
            Dim myTemplate = SelectedTemplate()
            Dim myLayer = myTemplate.Layers(selectedLayerKey)

            ' Replace layer key for myTemplate.Layers
            myLayer.Key = newKey
            ' Add comes before Remove; the duplicate check above guarantees newKey is absent, so
            ' Add cannot throw here.
            myTemplate.Layers.Add(newKey, CType(myLayer.Clone, RMXGEN_Layer))
            myTemplate.Layers.Remove(selectedLayerKey)

            ' Replace layer key in myTemplate.LayerOrder
            myTemplate.LayerOrder(selectedIndex) = newKey

            ' Update resource key as well (for correct reference in attribution)
            For Each resource In myResources.Values
                ' Only files bound to this template are retargeted, because layer keys are unique
                ' per template and another template may have a layer with the same old key.
                For Each resourceFile In resource.Files.Values
                    If resourceFile.Template = selectedTemplateKey AndAlso resourceFile.Layer = selectedLayerKey Then resourceFile.Layer = newKey
                Next
            Next

            ' Update the displayed value
            item.Text = newKey

            'Ensure saving works
            hasAnythingChanged = True : UpdateWarnings()
        End If
        Logger.DebugEnd("DatabaseTemplatesForm.ProcessLayerKeyEdition()", False)
    End Sub
    ''' <summary>
    ''' The index parameter is not read; the new part comes from the combo box's selected item, and
    ''' a null SelectedItem would fail on ToString.
    ''' </summary>
    Private Sub ProcessLayerPartEdition(index As Integer)
        If IsAnyTemplateSelected() And IsAnyLayerSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessLayerPartEdition()", False)

            ' Get modified part
            Dim selectedTemplateIndex = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey = Me.SelectedTemplateKey()
            Dim selectedLayerIndex = Me.SelectedLayerIndex()
            Dim selectedLayerKey = SelectedLayer()
            Dim selectedPart = LayerEditComboBox.SelectedItem.ToString

            ' A layer with no part yet always takes the new value; otherwise the write, cell
            ' refresh and change flag are skipped when the part is unchanged.
            If (myTemplates(selectedTemplateKey).Layers(selectedLayerKey).AssociatedPart Is Nothing) OrElse
                    (Not myTemplates(selectedTemplateKey).Layers(selectedLayerKey).AssociatedPart = selectedPart) Then

                ' Change the template value only if it's different than the current one
                myTemplates(selectedTemplateKey).Layers(selectedLayerKey).AssociatedPart = selectedPart

                ' Update the displayed value
                LayerOrderListView.Items(selectedLayerIndex).SubItems(1).Text = selectedPart

                'Ensure saving works
                hasAnythingChanged = True : UpdateWarnings()
            End If

            Logger.DebugEnd("DatabaseTemplatesForm.ProcessLayerPartEdition()", False)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the key edit, any text is accepted here, including an empty description after
    ''' trimming.
    ''' </summary>
    Private Sub ProcessLayerDescriptionEdition()
        If IsAnyTemplateSelected() And IsAnyLayerSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessLayerDescriptionEdition()", False)
            Dim item = DirectCast(LayerEditTextBox.Tag, EditedItem).item

            Dim selectedTemplateIndex = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey = Me.SelectedTemplateKey()
            Dim selectedLayerIndex = Me.SelectedLayerIndex()
            Dim selectedLayerKey = SelectedLayer()
            Dim newDescription = Trim(LayerEditTextBox.Text)

            ' Change the template value
            myTemplates(selectedTemplateKey).Layers(selectedLayerKey).Description = newDescription

            ' Update the displayed value
            item.Text = newDescription

            'Ensure saving works
            hasAnythingChanged = True : UpdateWarnings()

            Logger.DebugEnd("DatabaseTemplatesForm.ProcessLayerDescriptionEdition()", False)
        End If
    End Sub
    ''' <summary>
    ''' Moving to the same index does nothing; otherwise the layer is removed and reinserted at
    ''' nextIndex, counted after the removal.
    ''' </summary>
    Private Sub ProcessLayerMove(currentIndex As Integer, nextIndex As Integer)
        If Not currentIndex = nextIndex Then
            Logger.DebugStart($"DatabaseTemplatesForm.ProcessLayerMove(currentIndex={currentIndex}, nextIndex={nextIndex})", False)

            Dim myTemplate = SelectedTemplate()
            Dim selectedLayerKey = myTemplate.LayerOrder(currentIndex)
            ' Example: order [A, B, C] with currentIndex 0 and nextIndex 2 becomes [B, C] and then
            ' [B, C, A]; the ListView items below are moved the same way so both stay aligned.
            myTemplate.LayerOrder.RemoveAt(currentIndex)
            myTemplate.LayerOrder.Insert(nextIndex, selectedLayerKey)

            ' The ListViewItem is kept before removal so the same object, with its sub-items, is
            ' reinserted instead of being rebuilt.
            Dim item = LayerOrderListView.Items(currentIndex)

            ' Both markers are set only for the span of the list change and are reset afterwards,
            ' so code that reads them sees them set only while this move is in progress.
            codeTriggerLayerOrderListView = True
            LayerOrderListView.Tag = "NoRefresh"
            LayerOrderListView.BeginUpdate()

            LayerOrderListView.Items.RemoveAt(currentIndex)
            LayerOrderListView.Items.Insert(nextIndex, item)
            ' Selecting the moved row keeps it as the current layer, so a following move starts
            ' from its new index.
            LayerOrderListView.Items(nextIndex).Selected = True
            LayerOrderListView.EnsureVisible(nextIndex)
            LayerOrderListView.EndUpdate()
            LayerOrderListView.Tag = Nothing
            codeTriggerLayerOrderListView = False

            'Ensure saving works
            hasAnythingChanged = True
            Logger.DebugEnd($"DatabaseTemplatesForm.ProcessLayerMove(currentIndex={currentIndex}, nextIndex={nextIndex})", False)
        End If
    End Sub
    ''' <summary>
    ''' Removal relies on the layer key and ListView index read before anything is deleted; both
    ''' collections are checked first, so a missing key is not an error.
    ''' </summary>
    Private Sub ProcessLayerRemoval()
        Dim selectedElement = SelectedLayer()
        Dim selected = SelectedLayerIndex()

        Dim myTemplate = SelectedTemplate()

        ' Remove the element from the collection
        If myTemplate.Layers.ContainsKey(selectedElement) Then
            myTemplate.Layers.Remove(selectedElement)
        End If
        If myTemplate.LayerOrder.Contains(selectedElement) Then
            myTemplate.LayerOrder.Remove(selectedElement)
        End If
        Dim selectedTemplateKey = Me.SelectedTemplateKey()
        For Each resource In myResources.Values
            For Each item In resource.Files.Values
                ' Resource files of this template that pointed at the removed layer are left with
                ' no layer rather than a dangling key.
                If item.Template = selectedTemplateKey AndAlso item.Layer = selectedElement Then item.Layer = Nothing
            Next
        Next

        ' Remove from listviews
        LayerOrderListView.Items.RemoveAt(selected)
        ' Selection moves to the row that took the removed one's place, or to the new last row:
        ' removing index 2 of 3 leaves 2 rows, so index 1 is selected; nothing is selected when
        ' the list becomes empty.
        If selected < LayerOrderListView.Items.Count Then
            ' Select the next element available
            LayerOrderListView.Items(selected).Selected = True
        ElseIf LayerOrderListView.Items.Count > 0 Then
            LayerOrderListView.Items(selected - 1).Selected = True
        End If
    End Sub


    ' Template configuration handling
    Private Function GetAvailableTemplateConfigurationKey() As String
        ' Returns the first unused name of the form NewConfigN, starting at 1; if only NewConfig2
        ' exists, NewConfig1 is returned, and if NewConfig1 and NewConfig2 both exist, NewConfig3
        ' is returned.
        Dim templateConfigurationKey = "NewConfig"
        Dim i = 1
        While myTemplateConfigurations.ContainsKey($"{templateConfigurationKey}{i}")
            i += 1
        End While
        templateConfigurationKey = $"{templateConfigurationKey}{i}"
        Return templateConfigurationKey
    End Function
    ''' <summary>
    ''' Precondition: a configuration row must be selected, since SelectedIndices(0) is read to
    ''' scroll it into view.
    ''' </summary>
    Private Sub DisplayTemplateConfigurationEditionTextBox(item As ListViewItem.ListViewSubItem, columnIndex As Integer, editType As String)
        Logger.DebugStart("DatabaseTemplatesForm.DisplayTemplateConfigurationEditionTextBox()", False)

        ' Show the TextBox at the appropriate position
        TemplateConfigurationListView.EnsureVisible(TemplateConfigurationListView.SelectedIndices(0))
        Dim rect As Rectangle = item.Bounds()
        ' Sub-item bounds are relative to the ListView, so the ListView location is added to place
        ' the text box in the parent's coordinates, offset by 2 pixels.
        rect.X += TemplateConfigurationListView.Location.X + 2
        rect.Y += TemplateConfigurationListView.Location.Y + 2
        ' The width is taken from the column instead of the sub-item, which keeps the editor
        ' aligned with the column header.
        rect.Width = TemplateConfigurationListView.Columns(columnIndex).Width
        TemplateConfigurationEditTextBox.Bounds = rect

        ' Disable line wrapping
        TemplateConfigurationEditTextBox.WordWrap = False

        ' Populate textbox content
        TemplateConfigurationEditTextBox.Text = item.Text

        ' The Tag lets the later Process...Edition method find the cell to update and which field
        ' was edited.
        Dim tag As New EditedItem With {
            .item = item,
            .editType = editType
        }
        TemplateConfigurationEditTextBox.Tag = tag
        TemplateConfigurationEditTextBox.Visible = True
        TemplateConfigurationEditTextBox.BringToFront()
        ' Focus goes to the text box so the user can type at once; the edit is processed later,
        ' outside this method.
        TemplateConfigurationEditTextBox.Focus()

        Logger.DebugEnd("DatabaseTemplatesForm.DisplayTemplateConfigurationEditionTextBox()", False)
    End Sub
    Private Sub DisplayTemplateConfigurationMultilineEditionTextBox(item As ListViewItem.ListViewSubItem, columnIndex As Integer, editType As String)
        Logger.DebugStart("DatabaseTemplatesForm.DisplayTemplateConfigurationEditionTextBox()", False)

        ' Show the TextBox at the appropriate position.
        TemplateConfigurationListView.EnsureVisible(TemplateConfigurationListView.SelectedIndices(0))
        Dim rect As Rectangle = item.Bounds()
        rect.X += TemplateConfigurationListView.Location.X + 2
        rect.Y += TemplateConfigurationListView.Location.Y + 2
        ' Limit the dimension to the current windows, so scroll bar are displayed in the text box.
        Dim maxWidth = TemplateConfigurationListView.Location.X + TemplateConfigurationListView.Width - rect.X
        rect.Width = Math.Min(TemplateConfigurationListView.Columns(columnIndex).Width, maxWidth)
        TemplateConfigurationEditTextBox.Bounds = rect

        ' Enable line wrapping
        TemplateConfigurationEditTextBox.WordWrap = True

        ' Populate textbox content
        TemplateConfigurationEditTextBox.Text = item.Text

        ' For multi-lines, adjust height based on content
        Using g As Graphics = TemplateConfigurationEditTextBox.CreateGraphics()
            ' The text is measured wrapped at the box width, so a long description gets a taller
            ' box, plus the vertical margin, rather than being clipped to one row.
            Dim stringDimension = g.MeasureString(TemplateConfigurationEditTextBox.Text, TemplateConfigurationEditTextBox.Font, TemplateConfigurationEditTextBox.Width)
            TemplateConfigurationEditTextBox.Height = CInt(stringDimension.Height) + TemplateConfigurationEditTextBox.Margin.Vertical
        End Using

        Dim tag As New EditedItem With {
            .item = item,
            .editType = editType
        }
        TemplateConfigurationEditTextBox.Tag = tag
        TemplateConfigurationEditTextBox.Visible = True
        TemplateConfigurationEditTextBox.BringToFront()
        TemplateConfigurationEditTextBox.Focus()

        Logger.DebugEnd("DatabaseTemplatesForm.DisplayTemplateConfigurationEditionTextBox()", False)
    End Sub
    Private Sub TriggerNewTemplateConfiguration()
        Logger.DebugStart("DatabaseTemplatesForm.TriggerNewTemplateConfiguration()", False)

        Dim configurationKey = GetAvailableTemplateConfigurationKey()
        ' The generated key is used as both key and name of the new configuration.
        myTemplateConfigurations.Add(configurationKey, New RMXGEN_TemplateConfiguration(configurationKey, configurationKey))
        UpdateTemplateConfigurationList()

        ' The new key is not always last: a dictionary fills a slot freed by a rename or removal.
        TemplateConfigurationListView.Items(templateConfigurationKeyList.IndexOf(configurationKey)).Selected = True

        'Ensure saving works
        hasAnythingChanged = True
        UpdateWarnings()

        ' The new row is opened at once in the key editor so the generated name can be replaced.
        StartTemplateConfigurationKeyEdition(TemplateConfigurationListView.SelectedItems(0).SubItems(0))

        Logger.DebugEnd("DatabaseTemplatesForm.TriggerNewTemplateConfiguration()", False)
    End Sub
    Private Sub TriggerDuplicateTemplateConfiguration()
        If IsAnyTemplateConfigurationSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.TriggerDuplicateTemplateConfiguration()", False)

            ' The selected configuration is cloned, so later edits to the copy do not affect the
            ' original entry.
            Dim newConfig As RMXGEN_TemplateConfiguration = DirectCast(SelectedTemplateConfiguration.Clone(), RMXGEN_TemplateConfiguration)

            Dim configurationKey = GetAvailableTemplateConfigurationKey()
            ' The clone is stored under a fresh generated key, then opened for a key rename like a
            ' new configuration.
            myTemplateConfigurations.Add(configurationKey, newConfig)
            UpdateTemplateConfigurationList()

            TemplateConfigurationListView.Items(templateConfigurationKeyList.IndexOf(configurationKey)).Selected = True

            'Ensure saving works
            hasAnythingChanged = True
            UpdateWarnings()

            StartTemplateConfigurationKeyEdition(TemplateConfigurationListView.SelectedItems(0).SubItems(0))

            Logger.DebugEnd("DatabaseTemplatesForm.TriggerDuplicateTemplateConfiguration()", False)
        End If
    End Sub
    Private Sub TriggerEditTemplateConfigurationKey()
        If IsAnyTemplateConfigurationSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.TriggerEditTemplateConfigurationKey()", False)
            StartTemplateConfigurationKeyEdition(TemplateConfigurationListView.SelectedItems(0).SubItems(0))
            Logger.DebugEnd("DatabaseTemplatesForm.TriggerEditTemplateConfigurationKey()", False)
        End If
    End Sub
    Private Sub TriggerEditTemplateConfigurationName()
        If IsAnyTemplateConfigurationSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.TriggerEditTemplateConfigurationName()", False)
            StartTemplateConfigurationNameEdition(TemplateConfigurationListView.SelectedItems(0).SubItems(1))
            Logger.DebugEnd("DatabaseTemplatesForm.TriggerEditTemplateConfigurationName()", False)
        End If
    End Sub
    Private Sub TriggerEditTemplateConfigurationDescription()
        If IsAnyTemplateConfigurationSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.TriggerEditTemplateConfigurationDescription()", False)
            StartTemplateConfigurationDescriptionEdition(TemplateConfigurationListView.SelectedItems(0).SubItems(2))
            Logger.DebugEnd("DatabaseTemplatesForm.TriggerEditTemplateConfigurationDescription()", False)
        End If
    End Sub
    Private Sub TriggerRemoveTemplateConfiguration()
        If IsAnyTemplateConfigurationSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.TriggerRemoveTemplateConfiguration()", False)
            ' When the confirmation check box is cleared, OrElse skips the dialog and the
            ' configuration is removed at once.
            If (Not RemovalConfirmationCheckBox.Checked OrElse
                MessageBox.Show("Are you sure you want to delete this template configuration? You will have to setup the configuration from scratch if you need it again.", "Confirm template configuration deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then

                ' The change flag is set only when the removal actually happens.
                ProcessTemplateConfigurationRemoval()

                'Ensure saving works
                hasAnythingChanged = True
                UpdateWarnings()
            End If
            Logger.DebugEnd("DatabaseTemplatesForm.TriggerRemoveTemplateConfiguration()", False)
        End If
    End Sub
    Private Sub StartTemplateConfigurationKeyEdition(item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartLayerKeyEdition()", False)
        ' The configuration list uses column 0 for the key, 1 for the name and 2 for the
        ' description.
        DisplayTemplateConfigurationEditionTextBox(item, 0, "key")
        Logger.DebugEnd("DatabaseTemplatesForm.StartLayerKeyEdition()", False)
    End Sub
    Private Sub StartTemplateConfigurationNameEdition(item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartLayerKeyEdition()", False)
        DisplayTemplateConfigurationEditionTextBox(item, 1, "name")
        Logger.DebugEnd("DatabaseTemplatesForm.StartLayerKeyEdition()", False)
    End Sub
    Private Sub StartTemplateConfigurationDescriptionEdition(item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartLayerKeyEdition()", False)
        ' Descriptions get the wrapping, height-adjusted editor; key and name use the single-line
        ' one.
        DisplayTemplateConfigurationMultilineEditionTextBox(item, 2, "description")
        Logger.DebugEnd("DatabaseTemplatesForm.StartLayerKeyEdition()", False)
    End Sub
    Private Sub ProcessTemplateConfigurationKeyEdition()
        If (IsAnyTemplateConfigurationSelected()) Then
            Dim selectedConfigIdx As Integer = SelectedTemplateConfigurationIndex()
            ' The old key is read from templateConfigurationKeyList, whose order matches the
            ' ListView rows.
            Dim selectedConfigKey As String = templateConfigurationKeyList(selectedConfigIdx)
            Dim newKey = Trim(TemplateConfigurationEditTextBox.Text)
            ' An unchanged key exits before the empty and duplicate checks, so no message is shown
            ' and nothing is logged.
            If selectedConfigKey = newKey Then Exit Sub

            Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateConfigurationKeyEdition()", False)

            ' Sanity checks and user information
            If String.IsNullOrEmpty(newKey) Then
                MessageBox.Show("Template configuration key cannot be left empty.", "Incorrect template configuration key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateConfigurationKeyEdition()", False)
                Exit Sub
            ElseIf myTemplateConfigurations.ContainsKey(newKey) Then
                MessageBox.Show($"Template configuration key {newKey} is already in use.", "Cannot edit template configuration key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateConfigurationKeyEdition()", False)
                Exit Sub
            End If

            ' The cell text changes only after both checks pass, so a rejected key leaves the old
            ' text shown.
            Dim item = DirectCast(TemplateConfigurationEditTextBox.Tag, EditedItem).item
            ' Update the displayed value
            item.Text = newKey

            Dim myConfig As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()

            ' Replace config key for myTemplateConfigurations and templateConfigurationKeyList
            myTemplateConfigurations.Add(newKey, CType(myConfig.Clone, RMXGEN_TemplateConfiguration))
            myTemplateConfigurations.Remove(selectedConfigKey)
            templateConfigurationKeyList(selectedConfigIdx) = newKey

            'Ensure saving works
            hasAnythingChanged = True
            UpdateWarnings()
            Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateConfigurationKeyEdition()", False)
        End If
    End Sub
    Private Sub ProcessTemplateConfigurationNameEdition()
        If IsAnyTemplateConfigurationSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateConfigurationNameEdition()", False)
            Dim item = DirectCast(TemplateConfigurationEditTextBox.Tag, EditedItem).item

            Dim config = SelectedTemplateConfiguration()
            Dim newName = Trim(TemplateConfigurationEditTextBox.Text)
            ' An empty name is rejected with a message and both the configuration and the cell
            ' keep the old name.
            If String.IsNullOrEmpty(newName) Then
                MessageBox.Show("Template configuration name cannot be left empty.", "Incorrect template configuration name", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Change the value
                config.Name = newName

                ' Update the displayed value
                item.Text = newName

                'Ensure saving works
                hasAnythingChanged = True
                UpdateWarnings()
            End If
            Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateConfigurationNameEdition()", False)
        End If
    End Sub
    Private Sub ProcessTemplateConfigurationDescriptionEdition()
        If IsAnyTemplateConfigurationSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateConfigurationDescriptionEdition()", False)
            Dim item = DirectCast(TemplateConfigurationEditTextBox.Tag, EditedItem).item

            Dim selectedConfig = SelectedTemplateConfiguration()
            ' An empty description is accepted and stored.
            Dim newDescription = Trim(TemplateConfigurationEditTextBox.Text)
            ' Change the template value
            selectedConfig.Description = newDescription

            ' Update the displayed value
            item.Text = newDescription

            'Ensure saving works
            hasAnythingChanged = True
            UpdateWarnings()

            Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateConfigurationDescriptionEdition()", False)
        End If
    End Sub
    Private Sub ProcessTemplateConfigurationRemoval()
        ' The removal uses one index for both templateConfigurationKeyList and the ListView, which
        ' requires the two to be in the same order.
        Dim selectedConfigIdx As Integer = SelectedTemplateConfigurationIndex()
        Dim selectedConfigKey As String = templateConfigurationKeyList(selectedConfigIdx)
        templateConfigurationKeyList.RemoveAt(selectedConfigIdx)

        If myTemplateConfigurations.ContainsKey(selectedConfigKey) Then myTemplateConfigurations.Remove(selectedConfigKey)
        ' Any saved data kept under the same key is dropped along with the configuration.
        If savedTemplateConfigurationData.ContainsKey(selectedConfigKey) Then savedTemplateConfigurationData.Remove(selectedConfigKey)

        TemplateConfigurationListView.Items.RemoveAt(selectedConfigIdx)
        ' Selection follows the same rule as layer removal: the next row if there is one, else the
        ' new last row, else nothing.
        If selectedConfigIdx < TemplateConfigurationListView.Items.Count Then
            TemplateConfigurationListView.Items(selectedConfigIdx).Selected = True
        ElseIf TemplateConfigurationListView.Items.Count > 0 Then
            TemplateConfigurationListView.Items(selectedConfigIdx - 1).Selected = True
        End If

        ' Action buttons and the available-template list are refreshed because both depend on the
        ' set of configurations.
        UpdateTemplateConfigurationActions()
        UpdateAvailableTemplateList()
    End Sub


    ' Available template handling
    Private Sub DisplayAvailableTemplateEditionTextBox(item As ListViewItem.ListViewSubItem, columnIndex As Integer, editType As String)
        Logger.DebugStart("DatabaseTemplatesForm.DisplayAvailableTemplateEditionTextBox()", False)

        ' Show the TextBox at the appropriate position
        AvailableTemplatesListView.EnsureVisible(AvailableTemplatesListView.SelectedIndices(0))
        Dim rect As Rectangle = item.Bounds()
        rect.X += AvailableTemplatesListView.Location.X + 2
        rect.Y += AvailableTemplatesListView.Location.Y + 2
        rect.Width = AvailableTemplatesListView.Columns(columnIndex).Width
        AvailableTemplateEditTextBox.Bounds = rect

        ' Populate textbox content
        AvailableTemplateEditTextBox.Text = item.Text

        Dim tag As New EditedItem With {
            .item = item,
            .editType = editType
        }
        AvailableTemplateEditTextBox.Tag = tag
        AvailableTemplateEditTextBox.Visible = True
        AvailableTemplateEditTextBox.BringToFront()
        AvailableTemplateEditTextBox.Focus()

        Logger.DebugEnd("DatabaseTemplatesForm.DisplayAvailableTemplateEditionTextBox()", False)
    End Sub
    ''' <summary>
    ''' Returns the top-left point for templateKey in config that overlaps no other template and is
    ''' nearest the origin, falling back to (0, 0). Pass ignoreSelf when the template is already in
    ''' config, so its own rectangle is neither used as an anchor nor tested for overlap.
    ''' </summary>
    Private Function GetFreeTemplateLocation(config As RMXGEN_TemplateConfiguration, templateKey As String, Optional ignoreSelf As Boolean = False) As RMXGEN_XY
        Dim selectedTemplate As RMXGEN_Template = myTemplates(templateKey)
        ' The rectangle only supplies the template size; candidates copy this size at different
        ' corners.
        Dim selectedRectangle As Rectangle = New Rectangle(0, 0, myTemplates(templateKey).Dimension.X, myTemplates(templateKey).Dimension.Y)
        ' Identify possible positions
        Dim possiblePositions As New HashSet(Of Rectangle)
        ' The origin is always a candidate, so an empty configuration yields (0, 0).
        possiblePositions.Add(New Rectangle(0, 0, selectedRectangle.Width, selectedRectangle.Height))
        For Each myTemplate In config.Templates.Keys
            If ignoreSelf AndAlso myTemplate = templateKey Then Continue For
            Dim templateRectangle As Rectangle = config.TemplateRectangle(myTemplates, myTemplate)
            Dim intersection As Rectangle = New Rectangle(0, 0, selectedRectangle.Width, selectedRectangle.Height)

            ' For each placed template, candidates align the new rectangle's edges with that
            ' template's edges: flush on the X axis, flush on the Y axis, and at the corners and
            ' sides around it.
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X - selectedRectangle.Width, 0), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X, 0), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X + templateRectangle.Width - selectedRectangle.Width, 0), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X + templateRectangle.Width, 0), selectedRectangle.Size))

            possiblePositions.Add(New Rectangle(New Point(0, templateRectangle.Y - selectedRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(0, templateRectangle.Y), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(0, templateRectangle.Y + templateRectangle.Height - selectedRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(0, templateRectangle.Y + templateRectangle.Height), selectedRectangle.Size))

            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X - selectedRectangle.Width, templateRectangle.Y - selectedRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X, templateRectangle.Y - selectedRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X - selectedRectangle.Width, templateRectangle.Y), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X + templateRectangle.Width - selectedRectangle.Width, templateRectangle.Y - selectedRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X + templateRectangle.Width, templateRectangle.Y - selectedRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X + templateRectangle.Width, templateRectangle.Y), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X - selectedRectangle.Width, templateRectangle.Y + templateRectangle.Height - selectedRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X - selectedRectangle.Width, templateRectangle.Y + templateRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X, templateRectangle.Y + templateRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X + templateRectangle.Width, templateRectangle.Y + templateRectangle.Height - selectedRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X + templateRectangle.Width - selectedRectangle.Width, templateRectangle.Y + templateRectangle.Height), selectedRectangle.Size))
            possiblePositions.Add(New Rectangle(New Point(templateRectangle.X + templateRectangle.Width, templateRectangle.Y + templateRectangle.Height), selectedRectangle.Size))
        Next

        ' Sort all possible positions based on proximity to the upperleft point
        Dim sortedList As New Dictionary(Of Double, Rectangle)
        For Each testPosition As Rectangle In possiblePositions
            ' Candidates with a negative coordinate are dropped, so only the quadrant right of and
            ' below the origin is used.
            If (testPosition.X < 0) Or (testPosition.Y < 0) Then Continue For

            ' Euclidean distance to the origin is the sort key; candidates at the same distance
            ' share a key, and only one of them is kept.
            Dim proximity As Double = Math.Sqrt(testPosition.X * testPosition.X + testPosition.Y * testPosition.Y)
            If Not sortedList.ContainsKey(proximity) Then
                Dim intersected As Boolean = False
                ' A candidate is kept only if no placed template overlaps it, as judged by
                ' AreRectanglesOverlapping.
                For Each myTemplate In config.Templates.Keys
                    If ignoreSelf AndAlso myTemplate = templateKey Then Continue For
                    Dim templateRectangle As Rectangle = config.TemplateRectangle(myTemplates, myTemplate)
                    intersected = intersected Or AreRectanglesOverlapping(testPosition, templateRectangle)
                Next
                If Not intersected Then
                    sortedList.Add(proximity, testPosition)
                End If
            End If
        Next
        Dim keyList As List(Of Double) = sortedList.Keys.ToList
        ' Example: a 10x5 template with one 20x10 template at (0, 0) yields free candidates (20,
        ' 0) at distance 20 and (0, 10) at distance 10, if neither is reported as overlapping, so
        ' (0, 10) is chosen.
        keyList.Sort()
        If keyList.Count > 0 Then
            Dim newLocation As Rectangle = sortedList(keyList(0))
            Return New RMXGEN_XY(newLocation.X, newLocation.Y)
        End If
        ' If every candidate was negative or overlapping, (0, 0) is returned even though it may
        ' overlap a placed template.
        Return New RMXGEN_XY(0, 0)
    End Function

End Class
