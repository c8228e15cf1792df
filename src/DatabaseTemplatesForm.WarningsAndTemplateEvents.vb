' Keeps the template database editor's consistency warnings up to date and handles its
' template-side events. UpdateWarnings rebuilds the shared warnings list from five independent
' checks, and the warnings button shows the result. Selection changes in the four list views are
' deferred through ListViewTimer, whose Tag holds the list view waiting to be handled; Tick then
' calls that view's Real handler once. The in-place TextBox and ComboBox editors use their Tag as
' the pending-edit marker: edits are committed when focus leaves or the index changes, and
' cancelled by clearing Tag. The Apply button writes the three working dictionaries back to
' Program.database, saves it and reloads the dependent state.
Partial Public Class DatabaseTemplatesForm
    Inherits Form

    ''' <summary>
    ''' Starts from a new list so warnings from earlier states don't pile up. The checks only
    ''' append, so the call order sets the order of warnings: overlaps first, then orphan templates,
    ''' empty configurations, orphan layers and orphan resource files.
    ''' </summary>
    Private Sub UpdateWarnings()
        warnings = New List(Of RMXGEN_Warning)
        CheckOverlappingTemplates()
        CheckOrphanTemplates()
        CheckEmptyTemplateConfigurations()
        CheckOrphanLayers()
        CheckOrphanResourceFiles()
        ' The count is shown on the button, and with zero warnings the button is disabled, so the
        ' warnings window never opens empty.
        WarningButton.Text = $"Warnings ({warnings.Count})"
        WarningButton.Enabled = warnings.Count > 0
    End Sub

    ''' <summary>
    ''' Asks the configuration for each template's placement rectangle, resolved through
    ''' myTemplates, and reports whether the two rectangles intersect.
    ''' </summary>
    Private Function AreTemplatesOverlapping(config As RMXGEN_TemplateConfiguration, templateKey As String,
                                             otherTemplateKey As String) As Boolean
        Dim firstRect = config.TemplateRectangle(myTemplates, templateKey)
        Dim secondRect = config.TemplateRectangle(myTemplates, otherTemplateKey)
        Return AreRectanglesOverlapping(firstRect, secondRect)
    End Function

    ''' <summary>
    ''' Rectangles overlap only when both their horizontal and vertical spans overlap. Each span
    ''' runs from the start to start + size, so A at X=0 width 32 (0..32) and B at X=32 width 32
    ''' (32..64) only touch edges and are not reported.
    ''' </summary>
    Private Shared Function AreRectanglesOverlapping(rectangleA As Rectangle, rectangleB As Rectangle) As Boolean
        Return AreDimensionsOverlapping(rectangleA.X, rectangleA.X + rectangleA.Width,
                                        rectangleB.X, rectangleB.X + rectangleB.Width) And
               AreDimensionsOverlapping(rectangleA.Y, rectangleA.Y + rectangleA.Height,
                                        rectangleB.Y, rectangleB.Y + rectangleB.Height)
    End Function

    ''' <summary>
    ''' Uses strict comparisons, so shared edges never count. An endpoint strictly inside the other
    ''' span is enough: A 0..32 with B 0..16 matches on 0 &lt; 16 &lt; 32. Identical spans such as
    ''' 0..32 and 0..32 fail every strict test, which is why the last clause exists.
    ''' </summary>
    Private Shared Function AreDimensionsOverlapping(xA1 As Integer, xA2 As Integer, xB1 As Integer,
                                                     xB2 As Integer) As Boolean
        Return (xA1 < xB1 And xB1 < xA2) Or
               (xA1 < xB2 And xB2 < xA2) Or
               (xB1 < xA1 And xA1 < xB2) Or
               (xB1 < xA2 And xA2 < xB2) Or
               (xA1 = xB1 And xA2 = xB2) ' Total overlap
    End Function

    ''' <summary>
    ''' Within each configuration, every unordered pair of templates is tested once, because the
    ''' second index always starts after the first. Four templates give 6 comparisons. With zero or
    ''' one template the outer loop's upper bound is -2 or -1, so nothing runs.
    ''' </summary>
    Private Sub CheckOverlappingTemplates()
        For Each configEntry In myTemplateConfigurations
            Dim configKey = configEntry.Key
            Dim config = configEntry.Value
            ' A snapshot of the keys gives stable indexes for the pair loops. The warning text
            ' also reads each name from myTemplates by key, so every template key in a
            ' configuration must exist there.
            Dim templateKeyList = config.Templates.Keys.ToList()

            For firstIndex = 0 To templateKeyList.Count - 2
                For secondIndex = firstIndex + 1 To templateKeyList.Count - 1
                    Dim firstTemplateKey = templateKeyList(firstIndex)
                    Dim secondTemplateKey = templateKeyList(secondIndex)
                    If AreTemplatesOverlapping(config, firstTemplateKey, secondTemplateKey) Then
                        warnings.Add(New RMXGEN_Warning("Overlapping templates",
                                                        $"In configuration [{configKey}] {config.Name}, Templates " &
                                                        $"[{firstTemplateKey}] {myTemplates(firstTemplateKey).Name} and " &
                                                        $"[{secondTemplateKey}] {myTemplates(secondTemplateKey).Name} are overlapping.",
                                                        RMXGEN_Warning.Severity.Warn))
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' A template counts as used as soon as one configuration lists it, and the scan stops there.
    ''' With no configurations at all, every template is reported.
    ''' </summary>
    Private Sub CheckOrphanTemplates()
        For Each templateKey In myTemplates.Keys
            Dim templateUsed = False
            ' Only presence in config.Templates is checked. Whether the template overlaps others
            ' or has usable layers doesn't matter here.
            For Each config In myTemplateConfigurations.Values
                If config.Templates.ContainsKey(templateKey) Then
                    templateUsed = True
                    Exit For
                End If
            Next
            If Not templateUsed Then
                warnings.Add(New RMXGEN_Warning("Orphan template",
                                                $"Template [{templateKey}] {myTemplates(templateKey).Name} isn't associated " &
                                                $"with any configuration, making it useless.",
                                                RMXGEN_Warning.Severity.Info))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A configuration with zero templates gets an Info warning. Unlike the other messages, this
    ''' one names the configuration by key only.
    ''' </summary>
    Private Sub CheckEmptyTemplateConfigurations()
        For Each templateConfigurationEntry In myTemplateConfigurations
            Dim templateConfigurationKey = templateConfigurationEntry.Key
            Dim templateConfiguration = templateConfigurationEntry.Value
            If templateConfiguration.Templates.Count = 0 Then
                warnings.Add(New RMXGEN_Warning("Empty configuration",
                                                $"Configuration {templateConfigurationKey} has no templates, making it useless.",
                                                RMXGEN_Warning.Severity.Info))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every layer of every template is checked separately, so a template with three layers missing
    ''' AssociatedPart produces three warnings. Null and empty are treated alike.
    ''' </summary>
    Private Sub CheckOrphanLayers()
        For Each templateEntry In myTemplates
            Dim templateKey = templateEntry.Key
            Dim template = templateEntry.Value
            For Each layerEntry In template.Layers
                Dim layerKey = layerEntry.Key
                Dim layer = layerEntry.Value
                If String.IsNullOrEmpty(layer.AssociatedPart) Then
                    warnings.Add(New RMXGEN_Warning("Orphan layer",
                                                    $"Layer {layerKey} for template {template.Name} has no associated part, " &
                                                    "making it unusable.",
                                                    RMXGEN_Warning.Severity.Info))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The template and layer links of each resource file are checked independently, so a file
    ''' missing both gets two separate warnings with the same title.
    ''' </summary>
    Private Sub CheckOrphanResourceFiles()
        For Each resourceEntry In myResources
            Dim resourceKey = resourceEntry.Key
            Dim resource = resourceEntry.Value
            For Each resourceFileEntry In resource.Files
                Dim resourceFileKey = resourceFileEntry.Key
                Dim resourceFile = resourceFileEntry.Value
                If String.IsNullOrEmpty(resourceFile.Template) Then
                    warnings.Add(New RMXGEN_Warning("Orphan resource file",
                                                    $"File {resourceFileKey} in resource {resourceKey} has no associated " &
                                                    "template, making it unusable.",
                                                    RMXGEN_Warning.Severity.Info))
                End If
                ' This is a separate If, not an ElseIf, which is what allows the second warning
                ' for a file that already failed the template check.
                If String.IsNullOrEmpty(resourceFile.Layer) Then
                    warnings.Add(New RMXGEN_Warning("Orphan resource file",
                                                    $"File {resourceFileKey} in resource {resourceKey} has no associated " &
                                                    "layer, making it unusable.",
                                                    RMXGEN_Warning.Severity.Info))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Closes without writing anything back and without setting closingOk, unlike
    ''' ApplyButton_Click.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.ButtonCancel_Click()", False)
        Close()
        Logger.DebugEndHandler("DatabaseTemplatesForm.ButtonCancel_Click()", False)
    End Sub

    ''' <summary>
    ''' Only when hasAnythingChanged is set are the working copies written back. Templates,
    ''' resources and configurations are all overwritten before SaveDatabase, so the saved file
    ''' holds all three together.
    ''' </summary>
    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        Logger.DebugStartHandler($"DatabaseTemplatesForm.ApplyButton_Click(hasAnythingChanged={hasAnythingChanged})", False)
        If hasAnythingChanged Then
            Program.database.OverwriteTemplates(myTemplates)
            Program.database.OverwriteResources(myResources)
            Program.database.OverwriteTemplateConfigurations(myTemplateConfigurations)

            DatabaseHandler.SaveDatabase(Program.database)
            ' As after the resources editor, the character's elements are rebuilt on the new
            ' templates, so none keeps a removed or renamed one.
            CharacterHandler.ReloadCharacter()
            ' Runs after the character reload, so the main form is reinitialised from the already
            ' rebuilt character and database.
            MainFormManager.Reinitialize()
        End If
        ' Set on both paths, and before Close, so it already reads True when Close raises the
        ' form's closing events.
        closingOk = True
        Close()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.ApplyButton_Click(hasAnythingChanged={hasAnythingChanged})", False)
    End Sub

    Private Sub WarningButton_Click(sender As Object, e As EventArgs) Handles WarningButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.WarningButton_Click()", False)
        ' The warnings window opens at this form's location and is owned by it through Show(Me).
        ' It is not modal, so this editor stays usable. It receives the list held at the time of
        ' the click.
        Dim warningsForm = New DatabaseWarningsForm(warnings) With {.Location = Location}
        warningsForm.Show(Me)
        Logger.DebugEndHandler("DatabaseTemplatesForm.WarningButton_Click()", False)
    End Sub

