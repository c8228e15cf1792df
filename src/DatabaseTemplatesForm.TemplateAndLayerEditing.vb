' Lets the user edit templates and their layers in place in two list views, and passes each change
' on to the resources and template configurations that refer to a template. Each edit starts with
' a Trigger method, which checks that something is selected. It calls a Start method, which lays a
' text box or combo box over the chosen cell. The text box Tag carries an EditedItem with the cell
' and an edit type, which the matching Process method reads back. That method validates the text,
' updates myTemplates, and keeps templateKeyList in step with the rows of TemplateListView. Every
' change that succeeds sets hasAnythingChanged and calls UpdateWarnings.
Imports System.Text.RegularExpressions

Partial Public Class DatabaseTemplatesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only adds logging around ProceedAddTemplateToConfiguration, which does all the work.
    ''' </summary>
    Private Sub AddToTemplateConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToTemplateConfigurationToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.AddToTemplateConfigurationToolStripMenuItem()", False)
        'proceed template addition
        ProceedAddTemplateToConfiguration()
        Logger.DebugEndHandler("DatabaseTemplatesForm.AddToTemplateConfigurationToolStripMenuItem()", False)


    End Sub

    ''' <summary>
    ''' Like the add handler, this only adds logging around ProceedRemoveTemplateFromConfiguration.
    ''' </summary>
    Private Sub RemoveFromTemplateConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveFromTemplateConfigurationToolStripMenuItem.Click
        Logger.DebugStartHandler("DatabaseTemplatesForm.RemoveFromTemplateConfigurationToolStripMenuItem_Click()", False)

        'process the template
        ProceedRemoveTemplateFromConfiguration()
        Logger.DebugEndHandler("DatabaseTemplatesForm.RemoveFromTemplateConfigurationToolStripMenuItem_Click()", False)


    End Sub

    ''' <summary>
    ''' Accepts two unsigned digit runs separated by ";", with optional spaces around them, such as
    ''' "16;16" or " 16 ; 16 ". Signs, decimals, other separators and runs too large for an
    ''' Integer fail.
    ''' </summary>
    Private Function IsValidXYFormat(ByVal text As String) As Boolean
        Dim pattern As String = "^\s*(\d+)\s*;\s*(\d+)\s*$"
        Dim regex As New Regex(pattern)
        Dim match As Match = regex.Match(text)

        Dim parsed As Integer
        ' The regex alone would accept digit runs of any length, so each group is also checked
        ' with TryParse. A value such as "99999999999;1" matches the pattern but fails here, which
        ' lets GetXYValuesFromString parse without overflow.
        Return match.Success AndAlso Integer.TryParse(match.Groups(1).Value, parsed) AndAlso Integer.TryParse(match.Groups(2).Value, parsed)
    End Function

    ''' <summary>
    ''' Uses the same pattern as IsValidXYFormat. All callers shown validate with that method first,
    ''' so Integer.Parse here only sees runs that already parse, for example " 32 ; 16 " gives X =
    ''' 32 and Y = 16.
    ''' </summary>
    Private Function GetXYValuesFromString(ByVal text As String) As RMXGEN_XY
        Dim pattern As String = "^\s*(\d+)\s*;\s*(\d+)\s*$"
        Dim regex As New Regex(pattern)
        Dim match As Match = regex.Match(text)

        If match.Success Then
            Dim x As Integer = Integer.Parse(match.Groups(1).Value)
            Dim y As Integer = Integer.Parse(match.Groups(2).Value)
            Dim result As New RMXGEN_XY(x, y)
            Return result
        End If
        ' Reached only when the text does not match the pattern; the callers in this file never
        ' get here because they validate first.
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens in-place editing for one template cell. The caller passes the cell, its column index
    ''' and an edit-type word, and that word is kept so the edit can later be sent to the right
    ''' Process method. At least one row must be selected, because SelectedIndices(0) is read
    ''' straight away.
    ''' </summary>
    Private Sub DisplayTemplateEditionTextBox(ByVal item As ListViewItem.ListViewSubItem, ByVal columnIndex As Integer, ByVal editType As String)
        Logger.DebugStart("DatabaseTemplatesForm.DisplayTemplateEditionTextBox()", False)
        TemplateListView.EnsureVisible(TemplateListView.SelectedIndices(0))
        Dim target As Rectangle = item.Bounds()
        ' Cell bounds are relative to the list view, while the text box is placed on the form. So
        ' the list view location is added, plus 2 pixels so the box sits inside the cell border.
        target.X += (TemplateListView.Location.X + 2)
        target.Y += (TemplateListView.Location.Y + 2)
        ' The width comes from the column and not from the cell bounds, because the bounds of a
        ' row's first subitem span the whole row. Key edits use column 0, so without this the box
        ' would cover every column.
        target.Width = TemplateListView.Columns(columnIndex).Width
        TemplateEditTextBox.Bounds = target
        TemplateEditTextBox.Text = item.Text
        ' The text box Tag holds both the edited cell and the edit type.
        ' ProcessTemplateKeyEdition, ProcessTemplateNameEdition and the others read Tag.item back
        ' to write the new text into the cell.
        Dim editedItem2 As New EditedItem
        editedItem2.item = item
        editedItem2.editType = editType
        TemplateEditTextBox.Tag = editedItem2
        TemplateEditTextBox.Visible = True
        TemplateEditTextBox.BringToFront()
        TemplateEditTextBox.Focus()

        Logger.DebugEnd("DatabaseTemplatesForm.DisplayTemplateEditionTextBox()", False)
    End Sub

    ''' <summary>
    ''' Color mode is edited with a combo box. It keeps the cell's own bounds and does not set a
    ''' column width.
    ''' </summary>
    Private Sub DisplayTemplateEditionComboBox(ByVal item As ListViewItem.ListViewSubItem)
        TemplateListView.EnsureVisible(TemplateListView.SelectedIndices(0))
        Dim target As Rectangle = item.Bounds()
        target.X += (TemplateListView.Location.X + 2)
        target.Y += (TemplateListView.Location.Y + 2)
        TemplateEditComboBox.Bounds = target
        ' Tag stays Nothing while SelectedIndex is set and only holds the cell afterwards.
        ' Anything that reacts to the index change during this call therefore sees no cell to
        ' edit.
        TemplateEditComboBox.Tag = Nothing
        ' The combo's first entry is taken to mean "Files" and any other text maps to index 1.
        ' ProcessTemplateColorModeEdition then turns the index into a color mode by adding 1.
        TemplateEditComboBox.SelectedIndex = If(item.Text = "Files", 0, 1)
        TemplateEditComboBox.Tag = item
        TemplateEditComboBox.Visible = True
        TemplateEditComboBox.BringToFront()
        TemplateEditComboBox.Focus()
        TemplateEditComboBox.DroppedDown = True
    End Sub

    ''' <summary>
    ''' Returns the first unused key of the form NT1, NT2 and so on, and it fills gaps. If NT1 and
    ''' NT3 exist it returns NT2; if NT1 and NT2 exist it returns NT3.
    ''' </summary>
    Private Function GetAvailableTemplateKey() As String
        Dim prefix As String = "NT"
        Dim index As Integer = 1
        While myTemplates.ContainsKey(String.Format("{0}{1}", prefix, index))
            index += 1
        End While
        prefix = String.Format("{0}{1}", prefix, index)
        Return prefix
    End Function

    Private Sub TriggerNewTemplate()
        Dim newKey As String = GetAvailableTemplateKey()
        ' A new template gets its generated key, the name "Template NTn" and the values 100 and
        ' 100 for its remaining constructor arguments.
        myTemplates.Add(newKey, New RMXGEN_Template(newKey, $"Template {newKey}", 100, 100))
        UpdateTemplateList()
        ' The last row is selected first, and the row is chosen again by the key's position in
        ' templateKeyList once the other lists are refreshed. The rows and templateKeyList share
        ' the same order, so that index finds the new template's row.
        TemplateListView.Items(TemplateListView.Items.Count - 1).Selected = True
        hasAnythingChanged = True
        UpdateAvailableTemplateList()
        UpdateWarnings()
        TemplateListView.Items(templateKeyList.IndexOf(newKey)).Selected = True
        ' Key editing opens at once, so a new template can be renamed from its generated key
        ' straight away.
        StartTemplateKeyEdition(TemplateListView.SelectedItems(0).SubItems(0))
    End Sub

    Private Sub TriggerDuplicateTemplate()
        If IsAnyTemplateSelected() Then
            ' Works on a clone, so later edits to the copy do not change the source template. Only
            ' the key is replaced; the name and all other values are copied as they are.
            Dim newTemplate As RMXGEN_Template = CType(SelectedTemplate.Clone(), RMXGEN_Template)
            Dim newKey As String = GetAvailableTemplateKey()
            newTemplate.Key = newKey
            myTemplates.Add(newKey, newTemplate)
            UpdateTemplateList()
            TemplateListView.Items(templateKeyList.IndexOf(newKey)).Selected = True
            hasAnythingChanged = True
            UpdateAvailableTemplateList()
            UpdateWarnings()
            ' As with a new template, the copy's key cell opens for editing right away.
            StartTemplateKeyEdition(TemplateListView.SelectedItems(0).SubItems(0))
        End If
    End Sub

    Private Sub TriggerEditTemplateKey()
        If IsAnyTemplateSelected() Then
            StartTemplateKeyEdition(TemplateListView.SelectedItems(0).SubItems(0))
        End If
    End Sub

    Private Sub TriggerEditTemplateName()
        If IsAnyTemplateSelected() Then
            StartTemplateNameEdition(TemplateListView.SelectedItems(0).SubItems(1))
        End If
    End Sub

    Private Sub TriggerEditTemplateDimension()
        If IsAnyTemplateSelected() Then
            StartTemplateDimensionEdition(TemplateListView.SelectedItems(0).SubItems(2))
        End If
    End Sub

    ''' <summary>
    ''' Cell indexes follow the column layout: 0 key, 1 name, 2 dimension, 3 tile count, 4 tile
    ''' size, 5 color mode. Tile size is therefore cell 4, even though its trigger comes before tile
    ''' count.
    ''' </summary>
    Private Sub TriggerEditTemplateTileSize()
        If IsAnyTemplateSelected() Then
            StartTemplateTileSizeEdition(TemplateListView.SelectedItems(0).SubItems(4))
        End If
    End Sub

    Private Sub TriggerEditTemplateTileCount()
        If IsAnyTemplateSelected() Then
            StartTemplateTileCountEdition(TemplateListView.SelectedItems(0).SubItems(3))
        End If
    End Sub

    Private Sub TriggerEditTemplateColorMode()
        If IsAnyTemplateSelected() Then
            StartTemplateColorModeEdition(TemplateListView.SelectedItems(0).SubItems(5))
        End If
    End Sub

    Private Sub TriggerRemoveTemplate()
        If IsAnyTemplateSelected() Then
            ' OrElse means the dialog only shows when RemovalConfirmationCheckBox is checked; when
            ' it is unchecked the template is removed without asking.
            If Not RemovalConfirmationCheckBox.Checked OrElse MessageBox.Show("Are you sure you want to delete this template? Resources using it will become unusable until they are assigned to a new template." &
                          "Also, the template will be removed from any template configuration using it.", "Confirm template deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ProcessTemplateRemoval()
                hasAnythingChanged = True
                UpdateWarnings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Start methods for templates differ only in the column index and edit-type word they
    ''' pass. The index sets the editor width and must match the cell the Trigger method picked.
    ''' </summary>
    Private Sub StartTemplateKeyEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartTemplateKeyEdition()", False)
        DisplayTemplateEditionTextBox(item, 0, "key")
        Logger.DebugEnd("DatabaseTemplatesForm.StartTemplateKeyEdition()", False)
    End Sub

    Private Sub StartTemplateNameEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartTemplateNameEdition()", False)
        DisplayTemplateEditionTextBox(item, 1, "name")
        Logger.DebugEnd("DatabaseTemplatesForm.StartTemplateNameEdition()", False)
    End Sub

    Private Sub StartTemplateDimensionEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartTemplateDimensionEdition()", False)
        DisplayTemplateEditionTextBox(item, 2, "dimension")
        Logger.DebugEnd("DatabaseTemplatesForm.StartTemplateDimensionEdition()", False)
    End Sub

    Private Sub StartTemplateTileCountEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartTemplateTileCountEdition()", False)
        DisplayTemplateEditionTextBox(item, 3, "tilecount")
        Logger.DebugEnd("DatabaseTemplatesForm.StartTemplateTileCountEdition()", False)
    End Sub

    Private Sub StartTemplateTileSizeEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartTemplateTileSizeEdition()", False)
        DisplayTemplateEditionTextBox(item, 4, "tilesize")
        Logger.DebugEnd("DatabaseTemplatesForm.StartTemplateTileSizeEdition()", False)
    End Sub

    ''' <summary>
    ''' Color mode is the one template column edited through the combo box, so it passes no column
    ''' or edit type.
    ''' </summary>
    Private Sub StartTemplateColorModeEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartTemplateColorModeEdition()", False)
        DisplayTemplateEditionComboBox(item)
        Logger.DebugEnd("DatabaseTemplatesForm.StartTemplateColorModeEdition()", False)
    End Sub

    ''' <summary>
    ''' Applies a typed key to the selected template and moves every reference from the old key to
    ''' the new one. Resource files that use the template are re-pointed, and the entry in each
    ''' template configuration is re-keyed.
    ''' </summary>
    Private Sub ProcessTemplateKeyEdition()
        If IsAnyTemplateSelected() Then
            Dim selectedTemplateIndex As Integer = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey As String = Me.SelectedTemplateKey()
            Dim newTemplateKey As String = Trim(TemplateEditTextBox.Text)
            ' An unchanged key returns before any logging or change flag, so simply closing the
            ' editor does not mark the form as changed.
            If templateKeyList(selectedTemplateIndex) = newTemplateKey Then
                Return
            Else
                Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateKeyEdition()", False)
                If String.IsNullOrEmpty(newTemplateKey) Then
                    MessageBox.Show("Template key cannot be left empty.", "Incorrect template key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateKeyEdition()", False)
                    Return
                Else
                    ' The new key is rejected when another template already uses it, and also when
                    ' it is "icon", which this check keeps out of use as a template key.
                    If myTemplates.ContainsKey(newTemplateKey) Or (newTemplateKey = "icon") Then
                        MessageBox.Show($"Template key {newTemplateKey} is already in use.", "Cannot edit template key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateKeyEdition()", False)
                        Return
                    Else
                        Dim editedItem2 As EditedItem = TemplateEditTextBox.Tag
                        Dim lvSubItem As ListViewItem.ListViewSubItem = editedItem2.item
                        lvSubItem.Text = newTemplateKey
                        'We update the template key
                        Dim template As RMXGEN_Template = SelectedTemplate()
                        template.Key = newTemplateKey
                        ' The dictionary entry is re-keyed by adding a clone under the new key and
                        ' then removing the old key. From then on the dictionary holds the clone,
                        ' not the object that was edited.
                        myTemplates.Add(newTemplateKey, CType(template.Clone(), RMXGEN_Template))
                        myTemplates.Remove(selectedTemplateKey)
                        ' The list is updated in place at the same index, so the row order and the
                        ' key list stay matched without rebuilding the list view.
                        templateKeyList(selectedTemplateIndex) = newTemplateKey
                        'We report it on resources using it
                        For Each resource In myResources.Values
                            For Each ResourceFile As RMXGEN_ResourceFile In resource.Files.Values
                                If ResourceFile.Template = selectedTemplateKey Then
                                    ResourceFile.Template = newTemplateKey
                                End If
                            Next
                        Next
                        'We report it on Template config using it
                        For Each templateConfig As RMXGEN_TemplateConfiguration In myTemplateConfigurations.Values
                            ' Each configuration entry is moved to the new key as a clone of its
                            ' data, and the old key is removed.
                            If templateConfig.Templates.ContainsKey(selectedTemplateKey) Then
                                templateConfig.Templates.Add(newTemplateKey, CType(templateConfig.Templates(selectedTemplateKey).Clone, RMXGEN_TemplateConfigurationData))
                                templateConfig.Templates.Remove(selectedTemplateKey)
                            End If
                        Next
                        UpdateAvailableTemplateList()
                    End If
                End If
                ' Only the success path reaches this, because the empty-key and key-in-use
                ' branches return early.
                hasAnythingChanged = True
                UpdateWarnings()
                Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateKeyEdition()", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty or blank name is refused with a message. A valid name goes into the dictionary
    ''' entry and straight into the edited cell, with no full row refresh.
    ''' </summary>
    Private Sub ProcessTemplateNameEdition()
        If IsAnyTemplateSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateNameEdition()", False)
            Dim editedItem2 As EditedItem = TemplateEditTextBox.Tag
            Dim lvSubItem As ListViewItem.ListViewSubItem = editedItem2.item
            Dim selectedTemplateIndex As Integer = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey As String = Me.SelectedTemplateKey()
            Dim newTemplateName As String = Trim(TemplateEditTextBox.Text)
            If String.IsNullOrEmpty(newTemplateName) Then
                MessageBox.Show("Template name cannot be left empty.", "Incorrect template name", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                myTemplates.Item(selectedTemplateKey).Name = newTemplateName
                lvSubItem.Text = newTemplateName
                UpdateAvailableTemplateList()
                hasAnythingChanged = True
                UpdateWarnings()
            End If
            Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateNameEdition()", False)
        End If
    End Sub

    ''' <summary>
    ''' Applies a typed "x;y" dimension. Zero is raised to 1, and the dimension must stay a whole
    ''' multiple of the tile count on each axis. If it is not, a nearby tile count that divides it
    ''' is suggested, and both values are applied only when the user confirms.
    ''' </summary>
    Private Sub ProcessTemplateDimensionEdition()
        If IsAnyTemplateSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateDimensionEdition()", False)
            Dim editedItem2 As EditedItem = TemplateEditTextBox.Tag
            Dim lvSubItem As ListViewItem.ListViewSubItem = editedItem2.item
            Dim selectedTemplateIndex As Integer = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey As String = Me.SelectedTemplateKey()
            Dim newTemplateDimensionString As String = Trim(TemplateEditTextBox.Text)

            If String.IsNullOrEmpty(newTemplateDimensionString) Then
                MessageBox.Show("Template dimension cannot be left empty.", "Incorrect template dimension", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If IsValidXYFormat(newTemplateDimensionString) Then
                    Dim newDimension As RMXGEN_XY = GetXYValuesFromString(newTemplateDimensionString)
                    newDimension.X = Math.Max(1, newDimension.X)
                    newDimension.Y = Math.Max(1, newDimension.Y)

                    'Ensure coherence with tile count (if not, editing tile count is done by changing dimension, as it already has to be cleared up)
                    Dim correctTileCountX As Double = newDimension.X / myTemplates(selectedTemplateKey).Tiles.X
                    Dim correctTileCountY As Double = newDimension.Y / myTemplates(selectedTemplateKey).Tiles.Y
                    ' When both axes already divide evenly, the Else branch stores the dimension
                    ' and leaves the tile count unchanged.
                    If Not ((correctTileCountX Mod 1 = 0) And (correctTileCountY Mod 1 = 0)) Then
                        Dim suggestedTileCountX As Integer = myTemplates(selectedTemplateKey).Tiles.X
                        Dim suggestedTileCountY As Integer = myTemplates(selectedTemplateKey).Tiles.Y

                        If (correctTileCountX Mod 1 <> 0) Then
                            Dim change As Integer = 0
                            ' The search tries offsets 1, -1, 2, -2 and so on from the current
                            ' count until one divides the dimension. For dimension 100 and count 3
                            ' it tries 4 first, and 100 / 4 = 25 ends the search with 4. For
                            ' dimension 7 and count 3 it tries 4, 2 and 5, then 1, which ends it.
                            ' Because 1 divides any dimension, the loop ends at the latest when
                            ' the downward side reaches 1, as long as the current count is at
                            ' least 1.
                            While (correctTileCountX Mod 1 <> 0)
                                If change > 0 Then
                                    change = change * -1
                                Else
                                    change = change * -1
                                    change = change + 1
                                End If
                                suggestedTileCountX = myTemplates(selectedTemplateKey).Tiles.X + change
                                correctTileCountX = newDimension.X / suggestedTileCountX
                            End While
                        End If

                        If (correctTileCountY Mod 1 <> 0) Then
                            Dim change As Integer = 0
                            While (correctTileCountY Mod 1 <> 0)
                                If change > 0 Then
                                    change = change * -1
                                Else
                                    change = change * -1
                                    change = change + 1
                                End If
                                suggestedTileCountY = myTemplates(selectedTemplateKey).Tiles.Y + change
                                correctTileCountY = newDimension.Y / suggestedTileCountY
                            End While
                        End If

                        ' An axis that already divided evenly keeps its current count in the
                        ' suggestion. On Cancel nothing is changed: the dimension, the tile count
                        ' and the change flag all stay as they were.
                        If MessageBox.Show("The newly entered dimensions with the current tile count do not give integer values for tile size, " &
                                           " which isn't possible. From those values were recalculated possible tile count : " & $"({suggestedTileCountX} ; {suggestedTileCountY})" & vbCrLf & vbCrLf &
                                           "Do you want to apply this new value to the tile count or cancel your edition?", "Non-integer recalculated tile size", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
                            myTemplates.Item(selectedTemplateKey).Dimension.X = newDimension.X
                            myTemplates.Item(selectedTemplateKey).Dimension.Y = newDimension.Y
                            myTemplates.Item(selectedTemplateKey).Tiles.X = suggestedTileCountX
                            myTemplates.Item(selectedTemplateKey).Tiles.Y = suggestedTileCountY
                            RefreshTemplateListViewLine(selectedTemplateIndex)
                            hasAnythingChanged = True
                            UpdateWarnings()
                        End If
                    Else
                        ' Only the dimension changes here, so the tile size that follows from it
                        ' changes with it.
                        myTemplates.Item(selectedTemplateKey).Dimension.X = newDimension.X
                        myTemplates.Item(selectedTemplateKey).Dimension.Y = newDimension.Y

                        RefreshTemplateListViewLine(selectedTemplateIndex)
                        hasAnythingChanged = True
                        UpdateWarnings()
                    End If
                Else
                    MessageBox.Show("Template dimension must follow the format <x>;<y>.", "Incorrect template dimension format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateDimensionEdition()", False)
        End If
    End Sub

    ''' <summary>
    ''' Applies a new "x;y" tile count, raising zero to 1, and keeps the tile size fixed by
    ''' recomputing the dimension.
    ''' </summary>
    Private Sub ProcessTemplateTileCountEdition()
        If IsAnyTemplateSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateTileCountEdition()", False)
            Dim selectedTemplateIndex As Integer = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey As String = Me.SelectedTemplateKey()
            Dim newTemplateTileCountString As String = Trim(TemplateEditTextBox.Text)

            If String.IsNullOrEmpty(newTemplateTileCountString) Then
                MessageBox.Show("Template tile count cannot be left empty.", "Incorrect template tile count", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If IsValidXYFormat(newTemplateTileCountString) Then
                    ' The tile size is read before Tiles changes, so the dimension below is built
                    ' from the size as it was before the edit.
                    Dim tileSize As RMXGEN_XY = myTemplates(selectedTemplateKey).TileSize()
                    Dim newCount As RMXGEN_XY = GetXYValuesFromString(newTemplateTileCountString)
                    newCount.X = Math.Max(1, newCount.X)
                    newCount.Y = Math.Max(1, newCount.Y)
                    myTemplates.Item(selectedTemplateKey).Tiles.X = newCount.X
                    myTemplates.Item(selectedTemplateKey).Tiles.Y = newCount.Y
                    ' Dimension = new count × previous tile size. For example, with a tile size of
                    ' 32;32, a new count of 4;3 gives a dimension of 128;96.
                    myTemplates.Item(selectedTemplateKey).Dimension.X = myTemplates(selectedTemplateKey).Tiles.X * tileSize.X
                    myTemplates.Item(selectedTemplateKey).Dimension.Y = myTemplates(selectedTemplateKey).Tiles.Y * tileSize.Y

                    RefreshTemplateListViewLine(selectedTemplateIndex)
                    hasAnythingChanged = True
                    UpdateWarnings()
                Else
                    MessageBox.Show("Template tile count must follow the format <x>;<y>.", "Incorrect template tile count format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateTileCountEdition()", False)
        End If
    End Sub

    ''' <summary>
    ''' Applies a new "x;y" tile size, raising zero to 1. The tile count is kept and only the
    ''' dimension is recomputed.
    ''' </summary>
    Private Sub ProcessTemplateTileSizeEdition()
        If IsAnyTemplateSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateTileSizeEdition()", False)
            Dim editedItem2 As EditedItem = TemplateEditTextBox.Tag
            Dim lvSubItem As ListViewItem.ListViewSubItem = editedItem2.item
            Dim selectedTemplateIndex As Integer = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey As String = Me.SelectedTemplateKey()
            Dim newTileSizeString As String = Trim(TemplateEditTextBox.Text)
            If String.IsNullOrEmpty(newTileSizeString) Then
                MessageBox.Show("Template tile size cannot be left empty.", "Incorrect template tile size", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If IsValidXYFormat(newTileSizeString) Then
                    Dim oldSize As RMXGEN_XY = myTemplates(selectedTemplateKey).TileSize()
                    Dim newSize As RMXGEN_XY = GetXYValuesFromString(newTileSizeString)
                    newSize.X = Math.Max(1, newSize.X)
                    newSize.Y = Math.Max(1, newSize.Y)
                    ' Dimension = current count × new size. With 4;2 tiles and a size of 16;16,
                    ' the dimension becomes 64;32.
                    myTemplates.Item(selectedTemplateKey).Dimension.X = myTemplates(selectedTemplateKey).Tiles.X * newSize.X
                    myTemplates.Item(selectedTemplateKey).Dimension.Y = myTemplates(selectedTemplateKey).Tiles.Y * newSize.Y

                    RefreshTemplateListViewLine(selectedTemplateIndex)
                    hasAnythingChanged = True
                    UpdateWarnings()
                Else
                    MessageBox.Show("Template tile size must follow the format <x>;<y>.", "Incorrect template tile size format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateTileSizeEdition()", False)
        End If
    End Sub

    ''' <summary>
    ''' The combo index maps onto the color mode by adding 1, so index 0 gives mode value 1. The row
    ''' is refreshed and the change flag set only when the mode really differs.
    ''' </summary>
    Private Sub ProcessTemplateColorModeEdition(ByVal index As Integer)
        If IsAnyTemplateSelected() Then
            Logger.DebugStart("DatabaseTemplatesForm.ProcessTemplateColorModeEdition()", False)
            Dim selectedTemplateIndex As Integer = Me.SelectedTemplateIndex()
            Dim selectedTemplateKey As String = Me.SelectedTemplateKey()
            Dim newColorMode As RMXGEN_Template.COLOR_MODE = index + 1
            If myTemplates(selectedTemplateKey).Coloring <> newColorMode Then
                myTemplates.Item(selectedTemplateKey).Coloring = newColorMode
                RefreshTemplateListViewLine(selectedTemplateIndex)
                hasAnythingChanged = True
                UpdateWarnings()
            End If
            Logger.DebugEnd("DatabaseTemplatesForm.ProcessTemplateColorModeEdition()", False)
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected template everywhere: from the key list, from the dictionary and from
    ''' each template configuration. Resource files that used it have their template cleared. The
    ''' list view row is then removed and a neighbouring row is selected.
    ''' </summary>
    Private Sub ProcessTemplateRemoval()
        Dim selectedTemplateIndex As Integer = Me.SelectedTemplateIndex()
        Dim selectedTemplateKey As String = Me.SelectedTemplateKey()
        ' The key list and the list view rows are removed at the same index, which keeps the two
        ' aligned for later index-based lookups.
        templateKeyList.RemoveAt(selectedTemplateIndex)
        If myTemplates.ContainsKey(selectedTemplateKey) Then
            myTemplates.Remove(selectedTemplateKey)
        End If
        'We report it on Template config using it
        For Each templateConfig As RMXGEN_TemplateConfiguration In myTemplateConfigurations.Values
            If templateConfig.Templates.ContainsKey(selectedTemplateKey) Then
                templateConfig.Templates.Remove(selectedTemplateKey)
            End If
        Next
        For Each resource In myResources.Values
            For Each ResourceFile As RMXGEN_ResourceFile In resource.Files.Values
                If ResourceFile.Template = selectedTemplateKey Then
                    ' Resource files are not removed; their template is set to Nothing, so they
                    ' keep existing with no template.
                    ResourceFile.Template = Nothing
                End If
            Next
        Next

        TemplateListView.Items.RemoveAt(selectedTemplateIndex)
        'and we select the element at (same) removed index if any,  preceding index if it was the last element or don't select anything if there are no elements anymore
        If selectedTemplateIndex < TemplateListView.Items.Count Then
            TemplateListView.Items(selectedTemplateIndex).Selected = True
        ElseIf TemplateListView.Items.Count > 0 Then
            TemplateListView.Items(selectedTemplateIndex - 1).Selected = True
        End If
        UpdateAvailableTemplateList()
    End Sub

    ''' <summary>
    ''' Does for LayerOrderListView what DisplayTemplateEditionTextBox does for templates: the same
    ''' placement, width rule and EditedItem tag. It needs a selected layer row.
    ''' </summary>
    Private Sub DisplayLayerEditionTextBox(ByVal item As ListViewItem.ListViewSubItem, ByVal columnIndex As Integer, ByVal editType As String)

        Logger.DebugStart("DatabaseTemplatesForm.DisplayLayerEditionTextBox()", False)
        LayerOrderListView.EnsureVisible(LayerOrderListView.SelectedIndices(0))
        Dim target As Rectangle = item.Bounds()
        target.X += (LayerOrderListView.Location.X + 2)
        target.Y += (LayerOrderListView.Location.Y + 2)
        target.Width = LayerOrderListView.Columns(columnIndex).Width
        LayerEditTextBox.Bounds = target
        LayerEditTextBox.Text = item.Text
        Dim editedItem2 As New EditedItem
        editedItem2.item = item
        editedItem2.editType = editType
        LayerEditTextBox.Tag = editedItem2
        LayerEditTextBox.Visible = True
        LayerEditTextBox.BringToFront()
        LayerEditTextBox.Focus()

        Logger.DebugEnd("DatabaseTemplatesForm.DisplayLayerEditionTextBox()", False)
    End Sub

    ''' <summary>
    ''' The combo box starts on the entry whose text matches the cell. If no entry matches, IndexOf
    ''' gives -1, which leaves the combo with nothing selected.
    ''' </summary>
    Private Sub DisplayLayerEditionComboBox(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.DisplayLayerEditionComboBox()", False)
        LayerOrderListView.EnsureVisible(LayerOrderListView.SelectedIndices(0))
        Dim target As Rectangle = item.Bounds()
        target.X += (LayerOrderListView.Location.X + 2)
        target.Y += (LayerOrderListView.Location.Y + 2)
        LayerEditComboBox.Bounds = target
        LayerEditComboBox.Tag = Nothing
        ' As with the template combo, Tag is Nothing while SelectedIndex is set and only holds the
        ' cell afterwards.
        LayerEditComboBox.SelectedIndex = LayerEditComboBox.Items.IndexOf(item.Text)
        LayerEditComboBox.Tag = item
        LayerEditComboBox.Visible = True
        LayerEditComboBox.BringToFront()
        LayerEditComboBox.Focus()
        LayerEditComboBox.DroppedDown = True
        Logger.DebugEnd("DatabaseTemplatesForm.DisplayLayerEditionComboBox()", False)
    End Sub

    ''' <summary>
    ''' Keys only have to be unique within the given template's layers, so two templates can each
    ''' have "NewLayer1". Gaps are filled the same way as with template keys.
    ''' </summary>
    Private Function GetAvailableLayerKey(ByVal template As RMXGEN_Template) As String
        Dim prefix As String = "NewLayer"
        Dim index As Integer = 1
        While template.Layers.ContainsKey(String.Format("{0}{1}", prefix, index))
            index += 1
        End While
        prefix = String.Format("{0}{1}", prefix, index)
        Return prefix
    End Function

    ''' <summary>
    ''' Adds a layer to the selected template under a generated key, rebuilds the layer list and
    ''' selects its last row. That row is scrolled into view and opened for key editing.
    ''' </summary>
    Private Sub TriggerNewLayer()
        If IsAnyTemplateSelected() Then
            Dim template As RMXGEN_Template = SelectedTemplate()
            Dim newKey As String = GetAvailableLayerKey(template)
            template.AddLayer(newKey, newKey, "")
            ' The list view carries the "refresh" tag only while UpdateLayerOrderList runs, and
            ' the tag is cleared straight after.
            LayerOrderListView.Tag = "refresh"
            UpdateLayerOrderList()
            LayerOrderListView.Tag = Nothing
            LayerOrderListView.Items(LayerOrderListView.Items.Count - 1).Selected = True
            LayerOrderListView.Items(LayerOrderListView.Items.Count - 1).EnsureVisible()
            hasAnythingChanged = True
            UpdateWarnings()
            StartLayerKeyEdition(LayerOrderListView.SelectedItems(0).SubItems(0))
        End If
    End Sub

    Private Sub TriggerEditLayerKey()
        If IsAnyLayerSelected() Then
            StartLayerKeyEdition(LayerOrderListView.SelectedItems(0).SubItems(0))
        End If
    End Sub

    Private Sub TriggerEditLayerDescription()
        If IsAnyLayerSelected() Then
            StartLayerDescriptionEdition(LayerOrderListView.SelectedItems(0).SubItems(2))
        End If
    End Sub

    Private Sub TriggerEditLayerPart()
        If IsAnyLayerSelected() Then
            StartLayerPartEdition(LayerOrderListView.SelectedItems(0).SubItems(1))
        End If
    End Sub

    ''' <summary>
    ''' Moving up is ignored on the first row, so ProcessLayerMove only ever gets a target index
    ''' inside the list.
    ''' </summary>
    Private Sub TriggerMoveLayerUp()
        If IsAnyLayerSelected() Then
            If LayerOrderListView.SelectedIndices(0) > 0 Then
                Logger.DebugStart("DatabaseTemplatesForm.TriggerMoveLayerUp()", False)
                Dim selectedLayerIndex As Integer = LayerOrderListView.SelectedIndices(0)
                ProcessLayerMove(selectedLayerIndex, selectedLayerIndex - 1)
                Logger.DebugEnd("DatabaseTemplatesForm.TriggerMoveLayerUp()", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moving down is ignored on the last row, for the same reason as the upward move.
    ''' </summary>
    Private Sub TriggerMoveLayerDown()
        If IsAnyLayerSelected() Then
            If LayerOrderListView.SelectedIndices(0) < LayerOrderListView.Items.Count - 1 Then
                Logger.DebugStart("DatabaseTemplatesForm.TriggerMoveLayerDown()", False)
                Dim selectedLayerIndex As Integer = LayerOrderListView.SelectedIndices(0)
                ProcessLayerMove(selectedLayerIndex, selectedLayerIndex + 1)
                Logger.DebugEnd("DatabaseTemplatesForm.TriggerMoveLayerDown()", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Needs both a selected template and a selected layer. Like template removal, it asks for
    ''' confirmation only when RemovalConfirmationCheckBox is checked.
    ''' </summary>
    Private Sub TriggerRemoveLayer()
        If IsAnyTemplateSelected() And IsAnyLayerSelected() Then
            If Not RemovalConfirmationCheckBox.Checked OrElse MessageBox.Show("Are you sure you want to delete this layer? Resources using it will become unusable until they are assigned to a new layer.", "Confirm layer deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ProcessLayerRemoval()
                hasAnythingChanged = True
                UpdateWarnings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Layer keys are edited in column 0 through the shared text box, with the edit type "key".
    ''' </summary>
    Private Sub StartLayerKeyEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartLayerKeyEdition()", False)
        DisplayLayerEditionTextBox(item, 0, "key")
        Logger.DebugEnd("DatabaseTemplatesForm.StartLayerKeyEdition()", False)
    End Sub

    ''' <summary>
    ''' The layer part column is edited through the combo box, so no column index or edit type is
    ''' passed.
    ''' </summary>
    Private Sub StartLayerPartEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseTemplatesForm.StartLayerPartEdition()", False)
        DisplayLayerEditionComboBox(item)
        Logger.DebugEnd("DatabaseTemplatesForm.StartLayerPartEdition()", False)
    End Sub



End Class
