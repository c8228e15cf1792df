' Loads the template editor's data and fills its lists. On load the form takes its template,
' configuration and resource collections from Program.database, keeps them in its own fields, and
' builds the template, part, configuration and available-template controls from those fields. Each
' list rebuild also refills a parallel key list, so a row index maps back to a dictionary key, and
' raises a codeTrigger flag while it runs so that change handlers can tell the code's own edits
' from the user's. FormClosing asks for confirmation when there are changes and closingOk is not
' set.
Partial Public Class DatabaseTemplatesForm
    Inherits System.Windows.Forms.Form

    Private Sub DatabaseTemplatesForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DoubleBuffered = True

        'Application Color Scheme
        ColorScheme.ApplyFormColorScheme(Me, Program.chosenColorScheme)

        ' Both flags start cleared, so closing right after opening needs no confirmation.
        hasAnythingChanged = False
        closingOk = False

        ' The clones must exist before SetupUI, because every list below reads myTemplates,
        ' myTemplateConfigurations or myResources.
        InitiateClones()

        SetupUI()

        UpdateWarnings()
    End Sub

    Private Sub DatabaseTemplatesForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Logger.DebugStartHandler($"DatabaseTemplatesForm.DatabaseTemplatesForm_FormClosing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)
        ' Confirmation is only needed when the close was not flagged as intended and something was
        ' edited. Answering No sets e.Cancel, so the form stays open with its edits.
        If Not closingOk AndAlso hasAnythingChanged Then
            If MessageBox.Show("Are you sure you want to cancel any change you've made?", "Cancel all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                e.Cancel = True
            End If
        End If
        Logger.DebugEndHandler($"DatabaseTemplatesForm.DatabaseTemplatesForm_FormClosing(closingOk={closingOk},hasAnythingChanged={hasAnythingChanged})", True)

        ' closingOk is cleared after every close attempt, so a later close is confirmed again
        ' unless the flag is set once more.
        closingOk = False
    End Sub

#Region "Init"

    Private Sub InitiateClones()
        Logger.DebugStart("DatabaseTemplatesForm.InitiateClones()", False)
        ' The form edits its own fields; the lists never read Program.database's template
        ' collections directly.
        myTemplates = Program.database.CloneTemplates
        myTemplateConfigurations = Program.database.CloneTemplateConfigurations
        myResources = Program.database.CloneResources
        Logger.DebugEnd("DatabaseTemplatesForm.InitiateClones()", False)
    End Sub

    ''' <summary>
    ''' The order matters: the configuration list selects its first row before
    ''' UpdateAvailableTemplateList runs, and that method lists nothing unless a configuration is
    ''' selected. The layer order list is not built here, because it depends on a selected template.
    ''' </summary>
    Private Sub SetupUI()
        Logger.DebugStart("DatabaseTemplatesForm.SetupUI()", False)
        UpdateTemplateList()
        UpdatePartList()
        UpdateTemplateConfigurationList()
        UpdateTemplateConfigurationActions()
        UpdateAvailableTemplateList()
        UpdateAvailableTemplateActions()
        Logger.DebugEnd("DatabaseTemplatesForm.SetupUI()", False)
    End Sub
#End Region

#Region "Generate"
    Private Sub UpdateTemplateList()
        Logger.DebugStart("DatabaseTemplatesForm.UpdateTemplateList()", False)
        ' The flag is still set when the first row is selected below, so that selection also
        ' counts as a code change.
        codeTriggerTemplateListView = True

        ' templateKeyList is rebuilt in the same order as the rows, so row i shows the template
        ' whose key is templateKeyList(i). RefreshTemplateListViewLine depends on this.
        templateKeyList = New List(Of String)

        TemplateListView.BeginUpdate()
        TemplateListView.Items.Clear()

        'Add entries
        For Each template In myTemplates
            Logger.Debug($"Adding template {template.Key}")
            Dim tileSize = template.Value.TileSize
            templateKeyList.Add(template.Key)
            Dim newItem = TemplateListView.Items.Add(template.Key)
            newItem.SubItems.Add(template.Value.Name)
            newItem.SubItems.Add($"{template.Value.Dimension.X};{template.Value.Dimension.Y}")
            newItem.SubItems.Add($"{template.Value.Tiles.X};{template.Value.Tiles.Y}")
            newItem.SubItems.Add($"{tileSize.X};{tileSize.Y}")
            ' Any coloring mode other than Files is shown as Mask.
            If template.Value.Coloring = RMXGEN_Template.COLOR_MODE.Files Then
                newItem.SubItems.Add($"Files")
            Else
                newItem.SubItems.Add($"Mask")
            End If
        Next

        'Resize Columns
        For i = 0 To 5
            TemplateListView.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
            If TemplateListView.Columns(i).Width < minimumTemplateColumnSizes(i) Then
                TemplateListView.Columns(i).Width = minimumTemplateColumnSizes(i)
            End If
        Next

        TemplateListView.EndUpdate()

        ' The first row is selected only when there is one, so an empty template dictionary leaves
        ' nothing selected.
        If TemplateListView.Items.Count > 0 Then
            TemplateListView.Items(0).Selected = True
        End If

        codeTriggerTemplateListView = False
        Logger.DebugEnd("DatabaseTemplatesForm.UpdateTemplateList()", False)
    End Sub

    Private Sub UpdateTemplateConfigurationList()
        Logger.DebugStart("DatabaseTemplatesForm.UpdateTemplateConfigurationList()", False)

        ' This is the parallel key list for configuration rows, with row i matching
        ' templateConfigurationKeyList(i). Unlike the other rebuilds, this one sets no codeTrigger
        ' flag.
        templateConfigurationKeyList = New List(Of String)

        TemplateConfigurationListView.BeginUpdate()
        TemplateConfigurationListView.Items.Clear()

        'Add entries
        For Each configuration As KeyValuePair(Of String, RMXGEN_TemplateConfiguration) In myTemplateConfigurations
            templateConfigurationKeyList.Add(configuration.Key)
            Dim newItem = TemplateConfigurationListView.Items.Add(configuration.Key)
            newItem.SubItems.Add(configuration.Value.Name)
            newItem.SubItems.Add(configuration.Value.Description)
        Next

        'Resize Columns
        For i = 0 To 2
            TemplateConfigurationListView.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
            If TemplateConfigurationListView.Columns(i).Width < minimumTemplateConfigurationColumnSizes(i) Then
                TemplateConfigurationListView.Columns(i).Width = minimumTemplateConfigurationColumnSizes(i)
            End If
        Next

        TemplateConfigurationListView.EndUpdate()

        If TemplateConfigurationListView.Items.Count > 0 Then
            TemplateConfigurationListView.Items(0).Selected = True
        End If

        Logger.DebugEnd("DatabaseTemplatesForm.UpdateTemplateConfigurationList()", False)
    End Sub

    Private Sub UpdateLayerOrderList()
        Logger.DebugStart("DatabaseTemplatesForm.UpdateLayerOrderList()", False)
        codeTriggerLayerOrderListView = True

        LayerOrderListView.BeginUpdate()
        LayerOrderListView.Items.Clear()

        ' Without a selected template, the list is left empty and its columns are not resized.
        If IsAnyTemplateSelected() Then
            Dim chosenTemplate = SelectedTemplate()
            'Add entries
            For Each key In chosenTemplate.LayerOrder
                Dim newItem = LayerOrderListView.Items.Add(key)
                If Not String.IsNullOrEmpty(chosenTemplate.Layers(key).AssociatedPart) Then
                    newItem.SubItems.Add(chosenTemplate.Layers(key).AssociatedPart)
                Else
                    newItem.SubItems.Add($"/!\ Empty /!\")
                End If
                newItem.SubItems.Add(chosenTemplate.Layers(key).Description)
            Next

            'Resize Columns
            For i = 0 To 2
                LayerOrderListView.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
                If LayerOrderListView.Columns(i).Width < minimumLayerColumnSizes(i) Then
                    LayerOrderListView.Columns(i).Width = minimumLayerColumnSizes(i)
                End If
            Next
        End If

        LayerOrderListView.EndUpdate()

        ' Selecting the first row happens after EndUpdate but while codeTriggerLayerOrderListView
        ' is still set.
        If LayerOrderListView.Items.Count > 0 Then
            LayerOrderListView.Items(0).Selected = True
        End If

        codeTriggerLayerOrderListView = False
        Logger.DebugEnd("DatabaseTemplatesForm.UpdateLayerOrderList()", False)
    End Sub

    Private Sub UpdateAvailableTemplateList()
        Logger.DebugStart("DatabaseTemplatesForm.UpdateAvailableTemplateList()", False)
        codeTriggerAvailableTemplateListView = True

        ' availableTemplateKeyList maps each row back to a template key, with row i matching key
        ' i.
        availableTemplateKeyList = New List(Of String)

        AvailableTemplatesListView.BeginUpdate()
        AvailableTemplatesListView.Items.Clear()

        If IsAnyTemplateConfigurationSelected() Then
            Dim chosenConfiguration = SelectedTemplateConfiguration()
            'Add entries
            For Each template In myTemplates
                availableTemplateKeyList.Add(template.Key)
                Dim newItem = AvailableTemplatesListView.Items.Add($"[{template.Key}] - {template.Value.Name}")
                If chosenConfiguration.Templates.ContainsKey(template.Key) Then
                    Dim configurationData = chosenConfiguration.Templates(template.Key)
                    newItem.SubItems.Add($"{configurationData.ScreenLocation.X};{configurationData.ScreenLocation.Y}")
                    newItem.SubItems.Add($"{configurationData.ElementsPerSheet.X};{configurationData.ElementsPerSheet.Y}")
                    newItem.Checked = True
                Else
                    newItem.SubItems.Add($"---")
                    newItem.SubItems.Add($"---")
                    newItem.Checked = False
                End If
            Next
        End If

        'Resize Columns
        For i = 0 To 2
            AvailableTemplatesListView.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
            If AvailableTemplatesListView.Columns(i).Width < minimumAvailableTemplateSizes(i) Then
                AvailableTemplatesListView.Columns(i).Width = minimumAvailableTemplateSizes(i)
            End If
        Next

        AvailableTemplatesListView.EndUpdate()

        ' The flag covers the row rebuild and the Checked assignments made above.
        codeTriggerAvailableTemplateListView = False
        Logger.DebugEnd("DatabaseTemplatesForm.UpdateAvailableTemplateList()", False)
    End Sub

    ''' <summary>
    ''' This rewrites one row's six cells in place instead of rebuilding the whole list. The index
    ''' is resolved through templateKeyList, so the list must not have been reordered since
    ''' UpdateTemplateList ran. An index at or past the end of the key list is ignored.
    ''' </summary>
    Private Sub RefreshTemplateListViewLine(index As Integer)
        If templateKeyList.Count > index Then
            Dim chosenTemplate = myTemplates(templateKeyList(index))
            Dim tileSize = chosenTemplate.TileSize
            Dim refreshedItem = TemplateListView.Items(index)
            ' Cell 0 is taken from chosenTemplate.Key, not from the key stored in templateKeyList.
            refreshedItem.SubItems(0) = New ListViewItem.ListViewSubItem(refreshedItem, chosenTemplate.Key)
            refreshedItem.SubItems(1) = New ListViewItem.ListViewSubItem(refreshedItem, chosenTemplate.Name)
            refreshedItem.SubItems(2) = New ListViewItem.ListViewSubItem(refreshedItem, $"{chosenTemplate.Dimension.X};{chosenTemplate.Dimension.Y}")
            refreshedItem.SubItems(3) = New ListViewItem.ListViewSubItem(refreshedItem, $"{chosenTemplate.Tiles.X};{chosenTemplate.Tiles.Y}")
            refreshedItem.SubItems(4) = New ListViewItem.ListViewSubItem(refreshedItem, $"{tileSize.X};{tileSize.Y}")
            If chosenTemplate.Coloring = RMXGEN_Template.COLOR_MODE.Files Then
                refreshedItem.SubItems(5) = New ListViewItem.ListViewSubItem(refreshedItem, $"Files")
            Else
                refreshedItem.SubItems(5) = New ListViewItem.ListViewSubItem(refreshedItem, $"Mask")
            End If
        End If
    End Sub

    Private Sub RefreshAvailableTemplateListViewLine(index As Integer)
        ' The row is only refreshed while a configuration is selected, because its check state and
        ' cells depend on that configuration.
        If availableTemplateKeyList.Count > index And IsAnyTemplateConfigurationSelected() Then
            ' The flag is set only for the duration of this row's update, which covers the change
            ' to Checked.
            codeTriggerAvailableTemplateListView = True
            Dim configuration = SelectedTemplateConfiguration()
            Dim templateKey = availableTemplateKeyList(index)
            Dim refreshedItem = AvailableTemplatesListView.Items(index)
            ' The display text uses the same "[key] - name" format as UpdateAvailableTemplateList,
            ' so a refreshed row looks the same as a rebuilt one.
            refreshedItem.SubItems(0) = New ListViewItem.ListViewSubItem(refreshedItem, $"[{templateKey}] - {myTemplates(templateKey).Name}")
            If configuration.Templates.ContainsKey(templateKey) Then
                Dim configurationData = configuration.Templates(templateKey)
                refreshedItem.SubItems(1) = New ListViewItem.ListViewSubItem(refreshedItem, $"{configurationData.ScreenLocation.X};{configurationData.ScreenLocation.Y}")
                refreshedItem.SubItems(2) = New ListViewItem.ListViewSubItem(refreshedItem, $"{configurationData.ElementsPerSheet.X};{configurationData.ElementsPerSheet.Y}")
                refreshedItem.Checked = True
            Else
                refreshedItem.SubItems(1) = New ListViewItem.ListViewSubItem(refreshedItem, $"---")
                refreshedItem.SubItems(2) = New ListViewItem.ListViewSubItem(refreshedItem, $"---")
                refreshedItem.Checked = False
            End If
            codeTriggerAvailableTemplateListView = False
        End If
    End Sub

    ''' <summary>
    ''' This sets no codeTrigger flag. The choices come from Program.database.Parts.Order, not from
    ''' a cloned collection, and appear in that order.
    ''' </summary>
    Private Sub UpdatePartList()
        'Add entries
        LayerEditComboBox.BeginUpdate()
        LayerEditComboBox.Items.Clear()
        For Each item In Program.database.Parts.Order
            LayerEditComboBox.Items.Add(item)
        Next
        LayerEditComboBox.EndUpdate()
    End Sub
#End Region
End Class
