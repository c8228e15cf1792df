''' <summary>
''' Shows the mask colors of the selected character element and lets the user assign a gradient to
''' each mask from tabs, one per gradient category. RefreshPanel rebuilds the tabs, each holding a
''' tile list view, fills those lists with gradient icons, then lists the masks. Selecting a mask
''' switches to the tab of its first category, and selecting a gradient in a tab writes it to the
''' character and refreshes the preview. The flag fields and isModifyingColor let the selection
''' handlers tell events raised by refresh code from user clicks, so a rebuild does not switch tabs.
''' CreateTabs must run before AddGradientIcons and DeselectColorList, which use the dictionaries it
''' creates.
''' </summary>
Public Class ColorForm
    ''' <summary>
    ''' Set by RefreshMaskColorList so the selection event raised by the rebuild is handled even
    ''' with nothing selected; the handler resets it to False.
    ''' </summary>
    Private DebugTriggerFlagByCode_MaskColorListView As Boolean = False
    ''' <summary>
    ''' Keyed by category list view name and filled with False by CreateTabs; while False, events
    ''' reporting an empty selection in that list view are ignored.
    ''' </summary>
    Private DebugTriggerFlagByCode_TabColorListView As New Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Maps category key to an image list; every entry is the shared GradientsImageList.
    ''' </summary>
    Private imageListControls As Dictionary(Of String, ImageList)
    ''' <summary>
    ''' Maps category key to that category's tile list view.
    ''' </summary>
    Private listViewControls As Dictionary(Of String, ListView)
    ''' <summary>
    ''' True while a gradient click writes a color and rebuilds the mask list, so the mask selection
    ''' events this raises do not switch tabs.
    ''' </summary>
    Private isModifyingColor As Boolean = False

    Public Sub RefreshPanel()
        ' Display information about the character's masks color
        Logger.DebugStart("ColorForm.RefreshPanel()", False)

        ' Create the gradient category tab
        GradientTabs.SuspendLayout()
        CreateTabs()
        ' Must follow CreateTabs, because icons are added to the list views and dictionaries it
        ' creates.
        AddGradientIcons()
        GradientTabs.ResumeLayout()

        ' The mask list is filled after the tabs are rebuilt, so the tab switch it triggers
        ' selects a page that stays in place.
        RefreshMaskColorList()

        Logger.DebugEnd("ColorForm.RefreshPanel()", False)
    End Sub

    Public Sub RefreshMaskColorList()
        Logger.DebugStart("ColorForm.RefreshMaskColorList()", False)
        ' Clearing and reselecting items raises MaskColorListView_SelectedIndexChanged, which
        ' reads this flag to treat those events as code-triggered.
        DebugTriggerFlagByCode_MaskColorListView = True

        ' Fill the mask color list
        MaskColorListView.BeginUpdate()
        MaskColorListView.Items.Clear()
        ' A negative index means no element is selected, so the list stays empty.
        If 0 <= MainFormManager.SelectedCharacterElementIndex Then
            Dim selectedElement As RMXGEN_CharacterElement = CharacterHandler.CurrentCharacter().Elements(MainFormManager.SelectedCharacterElementIndex)
            Dim selectedTexture As RMXGEN_OrganizedResource = selectedElement.Resource
            For Each mask As String In selectedTexture.Masks(True)
                ' Masks unknown to the database are not listed.
                If Program.database.MaskColors.ContainsKey(mask) Then
                    ' A propagated entry wins over the element's own color even when it is
                    ' Nothing; e.g. a mask with a propagated Nothing and an element color "g1"
                    ' shows "none".
                    If CharacterHandler.CurrentCharacter.PropagatedMaskColors.ContainsKey(mask) Then
                        If CharacterHandler.CurrentCharacter.PropagatedMaskColors(mask) IsNot Nothing Then
                            ' Items are keyed by mask key, show the database name and use the
                            ' gradient key as image key.
                            MaskColorListView.Items.Add(mask, Program.database.MaskColors(mask).Name, CharacterHandler.CurrentCharacter.PropagatedMaskColors(mask))
                        Else
                            MaskColorListView.Items.Add(mask, Program.database.MaskColors(mask).Name, "none")
                        End If
                    ElseIf selectedElement.MaskColors.ContainsKey(mask) Then
                        If selectedElement.MaskColors(mask) IsNot Nothing Then
                            MaskColorListView.Items.Add(mask, Program.database.MaskColors(mask).Name, selectedElement.MaskColors(mask))
                        Else
                            MaskColorListView.Items.Add(mask, Program.database.MaskColors(mask).Name, "none")
                        End If
                    Else
                        MaskColorListView.Items.Add(mask, Program.database.MaskColors(mask).Name, "none")
                    End If
                End If
            Next
        End If
        MaskColorListView.EndUpdate()
        ' Select the first item of the list if it exists
        If 0 < MaskColorListView.Items.Count Then MaskColorListView.Items(0).Selected = True

        Logger.DebugEnd("ColorForm.RefreshMaskColorList()", False)
    End Sub

    Public Sub DeselectColorList()
        Logger.DebugStart("ColorForm.DeselectColorList()", False)
        ' Clearing a selection raises SelectedIndexChanged with nothing selected, which
        ' ListViewSelectedIndexChanged ignores while the name's flag is False.
        For Each color As ListView In listViewControls.Values
            ' Clear the selection items
            color.SelectedItems.Clear()
        Next
        Logger.DebugEnd("ColorForm.DeselectColorList()", False)
    End Sub

    Public Sub CreateTabs()
        Logger.DebugStart("ColorForm.CreateTabs()", False)

        DebugTriggerFlagByCode_TabColorListView = New Dictionary(Of String, Boolean)
        ' Pages are copied to an array, removed, then disposed, which also disposes their list
        ' views.
        Dim oldPages As TabPage() = GradientTabs.TabPages.Cast(Of TabPage)().ToArray()
        GradientTabs.TabPages.Clear()
        For Each oldPage As TabPage In oldPages
            oldPage.Dispose()
        Next
        imageListControls = New Dictionary(Of String, ImageList)
        listViewControls = New Dictionary(Of String, ListView)
        ' The shared image list is emptied; "none" is re-added at each category and gradient icons
        ' by AddGradientIcons.
        GradientsImageList.Images.Clear()

        ' Display tab
        For Each keyValuePair As KeyValuePair(Of String, String) In Program.database.GradientCategories
            ' ExecuteMaskColorListView_SelectedIndexChanged finds the tab by this
            ' "tabGradient_<key>" name; the text is the category's display value.
            Dim tabPage As New TabPage(keyValuePair.Value) With {
                .Name = String.Format("tabGradient_{0}", keyValuePair.Key)
            }

            ' Display ImageList
            Dim imageList As New ImageList With {
                .ImageSize = New Size(24, 24),
                .ColorDepth = ColorDepth.Depth32Bit
            }
            GradientsImageList.Images.Add("none", My.Resources.noColor)
            imageList.Images.Add("none", My.Resources.noColor)

            ' Display ListView items for gradient category
            Dim colorListView As New ListView With {
                .Name = "lsvColor_" & keyValuePair.Key,
                .View = View.Tile,
                .LargeImageList = GradientsImageList,
                .TileSize = New Size(30, 30),
                .MultiSelect = False,
                .Location = New Point(5, 5)
            }
            ' Leaves a 5-pixel margin inside the page; the anchors keep it as the page resizes.
            colorListView.Size = New Size(tabPage.Size.Width - 10, tabPage.Size.Height - 10)
            colorListView.ShowItemToolTips = True
            colorListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            With colorListView
                DebugTriggerFlagByCode_TabColorListView.Add(.Name, False)
                ' Selecting this item passes "none" to SetColor as the gradient key.
                .Items.Add("none", "", "none")
                .Items("none").ToolTipText = "Default color"

                ' Dictionary Add throws on a duplicate key; category keys come from a dictionary,
                ' so each is added once.
                imageListControls.Add(keyValuePair.Key, GradientsImageList)
                listViewControls.Add(keyValuePair.Key, colorListView)

                AddHandler colorListView.SelectedIndexChanged, AddressOf ListViewSelectedIndexChanged
                AddHandler colorListView.MouseDown, AddressOf ListViewMouseDown
            End With
            tabPage.Controls.Add(colorListView)
            ColorScheme.ApplyControlColorScheme(tabPage, Program.chosenColorScheme)
            GradientTabs.TabPages.Add(tabPage)
        Next

        Logger.DebugEnd("ColorForm.CreateTabs()", False)
    End Sub

    Public Sub AddGradientIcons()
        Logger.DebugStart("ColorForm.AddGradientIcons()", False)

        ' Add all gradients
        For Each keyValuePair As KeyValuePair(Of String, RMXGEN_Gradient) In Program.database.Gradients
            Dim category As String = keyValuePair.Value.Category
            ' A gradient whose category has no tab (an orphan, which the gradient editor warns of)
            ' cannot be selected, so it is not listed.
            If Not listViewControls.ContainsKey(category) Then Continue For
            Dim icon As Bitmap
            ' A cached bordered 24-pixel icon is preferred; otherwise one is generated.
            If Program.database.GeneratedBorderedGradientIcons24.ContainsKey(keyValuePair.Key) Then
                icon = Program.database.GeneratedBorderedGradientIcons24(keyValuePair.Key)
            Else
                icon = keyValuePair.Value.Icon(24, True)
            End If
            GradientsImageList.Images.Add(keyValuePair.Value.Name, icon)
            imageListControls(category).Images.Add(keyValuePair.Value.Name, icon)
            ' The image index is the last image in the category's list, this gradient's icon; e.g.
            ' with 5 images after the adds, index 4. The item key is the gradient key read later
            ' as the color to apply.
            listViewControls(category).Items.Add(keyValuePair.Key, keyValuePair.Value.Name, imageListControls(category).Images.Count - 1)
            listViewControls(category).Items(keyValuePair.Key).ToolTipText = keyValuePair.Value.Name
        Next

        Logger.DebugEnd("ColorForm.AddGradientIcons()", False)
    End Sub

    Private Sub ListViewMouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            ' The click point is in list view coordinates and is converted to screen coordinates
            ' for the menu.
            ColorContextMenuStrip.Show(DirectCast(sender, ListView).PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub
    Private Sub ListViewSelectedIndexChanged(sender As Object, e As EventArgs)
        Dim tabView As ListView = DirectCast(sender, ListView)

        ' Clearing a selection raises this event again with nothing selected; returning here
        ' avoids a second clear.
        If DebugTriggerFlagByCode_TabColorListView.ContainsKey(tabView.Name) AndAlso Not DebugTriggerFlagByCode_TabColorListView(tabView.Name) AndAlso tabView.SelectedItems.Count = 0 Then
            Return
        End If

        ' A gradient clicked with no mask selected, or a deselection, leaves the tab with nothing
        ' selected.
        If MaskColorListView.SelectedIndices.Count = 0 OrElse MaskColorListView.SelectedIndices(0) = -1 OrElse tabView.SelectedIndices.Count = 0 Then
            tabView.SelectedItems.Clear()
            Exit Sub
        End If
        If tabView.SelectedIndices(0) = -1 Then
            tabView.SelectedItems.Clear()
            Exit Sub
        End If

        Logger.DebugStartHandler("ColorForm.ListViewSelectedIndexChanged()", DebugTriggerFlagByCode_TabColorListView(tabView.Name))
        isModifyingColor = True
        Dim maskColorKey As String = MaskColorListView.SelectedItems(0).Name
        Dim gradientKey As String = tabView.SelectedItems(0).Name

        ' Clicking the gradient a mask already has changes nothing.
        If CharacterHandler.CurrentCharacter.GetColor(MainFormManager.SelectedCharacterElementIndex, maskColorKey) <> gradientKey Then
            ' Runs before SetColor, so it is given the character as it was before the change.
            MainFormManager.ExecuteAction(CharacterHandler.CurrentCharacter)

            CharacterHandler.CurrentCharacter.SetColor(MainFormManager.SelectedCharacterElementIndex, maskColorKey, gradientKey)
            ' RefreshMaskColorList rebuilds the list and selects item 0, so the mask index is
            ' remembered and reselected; this relies on the rebuild keeping the same mask order.
            Dim selectedIndex As Integer = MaskColorListView.SelectedIndices(0)
            RefreshMaskColorList()
            MaskColorListView.Items(selectedIndex).Selected = True
            MainFormManager.RefreshPreview()
        End If
        isModifyingColor = False
        Logger.DebugEndHandler("ColorForm.ListViewSelectedIndexChanged()", DebugTriggerFlagByCode_TabColorListView(tabView.Name))
        ' Reset for the next event from this list view.
        DebugTriggerFlagByCode_TabColorListView(tabView.Name) = False
    End Sub

    Private Sub MaskColorListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MaskColorListView.SelectedIndexChanged
        ' Empty-selection events are skipped unless a refresh raised them.
        If Not DebugTriggerFlagByCode_MaskColorListView AndAlso MaskColorListView.SelectedItems.Count = 0 Then
            Return
        End If
        ' During a gradient write only the flag is reset, so the current tab stays in place.
        If isModifyingColor Then
            DebugTriggerFlagByCode_MaskColorListView = False
        Else
            Logger.DebugStartHandler("ColorForm.MaskColorListView_SelectedIndexChanged()", DebugTriggerFlagByCode_MaskColorListView)
            ExecuteMaskColorListView_SelectedIndexChanged()
            Logger.DebugEndHandler("ColorForm.MaskColorListView_SelectedIndexChanged()", DebugTriggerFlagByCode_MaskColorListView)
            DebugTriggerFlagByCode_MaskColorListView = False
        End If
    End Sub
    Private Sub ExecuteMaskColorListView_SelectedIndexChanged()
        ' With no tabs there is nothing to select.
        If GradientTabs.TabPages.Count = 0 Then
            Exit Sub
        End If
        GradientTabs.SuspendLayout()
        If 0 < MaskColorListView.SelectedIndices.Count Then
            Dim maskColorKey As String = MaskColorListView.SelectedItems(0).Name
            Logger.Debug(String.Format("Selected maskColor key is {0}.", maskColorKey))

            If Program.database.MaskColors.ContainsKey(maskColorKey) Then
                ' Select first category
                Dim categoryKey As String = Program.database.MaskColors(maskColorKey).Categories.FirstOrDefault
                Logger.Debug(String.Format("Associated Mask Color category key is {0}.", categoryKey))
                If categoryKey Is Nothing Then
                    Logger.Warn("Select maskcolor key hasn't any category inside the database.")
                    ' Layout is resumed before the early exit to balance SuspendLayout.
                    GradientTabs.ResumeLayout()
                    Exit Sub
                End If
                ' Tab names are unique, so at most one page matches; if none does, the current tab
                ' stays.
                For Each page As TabPage In GradientTabs.TabPages
                    If page.Name = String.Format("tabGradient_{0}", categoryKey) Then
                        Logger.Debug(String.Format("Switching GradientTabs to page {0}.", page.Name))
                        GradientTabs.SelectTab(page)
                    End If
                Next
            Else
                Logger.Warn("Select maskcolor key doesn't exist inside the database.")
                ' An unknown mask falls back to the first tab.
                GradientTabs.SelectTab(0)
            End If
        Else
            ' With no mask selected the first tab is shown.
            GradientTabs.SelectTab(0)
        End If

        GradientTabs.ResumeLayout()
    End Sub

    Private Sub CreateNewGradientsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateNewGradientsToolStripMenuItem.Click
        ' Create the database form
        Using databaseGradientsForm As New DatabaseGradientsForm(False)
            databaseGradientsForm.ShowDialog(Me)
        End Using
    End Sub
End Class