#Region "Utility getters"
    ''' <summary>
    ''' These getters read only the first selected index. The index getters return -1 and the key or
    ''' object getters return Nothing when nothing is selected.
    ''' </summary>
    Private Function IsAnyTemplateSelected() As Boolean
        Return TemplateListView.SelectedItems.Count > 0
    End Function

    Private Function IsAnyLayerSelected() As Boolean
        Return LayerOrderListView.SelectedItems.Count > 0
    End Function

    Private Function IsAnyTemplateConfigurationSelected() As Boolean
        Return TemplateConfigurationListView.SelectedItems.Count > 0
    End Function

    Private Function IsAnyAvailableTemplateSelected() As Boolean
        Return AvailableTemplatesListView.SelectedItems.Count > 0
    End Function

    Private Function SelectedTemplateIndex() As Integer
        Return If(TemplateListView.SelectedItems.Count > 0, TemplateListView.SelectedIndices(0), -1)
    End Function

    Private Function SelectedLayerIndex() As Integer
        Return If(LayerOrderListView.SelectedItems.Count > 0, LayerOrderListView.SelectedIndices(0), -1)
    End Function

    ''' <summary>
    ''' Row i of TemplateListView must correspond to templateKeyList(i). The key is found by
    ''' position, not by reading the item's text.
    ''' </summary>
    Private Function SelectedTemplateKey() As String
        Return If(TemplateListView.SelectedItems.Count > 0, templateKeyList(TemplateListView.SelectedIndices(0)), Nothing)
    End Function

    Private Function SelectedTemplate() As RMXGEN_Template
        Return If(TemplateListView.SelectedItems.Count > 0, myTemplates(templateKeyList(TemplateListView.SelectedIndices(0))), Nothing)
    End Function

    ''' <summary>
    ''' AndAlso keeps SelectedTemplate from being called with no template selected. The layer row
    ''' index is looked up in the template's LayerOrder, so the layer list must show layers in
    ''' LayerOrder order. The result is the layer key.
    ''' </summary>
    Private Function SelectedLayer() As String
        Return If(IsAnyTemplateSelected() AndAlso IsAnyLayerSelected(), SelectedTemplate().LayerOrder(LayerOrderListView.SelectedIndices(0)), Nothing)
    End Function

    ''' <summary>
    ''' The same position mapping as for templates, here through templateConfigurationKeyList.
    ''' </summary>
    Private Function SelectedTemplateConfiguration() As RMXGEN_TemplateConfiguration
        Return If(TemplateConfigurationListView.SelectedItems.Count > 0,
                  myTemplateConfigurations(templateConfigurationKeyList(TemplateConfigurationListView.SelectedIndices(0))),
                  Nothing)
    End Function

    Private Function SelectedTemplateConfigurationIndex() As Integer
        Return If(TemplateConfigurationListView.SelectedItems.Count > 0, TemplateConfigurationListView.SelectedIndices(0), -1)
    End Function

    ''' <summary>
    ''' AvailableTemplatesListView rows map by position to availableTemplateKeyList.
    ''' </summary>
    Private Function SelectedAvailableTemplateKey() As String
        Return If(AvailableTemplatesListView.SelectedItems.Count > 0,
                  availableTemplateKeyList(AvailableTemplatesListView.SelectedIndices(0)),
                  Nothing)
    End Function

    Private Function SelectedAvailableTemplateIndex() As Integer
        Return If(AvailableTemplatesListView.SelectedItems.Count > 0, AvailableTemplatesListView.SelectedIndices(0), -1)
    End Function
#End Region

#Region "Update actions"
    ''' <summary>
    ''' Every action exists as both a button and a context menu item, enabled in pairs. A new
    ''' template action needs both entries set here.
    ''' </summary>
    Private Sub UpdateTemplateActions()
        Dim isSomethingSelected = IsAnyTemplateSelected()
        Logger.DebugStart($"DatabaseTemplatesForm.UpdateTemplateActions(isSomethingSelected={isSomethingSelected})", False)
        DuplicateTemplateButton.Enabled = isSomethingSelected
        DuplicateTemplateToolStripMenuItem.Enabled = isSomethingSelected
        EditTemplateKeyButton.Enabled = isSomethingSelected
        EditTemplateKeyToolStripMenuItem.Enabled = isSomethingSelected
        EditTemplateNameButton.Enabled = isSomethingSelected
        EditTemplateNameToolStripMenuItem.Enabled = isSomethingSelected
        EditTemplateTileCountButton.Enabled = isSomethingSelected
        EditTemplateTileCountToolStripMenuItem.Enabled = isSomethingSelected
        EditTemplateTileSizeButton.Enabled = isSomethingSelected
        EditTemplateTileSizeToolStripMenuItem.Enabled = isSomethingSelected
        EditTemplateDimensionButton.Enabled = isSomethingSelected
        EditTemplateDimensionToolStripMenuItem.Enabled = isSomethingSelected
        EditTemplateColorModeButton.Enabled = isSomethingSelected
        EditTemplateColorModeToolStripMenuItem.Enabled = isSomethingSelected
        RemoveTemplateButton.Enabled = isSomethingSelected
        RemoveTemplateToolStripMenuItem.Enabled = isSomethingSelected
        Logger.DebugEnd($"DatabaseTemplatesForm.UpdateTemplateActions(isSomethingSelected={isSomethingSelected})", False)
    End Sub

    Private Sub UpdateLayerActions()
        Dim isSomethingSelected = IsAnyLayerSelected()
        Logger.DebugStart($"DatabaseTemplatesForm.UpdateLayerActions(isSomethingSelected={isSomethingSelected})", False)
        EditLayerKeyButton.Enabled = isSomethingSelected
        EditLayerKeyToolStripMenuItem.Enabled = isSomethingSelected
        EditLayerPartButton.Enabled = isSomethingSelected
        EditLayerAssociatedPartToolStripMenuItem.Enabled = isSomethingSelected
        EditLayerDescriptionButton.Enabled = isSomethingSelected
        EditLayerDescriptionToolStripMenuItem.Enabled = isSomethingSelected
        RemoveLayerButton.Enabled = isSomethingSelected
        RemoveLayerToolStripMenuItem.Enabled = isSomethingSelected
        ' AndAlso is required because SelectedIndices(0) fails on an empty selection. With 3
        ' layers and row 2 selected, 2 < 2 is false, so Move Down is disabled on the last row.
        MoveLayerDownButton.Enabled = isSomethingSelected AndAlso
                                      (LayerOrderListView.SelectedIndices(0) < LayerOrderListView.Items.Count - 1)
        MoveLayerDownToolStripMenuItem.Enabled = isSomethingSelected AndAlso
                                                 (LayerOrderListView.SelectedIndices(0) < LayerOrderListView.Items.Count - 1)
        ' Move Up is disabled only on the first row. With a single layer, both move actions are
        ' off.
        MoveLayerUpButton.Enabled = isSomethingSelected AndAlso
                                    (LayerOrderListView.SelectedIndices(0) > 0)
        MoveLayerUpToolStripMenuItem.Enabled = isSomethingSelected AndAlso
                                               (LayerOrderListView.SelectedIndices(0) > 0)
        Logger.DebugEnd($"DatabaseTemplatesForm.UpdateLayerActions(isSomethingSelected={isSomethingSelected})", False)
    End Sub

    ''' <summary>
    ''' Enabled purely on whether a configuration row is selected, again as button and menu item
    ''' pairs.
    ''' </summary>
    Private Sub UpdateTemplateConfigurationActions()
        Dim isSomethingSelected = IsAnyTemplateConfigurationSelected()
        Logger.DebugStart($"DatabaseTemplatesForm.UpdateTemplateConfigurationActions(isSomethingSelected={isSomethingSelected})", False)
        DuplicateConfigurationButton.Enabled = isSomethingSelected
        DuplicateTemplateConfigurationToolStripMenuItem.Enabled = isSomethingSelected
        EditConfigurationKeyButton.Enabled = isSomethingSelected
        EditTemplateConfigurationKeyToolStripMenuItem.Enabled = isSomethingSelected
        EditConfigurationNameButton.Enabled = isSomethingSelected
        EditTemplateConfigurationNameToolStripMenuItem.Enabled = isSomethingSelected
        EditConfigurationDescriptionButton.Enabled = isSomethingSelected
        EditTemplateConfigurationDescriptionToolStripMenuItem.Enabled = isSomethingSelected
        RemoveConfigurationButton.Enabled = isSomethingSelected
        RemoveTemplateConfigurationToolStripMenuItem.Enabled = isSomethingSelected
        Logger.DebugEnd(
            $"DatabaseTemplatesForm.UpdateTemplateConfigurationActions(isSomethingSelected={isSomethingSelected})", False)
    End Sub

    Private Sub UpdateAvailableTemplateActions()
        ' Needs both a configuration and an available template selected. Both sides are plain list
        ' checks with no side effects, so the non-short-circuit And is harmless here.
        Dim isSomethingSelected = IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected()
        Logger.DebugStart($"DatabaseTemplatesForm.UpdateAvailableTemplateActions(isSomethingSelected={isSomethingSelected})", False)
        EditAvailableTemplatePositionButton.Enabled = isSomethingSelected
        ManuallyEditTemplatePositionToolStripMenuItem.Enabled = isSomethingSelected
        AutomaticTemplatePositionButton.Enabled = isSomethingSelected
        AutomaticallyRepositionTemplateToolStripMenuItem.Enabled = isSomethingSelected
        EditExportTemplatePositionButton.Enabled = isSomethingSelected
        EditTemplateNumberOfExportedSpritesetsToolStripMenuItem.Enabled = isSomethingSelected

        ' Add and Remove exclude each other, depending on whether the configuration already holds
        ' the selected template. The position and export actions above don't depend on membership.
        If isSomethingSelected Then
            Dim configuration = SelectedTemplateConfiguration()
            Dim templateKey = SelectedAvailableTemplateKey()
            Dim isTemplateInConfiguration = configuration.Templates.ContainsKey(templateKey)
            AddToTemplateConfigurationToolStripMenuItem.Enabled = Not isTemplateInConfiguration
            RemoveFromTemplateConfigurationToolStripMenuItem.Enabled = isTemplateInConfiguration
        Else
            AddToTemplateConfigurationToolStripMenuItem.Enabled = False
            RemoveFromTemplateConfigurationToolStripMenuItem.Enabled = False
        End If
        Logger.DebugEnd($"DatabaseTemplatesForm.UpdateAvailableTemplateActions(isSomethingSelected={isSomethingSelected})", False)
    End Sub
#End Region

#Region "Generic ListView stuff"

    ''' <summary>
    ''' Dispatches on the list view's Name, so these strings must match the designer names. A name
    ''' not listed here is dropped silently, though Tag is still cleared.
    ''' </summary>
    Private Sub ListViewTimer_Tick(sender As Object, e As EventArgs) Handles ListViewTimer.Tick
        If ListViewTimer.Tag IsNot Nothing Then
            Dim listView = DirectCast(ListViewTimer.Tag, ListView)
            Select Case listView.Name
                Case "TemplateListView"
                    TemplateListView_RealSelectedIndexChanged()
                Case "LayerOrderListView"
                    LayerOrderListView_RealSelectedIndexChanged()
                Case "TemplateConfigurationListView"
                    TemplateConfigurationListView_RealSelectedIndexChanged()
                Case "AvailableTemplatesListView"
                    AvailableTemplatesListView_RealSelectedIndexChanged()
            End Select

            ' Clearing Tag and stopping the timer re-arms the mechanism. Until this point,
            ' TemplateListView_SelectedIndexChanged won't start a new deferral, even for another
            ' list view.
            ListViewTimer.Tag = Nothing
            ListViewTimer.Stop()
        End If
    End Sub

#End Region

#Region "TemplateListView"

    ''' <summary>
    ''' Runs once per settled selection. It refreshes which template actions are available and then
    ''' rebuilds the layer list for the newly selected template. The end log reads the count again
    ''' rather than reusing selectedCount.
    ''' </summary>
    Private Sub TemplateListView_RealSelectedIndexChanged()
        Dim selectedCount = TemplateListView.SelectedItems.Count
        Logger.DebugStartHandler($"DatabaseTemplatesForm.TemplateListView_RealSelectedIndexChanged(selectedCount={selectedCount})",
                     codeTriggerTemplateListView)
        UpdateTemplateActions()
        UpdateLayerOrderList()
        Logger.DebugEndHandler($"DatabaseTemplatesForm.TemplateListView_RealSelectedIndexChanged(selectedCount={TemplateListView.SelectedItems.Count})",
                   codeTriggerTemplateListView)
    End Sub


    Private Sub TemplateListView_SelectedIndexChanged(sender As Object,
                                                      e As EventArgs) Handles TemplateListView.SelectedIndexChanged
        ' We do not want to trigger action every time our ListView updates its selected indexes since 
        ' 1. it would trigger them 2-3 times and 2. we don't need those events anyhow (this is a workaround for that.
        If ListViewTimer.Tag Is Nothing Then
            ' Only the first change in a burst stores the list view and starts the timer. Later
            ' changes see Tag set and do nothing, and Tick reads the selection once it has
            ' settled.
            ListViewTimer.Tag = TemplateListView
            ListViewTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests the double-click point and does nothing unless it lands on a cell. The column
    ''' index picks the editor, so the cases must follow the column order: key, name, dimension,
    ''' tile count, tile size, color mode.
    ''' </summary>
    Private Sub TemplateListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TemplateListView.MouseDoubleClick
        Dim info = TemplateListView.HitTest(e.Location)
        If info.Item IsNot Nothing AndAlso info.SubItem IsNot Nothing Then
            Logger.DebugStartHandler("DatabaseTemplatesForm.TemplateListView_MouseDoubleClick()", False)
            ' The clicked cell is passed on to the matching Start method. A column index above 5
            ' falls through with no editor.
            Select Case info.Item.SubItems.IndexOf(info.SubItem)
                Case 0
                    ' Key
                    StartTemplateKeyEdition(info.SubItem)
                Case 1
                    ' Name
                    StartTemplateNameEdition(info.SubItem)
                Case 2
                    ' Dimension
                    StartTemplateDimensionEdition(info.SubItem)
                Case 3
                    ' TileCount
                    StartTemplateTileCountEdition(info.SubItem)
                Case 4
                    ' TileSize
                    StartTemplateTileSizeEdition(info.SubItem)
                Case 5
                    ' ColorMode
                    StartTemplateColorModeEdition(info.SubItem)
            End Select
            Logger.DebugEndHandler("DatabaseTemplatesForm.TemplateListView_MouseDoubleClick()", False)
        End If
    End Sub

#End Region

#Region "TemplateEditTextBox"

    ''' <summary>
    ''' Escape clears Tag before hiding the box, so TemplateEditTextBox_Leave returns early and the
    ''' edit is dropped. Enter only hides the box and keeps Tag, so Leave goes on to commit the
    ''' edit.
    ''' </summary>
    Private Sub TemplateEditTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TemplateEditTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Logger.DebugStartHandler("DatabaseTemplatesForm.TemplateEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
            TemplateEditTextBox.Tag = Nothing
            TemplateEditTextBox.Visible = False
            Logger.DebugEndHandler("DatabaseTemplatesForm.TemplateEditTextBox_KeyDown(e.KeyChar=Keys.Escape)", False)
        End If
        If e.KeyCode = Keys.Enter Then
            Logger.DebugStartHandler("DatabaseTemplatesForm.TemplateEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
            TemplateEditTextBox.Visible = False
            ' Suppressing the key press stops Enter from reaching the text box as a character.
            e.SuppressKeyPress = True
            Logger.DebugEndHandler("DatabaseTemplatesForm.TemplateEditTextBox_KeyDown(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    ''' <summary>
    ''' As a second guard, any Return character that still arrives is replaced by character 0, so no
    ''' line break enters the edited text.
    ''' </summary>
    Private Sub TemplateEditTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TemplateEditTextBox.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            Logger.DebugStartHandler("DatabaseTemplatesForm.TemplateEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
            e.KeyChar = ChrW(0)
            Logger.DebugEndHandler("DatabaseTemplatesForm.TemplateEditTextBox_KeyPress(e.KeyChar=Keys.Enter)", False)
        End If
    End Sub

    ''' <summary>
    ''' Tag set to Nothing means there is no pending edit, either because it was cancelled with
    ''' Escape or because none was started, so leaving does nothing.
    ''' </summary>
    Private Sub TemplateEditTextBox_Leave(sender As Object, e As EventArgs) Handles TemplateEditTextBox.Leave
        If TemplateEditTextBox.Tag Is Nothing Then
            Return
        End If
        Logger.DebugStartHandler("DatabaseTemplatesForm.TemplateEditTextBox_Leave()", False)
        TemplateEditTextBox.Visible = False
        Dim item = DirectCast(TemplateEditTextBox.Tag, EditedItem)
        ' Color mode is missing here because it is edited through TemplateEditComboBox. An unknown
        ' editType hides the box without processing anything.
        Select Case item.editType
            Case "key"
                ProcessTemplateKeyEdition()
            Case "name"
                ProcessTemplateNameEdition()
            Case "dimension"
                ProcessTemplateDimensionEdition()
            Case "tilecount"
                ProcessTemplateTileCountEdition()
            Case "tilesize"
                ProcessTemplateTileSizeEdition()
        End Select
        Logger.DebugEndHandler("DatabaseTemplatesForm.TemplateEditTextBox_Leave()", False)
    End Sub
#End Region

#Region "TemplateEditComboBox"

    ''' <summary>
    ''' Leaving only hides the combo box. The value is committed in SelectedIndexChanged, so leaving
    ''' without picking keeps the old color mode.
    ''' </summary>
    Private Sub TemplateEditComboBox_Leave(sender As Object, e As EventArgs) Handles TemplateEditComboBox.Leave
        Logger.DebugStartHandler("DatabaseTemplatesForm.TemplateEditComboBox_Leave()", False)
        TemplateEditComboBox.Visible = False
        Logger.DebugEndHandler("DatabaseTemplatesForm.TemplateEditComboBox_Leave()", False)
    End Sub

    Private Sub TemplateEditComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles TemplateEditComboBox.SelectedIndexChanged
        ' Index changes made while Tag is Nothing are ignored, so only changes with an edit
        ' pending commit a color mode.
        If TemplateEditComboBox.Tag Is Nothing Then
            Return
        End If
        Logger.DebugStartHandler("DatabaseTemplatesForm.TemplateEditComboBox_SelectedIndexChanged()", False)
        TemplateEditComboBox.Visible = False
        ' The raw SelectedIndex is passed on, so the combo items must stay in the order
        ' ProcessTemplateColorModeEdition expects.
        ProcessTemplateColorModeEdition(TemplateEditComboBox.SelectedIndex)
        Logger.DebugEndHandler("DatabaseTemplatesForm.TemplateEditComboBox_SelectedIndexChanged()", False)
    End Sub

#End Region

    ''' <summary>
    ''' Each toolbar button and its context menu twin call the same Trigger method, with only
    ''' logging around it. Behaviour changes belong in the Trigger methods so both stay identical.
    ''' </summary>
    Private Sub NewTemplateButton_Click(sender As Object, e As EventArgs) Handles NewTemplateButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.NewTemplateButton_Click()", False)
        TriggerNewTemplate()
        Logger.DebugEndHandler("DatabaseTemplatesForm.NewTemplateButton_Click()", False)
    End Sub

    Private Sub DuplicateTemplateButton_Click(sender As Object, e As EventArgs) Handles DuplicateTemplateButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.DuplicateTemplateButton_Click()", False)
        TriggerDuplicateTemplate()
        Logger.DebugEndHandler("DatabaseTemplatesForm.DuplicateTemplateButton_Click()", False)
    End Sub

    Private Sub EditTemplateKeyButton_Click(sender As Object, e As EventArgs) Handles EditTemplateKeyButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateKeyButton_Click()", False)
        TriggerEditTemplateKey()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateKeyButton_Click()", False)
    End Sub

    Private Sub EditTemplateDimensionButton_Click(sender As Object, e As EventArgs) Handles EditTemplateDimensionButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateDimensionButton_Click()", False)
        TriggerEditTemplateDimension()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateDimensionButton_Click()", False)
    End Sub

    Private Sub EditTemplateNameButton_Click(sender As Object, e As EventArgs) Handles EditTemplateNameButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateNameButton_Click()", False)
        TriggerEditTemplateName()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateNameButton_Click()", False)
    End Sub

    Private Sub EditTemplateTileCountButton_Click(sender As Object, e As EventArgs) Handles EditTemplateTileCountButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateTileCountButton_Click()", False)
        TriggerEditTemplateTileCount()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateTileCountButton_Click()", False)
    End Sub

    Private Sub EditTemplateColorModeButton_Click(sender As Object, e As EventArgs) Handles EditTemplateColorModeButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateColorModeButton_Click()", False)
        TriggerEditTemplateColorMode()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateColorModeButton_Click()", False)
    End Sub

    Private Sub EditTemplateTileSizeButton_Click(sender As Object, e As EventArgs) Handles EditTemplateTileSizeButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateTileSizeButton_Click()", False)
        TriggerEditTemplateTileSize()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateTileSizeButton_Click()", False)
    End Sub

    Private Sub RemoveTemplateButton_Click(sender As Object, e As EventArgs) Handles RemoveTemplateButton.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.RemoveTemplateButton_Click()", False)
        TriggerRemoveTemplate()
        Logger.DebugEndHandler("DatabaseTemplatesForm.RemoveTemplateButton_Click()", False)
    End Sub

    ''' <summary>
    ''' The context menu handlers mirror the button handlers above one for one, with the same
    ''' Trigger calls.
    ''' </summary>
    Private Sub NewTemplateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewTemplateToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.NewTemplateToolStripMenuItem_Click()", False)
        TriggerNewTemplate()
        Logger.DebugEndHandler("DatabaseTemplatesForm.NewTemplateToolStripMenuItem_Click()", False)
    End Sub

    Private Sub DuplicateTemplateToolStripMenuItem_Click(sender As Object,
                                                         e As EventArgs) Handles DuplicateTemplateToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.DuplicateTemplateToolStripMenuItem_Click()", False)
        TriggerDuplicateTemplate()
        Logger.DebugEndHandler("DatabaseTemplatesForm.DuplicateTemplateToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateKeyToolStripMenuItem_Click(sender As Object,
                                                       e As EventArgs) Handles EditTemplateKeyToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateKeyToolStripMenuItem_Click()", False)
        TriggerEditTemplateKey()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateKeyToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateNameToolStripMenuItem_Click(sender As Object,
                                                        e As EventArgs) Handles EditTemplateNameToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateNameToolStripMenuItem_Click()", False)
        TriggerEditTemplateName()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateNameToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateDimensionToolStripMenuItem_Click(sender As Object,
                                                             e As EventArgs) _
        Handles EditTemplateDimensionToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateDimensionToolStripMenuItem_Click()", False)
        TriggerEditTemplateDimension()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateDimensionToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateTileCountToolStripMenuItem_Click(sender As Object,
                                                             e As EventArgs) Handles EditTemplateTileCountToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateTileCountToolStripMenuItem_Click()", False)
        TriggerEditTemplateTileCount()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateTileCountToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateTileSizeToolStripMenuItem_Click(sender As Object,
                                                            e As EventArgs) Handles EditTemplateTileSizeToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateTileSizeToolStripMenuItem_Click()", False)
        TriggerEditTemplateTileSize()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateTileSizeToolStripMenuItem_Click()", False)
    End Sub

    Private Sub EditTemplateColorModeToolStripMenuItem_Click(sender As Object,
                                                             e As EventArgs) Handles EditTemplateColorModeToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.EditTemplateColorModeToolStripMenuItem_Click()", False)
        TriggerEditTemplateColorMode()
        Logger.DebugEndHandler("DatabaseTemplatesForm.EditTemplateColorModeToolStripMenuItem_Click()", False)
    End Sub

    Private Sub RemoveTemplateToolStripMenuItem_Click(sender As Object,
                                                      e As EventArgs) Handles RemoveTemplateToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.RemoveTemplateToolStripMenuItem_Click()", False)
        TriggerRemoveTemplate()
        Logger.DebugEndHandler("DatabaseTemplatesForm.RemoveTemplateToolStripMenuItem_Click()", False)
    End Sub
End Class
