Public Class ImportResourcePackageRXGE1Panel

    Private Const UnsetMaskIndexString As String = "-- Unset --"

    ''' <summary>
    ''' Edition type and corresponding item. Used by edition internal management.
    ''' </summary>
    Private Structure EditedItem
        Public editType As String
        Public item As ListViewItem.ListViewSubItem
    End Structure
    ''' <summary>
    ''' Action type
    ''' </summary>
    Private Enum ImportActionType
        AssociateWith   'Used to associate corresponding entity to an existing one (selected from imported file)
        CreateNew       'Used to create a new element (template or mask color)
    End Enum
    ''' <summary>
    ''' Action on a corresponding (imported) item. Used for templates and mask colors.
    ''' </summary>
    Private Structure ImportAction
        Public actionType As ImportActionType   'Type of the action
        Public actionData As String             'Data used by the action (eg. Existing template name for template AssociateWith action or single color value to convert into a mask)
    End Structure

    Private importedData As RXGEPackage

    'Displayed items data
    Private templateKeys As List(Of String) = New List(Of String)
    Private templateActions As Dictionary(Of String, ImportAction) = New Dictionary(Of String, ImportAction)
    Private maskKeys As List(Of String) = New List(Of String)
    Private maskActions As Dictionary(Of String, ImportAction) = New Dictionary(Of String, ImportAction)
    Private resourceKeys As List(Of String) = New List(Of String)
    Private partIndexes As Dictionary(Of String, HashSet(Of String)) = New Dictionary(Of String, HashSet(Of String))

    ''' <summary>
    ''' Maps each mask index used by a resource file to the key of the mask color assigned to it. An
    ''' empty string means the index is known but still has no color, and it is reported as missing.
    ''' </summary>
    Private settedMaskIndexes As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)    'Contains setted mask color index (no index association if missing)
    ''' <summary>
    ''' Parallel to the combo box items: position i holds the mask index shown by combo item i.
    ''' Position 0 is always -1, for the unset entry.
    ''' </summary>
    Private maskIndexesComboList As List(Of Integer) = New List(Of Integer)                              'Mask color index associated to combo box items
    Public Sub New(parentForm As ImportResourcePackageForm, importedData As RXGEPackage)
        Me.InitializeComponent()
        Me.importedData = importedData
        ' Must be empty before LoadResourceList, which seeds it and then refreshes the resource
        ' list from it.
        Me.settedMaskIndexes = New Dictionary(Of Integer, String)
        LoadTemplateList()
        LoadResourceList()
        LoadMaskColorList()
    End Sub

    Private Sub ImportResourcePackageRXGE1Panel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
    Private Sub LoadTemplateList()
        'List: actions (based on current database content)
        Me.TemplateListView.BeginUpdate()
        Me.TemplateListView.Items.Clear()
        Me.templateKeys = New List(Of String)
        Me.templateActions = New Dictionary(Of String, ImportAction)
        'List: content
        For Each importedTemplate As KeyValuePair(Of String, RMXGEN_Template) In importedData.Templates
            Me.templateKeys.Add(importedTemplate.Key)
            'List: content (item)
            Dim item As ListViewItem = Me.TemplateListView.Items.Add(importedTemplate.Key)
            ' Dimension is shown as "X;Y", e.g. 96 by 128 gives "96;128".
            item.SubItems.Add($"{importedTemplate.Value.Dimension.X};{importedTemplate.Value.Dimension.Y}")
            If importedTemplate.Value.Coloring = RMXGEN_Template.COLOR_MODE.Files Then item.SubItems.Add("Files") Else item.SubItems.Add("Mask")
            'List: Actions (try to match template with an existing (Look for same size and color mode and keep the first))
            Dim matchTemplateName As String = Me.SearchMatchingTemplate(importedTemplate.Value)
            If matchTemplateName IsNot Nothing Then
                'Matching template found. New template will be dissociated (use imported resource, but assigned to this template. This template folder will not be imported). 
                item.SubItems.Add($"Match with current {matchTemplateName}")
                ' For AssociateWith, actionData holds the key of the matching database template.
                Me.templateActions.Add(importedTemplate.Key, New ImportAction() With {.actionType = ImportActionType.AssociateWith, .actionData = matchTemplateName})
            Else
                'No matching template found. New template will be created
                item.SubItems.Add("New template")
                Me.templateActions.Add(importedTemplate.Key, New ImportAction() With {.actionType = ImportActionType.CreateNew, .actionData = Nothing})
            End If
            item.Checked = True
        Next
        For i As Integer = 0 To Me.TemplateListView.Columns.Count - 1
            Me.TemplateListView.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
        Next
        Me.TemplateListView.EndUpdate()
    End Sub
    Private Sub LoadMaskColorList()
        'List: actions (based on current database content)
        Me.MaskColorListView.BeginUpdate()
        Me.MaskColorListView.Items.Clear()
        ' Images are cleared with the items, because each item finds its preview through an image
        ' key equal to its mask key.
        Me.ColorImageList.Images.Clear()
        'List: content
        Dim importedCategoryKeys As List(Of String) = Me.importedData.MaskColors.Keys.ToList
        ' Sorted keys give the row order of MaskColorListView, so row i is always maskKeys(i);
        ' ProcessMaskColorIndexEdition relies on this to find the edited key.
        Me.maskKeys = Me.importedData.MaskColors.Keys.ToList
        Me.maskKeys.Sort()
        Me.maskActions = New Dictionary(Of String, ImportAction)
        For Each key As String In Me.maskKeys
            Dim importedMaskColor As RMXGEN_MaskColor = Me.importedData.MaskColors(key)
            Dim item As ListViewItem = Me.MaskColorListView.Items.Add(importedMaskColor.Name)
            item.SubItems.Add(UnsetMaskIndexString)
            'List: Actions (try to match mask color (same RGB values) and keep the first one)
            Dim exitstingKey As String = Me.SearchMatchingMaskColor(importedMaskColor)
            If exitstingKey IsNot Nothing Then
                'Matching mask color found. New mask color will be dissociated (this mask color will not be imported). 
                item.SubItems.Add($"Match with current {exitstingKey}")
                Me.maskActions.Add(key, New ImportAction With {.actionType = ImportActionType.AssociateWith, .actionData = exitstingKey})
            Else
                'No matching mask color found. New mask color will be created
                item.SubItems.Add("New mask color")
                Me.maskActions.Add(key, New ImportAction With {.actionType = ImportActionType.CreateNew, .actionData = Nothing})
            End If
            'Create color image
            Dim colorPreview As Bitmap = New Bitmap(16, 16)
            Using graph As Graphics = Graphics.FromImage(colorPreview), brush As New SolidBrush(importedMaskColor.Color.ToColor)
                graph.FillRectangle(brush, New Rectangle(0, 0, 16, 16))
            End Using
            ' The image key is the mask key, which keeps previews unique per mask color.
            Me.ColorImageList.Images.Add(key, colorPreview)
            item.ImageKey = key
        Next
        For i As Integer = 0 To Me.MaskColorListView.Columns.Count - 1
            Me.MaskColorListView.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
        Next
        Me.MaskColorListView.EndUpdate()
    End Sub
    Private Sub RefreshResourceList()
        Dim errors As HashSet(Of Integer) = New HashSet(Of Integer)
        Me.ResourceListView.BeginUpdate()
        Me.ResourceListView.Items.Clear()
        For Each importedResource As KeyValuePair(Of String, RMXGEN_Resource) In Me.importedData.Resources
            Dim item As ListViewItem = Me.ResourceListView.Items.Add(importedResource.Key)
            ' Needed so the red ForeColor set on the mask index sub item is not overridden by the
            ' item style.
            item.UseItemStyleForSubItems = False
            item.SubItems.Add(String.Join(", ", importedResource.Value.Categories))
            item.SubItems.Add(importedResource.Value.Part)
            item.SubItems.Add(String.Join(", ", importedResource.Value.Authors))
            Dim indexe_set As HashSet(Of String) = New HashSet(Of String)
            For Each importedResourceFile As KeyValuePair(Of String, RMXGEN_ResourceFile) In importedResource.Value.Files
                ' MaskID is text; only values above zero count as mask indexes. The empty MaskID
                ' of a mask picture counts as none.
                If Val(importedResourceFile.Value.MaskID) > 0 Then
                    indexe_set.Add(importedResourceFile.Value.MaskID)
                End If
            Next
            If indexe_set.Count > 0 Then
                Dim indexes As List(Of String) = indexe_set.ToList
                ' Sorted as text, so "10" is listed before "2".
                indexes.Sort()
                item.SubItems.Add(String.Join(", ", indexes.ToArray))
                Dim defined As Boolean = True
                For Each indexstring As String In indexes
                    ' An index is missing when it was never seeded or when no mask color holds it
                    ' yet.
                    If (Not Me.settedMaskIndexes.ContainsKey(CInt(indexstring))) OrElse Me.settedMaskIndexes(CInt(indexstring)) = "" Then
                        errors.Add(CInt(indexstring))
                        defined = False
                    End If
                Next
                item.SubItems(4).ForeColor = If(defined, SystemColors.ControlText, Color.Red)
            Else
                item.SubItems.Add("-- None --")
            End If
        Next
        For i As Integer = 0 To Me.ResourceListView.Columns.Count - 1
            Me.ResourceListView.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
        Next
        Me.ResourceListView.EndUpdate()
        If errors.Count > 0 Then
            Dim sortedErrors As List(Of Integer) = errors.ToList
            sortedErrors.Sort()
            ' Errors are sorted as integers here, so 2 is listed before 10.
            Me.MissingIndexAssociationLabel.Text = $"Missing index association: {Join(sortedErrors.Select(Of String)(Function(i) i.ToString).ToArray, ", ")}"
        Else
            Me.MissingIndexAssociationLabel.Text = "No missing index association"
        End If
    End Sub
    Private Sub LoadResourceList()
        Me.resourceKeys = New List(Of String)
        Me.partIndexes = New Dictionary(Of String, HashSet(Of String))
        For Each importedResource As KeyValuePair(Of String, RMXGEN_Resource) In Me.importedData.Resources
            Me.resourceKeys.Add(importedResource.Key)
            Dim maskIndexes As HashSet(Of String) = New HashSet(Of String)
            ' A part gets an entry even when none of its files has a mask; it then adds no combo
            ' items.
            If Not Me.partIndexes.ContainsKey(importedResource.Value.Part) Then Me.partIndexes.Add(importedResource.Value.Part, New HashSet(Of String))
            For Each importedResourceFile As KeyValuePair(Of String, RMXGEN_ResourceFile) In importedResource.Value.Files
                If Val(importedResourceFile.Value.MaskID) > 0 Then
                    ' Seeds every positive index with "" so it counts as missing until a mask
                    ' color is assigned to it.
                    If Not Me.settedMaskIndexes.ContainsKey(CInt(importedResourceFile.Value.MaskID)) Then Me.settedMaskIndexes.Add(CInt(importedResourceFile.Value.MaskID), "")
                    Me.partIndexes(importedResource.Value.Part).Add(importedResourceFile.Value.MaskID)
                End If
            Next
        Next
        Me.RefreshResourceList()
    End Sub

    'Search corresponding element function
    Private Function SearchMatchingTemplate(importedTemplate As RMXGEN_Template) As String
        'Cherche si un template avec mêmes dimensions et couleur modes existe
        For Each templateInfo As KeyValuePair(Of String, RMXGEN_Template) In Program.Database.Templates
            ' Only size and color mode are compared; the first database template that matches, in
            ' enumeration order, is kept.
            If importedTemplate.Dimension.X = templateInfo.Value.Dimension.X AndAlso
               importedTemplate.Dimension.Y = templateInfo.Value.Dimension.Y AndAlso
               importedTemplate.Coloring = templateInfo.Value.Coloring Then Return templateInfo.Key
        Next
        Return Nothing
    End Function
    Private Function SearchMatchingMaskColor(importedMaskColor As RMXGEN_MaskColor) As String
        'Cherche si une couleur de masque avec les mêmes composantes RVB existe. 
        For Each maskColorInfo As KeyValuePair(Of String, RMXGEN_MaskColor) In Program.Database.MaskColors
            ' Alpha is not compared, so colors differing only in transparency match.
            If importedMaskColor.Color.R = maskColorInfo.Value.Color.R AndAlso
                importedMaskColor.Color.G = maskColorInfo.Value.Color.G AndAlso
                importedMaskColor.Color.B = maskColorInfo.Value.Color.B Then Return maskColorInfo.Key
        Next
        Return Nothing
    End Function

    'Mask color processing
    Private Sub MaskColorListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MaskColorListView.MouseDoubleClick
        Dim thr As ListViewHitTestInfo = Me.MaskColorListView.HitTest(e.Location)
        If thr.Item IsNot Nothing AndAlso thr.SubItem IsNot Nothing Then
            Logger.DebugStartHandler("ImportResourcePackageRXGE1Panel.MaskColorListView_MouseDoubleClick()", False)
            ' Sub item 0 is the name, 1 the index and 2 the action; only 1 and 2 are editable.
            Dim subitemIndex As Integer = thr.Item.SubItems.IndexOf(thr.SubItem)
            Select Case subitemIndex
                Case 1 : StartMaskColorIndexEdition(thr.SubItem)
                Case 2 : StartMaskColorActionEdition(thr.SubItem)
            End Select
            Logger.DebugEndHandler("ImportResourcePackageRXGE1Panel.MaskColorListView_MouseDoubleClick()", False)
        End If
    End Sub
    Private Sub StartMaskColorIndexEdition(item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("ImportResourcePackageRXGE1Panel.StartMaskColorIndexEdition()", False)
        Me.maskIndexesComboList = New List(Of Integer)
        Me.MaskColorEditIndexComboBox.BeginUpdate()
        Me.MaskColorEditIndexComboBox.Items.Clear()
        Me.MaskColorEditIndexComboBox.Items.Add(UnsetMaskIndexString)
        Me.maskIndexesComboList.Add(-1)
        'Set mask color index
        For Each part As KeyValuePair(Of String, HashSet(Of String)) In Me.partIndexes
            For Each indexstring As String In part.Value
                Me.maskIndexesComboList.Add(CInt(indexstring))
                Me.MaskColorEditIndexComboBox.Items.Add($"{part.Key} - Index {indexstring}")
            Next
        Next
        Me.MaskColorEditIndexComboBox.EndUpdate()
        'Set positionning
        DisplayMaskColorIndexEditionComboBox(item)
        Logger.DebugEnd("ImportResourcePackageRXGE1Panel.StartMaskColorIndexEdition()", False)
    End Sub
    Private Sub StartMaskColorActionEdition(item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("ImportResourcePackageRXGE1Panel.StartMaskColorActionEdition()", False)
        Logger.DebugEnd("ImportResourcePackageRXGE1Panel.StartMaskColorActionEdition()", False)
    End Sub
    Private Sub DisplayMaskColorIndexEditionComboBox(item As ListViewItem.ListViewSubItem)
        ' Relies on the double-clicked row being selected; MultiSelect is False, so index 0 is the
        ' only selection.
        Me.MaskColorListView.EnsureVisible(Me.MaskColorListView.SelectedIndices(0))
        Dim pos As Rectangle = item.Bounds
        pos.X += Me.TemplateListView.Location.X + 2
        pos.Y += Me.TemplateListView.Location.Y + 2
        Me.MaskColorEditIndexComboBox.Bounds = pos
        ResizeComboBoxToContent(Me.MaskColorEditIndexComboBox)
        ' Tag is cleared before SelectedIndex is set to the row's current entry, so the
        ' SelectedIndexChanged handler returns early and does not treat this preset as a user
        ' choice. The Tag is set again right after, so the next change is processed.
        Me.MaskColorEditIndexComboBox.Tag = Nothing
        Me.MaskColorEditIndexComboBox.SelectedIndex = Me.maskIndexesComboList.IndexOf(If(item.Text = UnsetMaskIndexString, -1, CInt(item.Text)))
        Me.MaskColorEditIndexComboBox.Tag = item
        Me.MaskColorEditIndexComboBox.Visible = True
        Me.MaskColorEditIndexComboBox.BringToFront()
        Me.MaskColorEditIndexComboBox.Focus()
        ' Opens the list at once, so one double click leads straight to the choice.
        Me.MaskColorEditIndexComboBox.DroppedDown = True
    End Sub
    Private Sub ResizeComboBoxToContent(comboBox As ComboBox)
        Dim maxwidth As Integer = 0
        Dim itemWidth As Integer
        Using graph As Graphics = comboBox.CreateGraphics()
            For Each obj As Object In comboBox.Items
                ' Widths are rounded to whole pixels by CInt.
                itemWidth = CInt(graph.MeasureString(obj.ToString, comboBox.Font).Width)
                If itemWidth > maxwidth Then maxwidth = itemWidth
            Next
        End Using
        'Add vertical scrollbar width + padding, to avoid resizing if scroll is needed
        maxwidth += SystemInformation.VerticalScrollBarWidth + 10
        comboBox.Width = maxwidth
    End Sub
    Private Sub MaskColorEditIndexComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MaskColorEditIndexComboBox.SelectedIndexChanged
        ' Ignores selection changes made while the combo box is being prepared.
        If Me.MaskColorEditIndexComboBox.Tag Is Nothing Then Return
        Logger.DebugStartHandler("ImportResourcePackageRXGE1Panel.MaskColorEditIndexComboBox_SelectedIndexChanged()", False)
        ' The combo box is hidden before processing, so the refresh runs with the editor already
        ' closed.
        Me.MaskColorEditIndexComboBox.Visible = False
        ProcessMaskColorIndexEdition(Me.MaskColorEditIndexComboBox.SelectedIndex)
        Logger.DebugEndHandler("ImportResourcePackageRXGE1Panel.MaskColorEditIndexComboBox_SelectedIndexChanged()", False)
    End Sub
    Private Sub MaskColorEditIndexComboBox_Leave(sender As Object, e As EventArgs) Handles MaskColorEditIndexComboBox.Leave
        Logger.DebugStartHandler("ImportResourcePackageRXGE1Panel.MaskColorEditIndexComboBox()", False)
        Me.MaskColorEditIndexComboBox.Visible = False
        Logger.DebugEndHandler("ImportResourcePackageRXGE1Panel.MaskColorEditIndexComboBox()", False)
    End Sub
    ''' <summary>
    ''' index is the combo box position, not a mask index; position 0 is the unset entry and maps to
    ''' -1.
    ''' </summary>
    Private Sub ProcessMaskColorIndexEdition(index As Integer)
        Dim edittedIndex As Integer = Me.MaskColorListView.SelectedIndices(0)
        Dim key As String = Me.maskKeys(edittedIndex)
        Dim indexNum As Integer = Me.maskIndexesComboList(index)
        Dim indexString As String = Me.MaskColorListView.Items(edittedIndex).SubItems(1).Text
        'Traitement de l'indice

        If indexString = UnsetMaskIndexString Then
            ' Position 0 is the unset entry, so no index is taken.
            If index > 0 Then
                Me.settedMaskIndexes(indexNum) = key
            End If
        Else
            ' When not unset, the Index cell always holds the number written when the index was
            ' last assigned.
            Dim previousIndex As Integer = CInt(indexString)
            ' The previous index is released only if it still points to this mask color, since
            ' another color may have taken it since.
            If Me.settedMaskIndexes.ContainsKey(previousIndex) AndAlso Me.settedMaskIndexes(previousIndex) = key Then Me.settedMaskIndexes(previousIndex) = ""
            If index > 0 Then
                ' Assigning overwrites whichever mask color held this index before.
                Me.settedMaskIndexes(indexNum) = key
            End If
        End If
        'On met à jour les indices
        If index = 0 Then
            Me.MaskColorListView.Items(edittedIndex).SubItems(1).Text = UnsetMaskIndexString
        Else
            Me.MaskColorListView.Items(edittedIndex).SubItems(1).Text = CStr(indexNum)
        End If
        'On met à jour la liste des indices
        Me.RefreshResourceList()
    End Sub

End Class
