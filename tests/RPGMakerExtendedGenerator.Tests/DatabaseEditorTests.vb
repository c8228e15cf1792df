''' <summary>
''' The database editors, opened from the running main window's Database menu as a user does and
''' driven through their own controls and handlers, on databases the tests write.
''' </summary>
Public Class DatabaseEditorTests

    ''' <summary>
    ''' Reads a JSON file from the data folder, so each test checks what Apply actually wrote to
    ''' disk and not only what the open forms hold.
    ''' </summary>
    Private Shared Function LoadData(Of T)(fileName As String) As T
        Return RMXGEN_Json.LoadJSONFile(Of T)("data", fileName)
    End Function

    <Fact>
    Public Sub CategoriesApplySavesRenamedRemovedAndNewCategories()
        ' Each test starts in a fresh working folder with the full sample database: categories
        ' Male (hair, body) and Female (body), and a randomizer that fixes hair to Male and body
        ' to Female.
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            WhenShown(Of DatabaseCategoriesForm)(
                Sub(f)
                    ' Row 0 is Male. The asserts expect hair01's category and the randomizer's
                    ' hair entry to follow it to Man, so the rename must reach both resources and
                    ' the randomizer.
                    SelectOnly(f.CategoryListView, 0)
                    f.RenameCategoryButton.PerformClick()
                    ' Mono's large-icon label box holds the line break of the Enter that ends the edit.
                    FinishLabelEdit(f.CategoryListView, "Man" & vbLf)
                    ' Row 1 is Female. Removing it is expected to clear the randomizer's body
                    ' entry, which it fixed, to an empty string rather than leaving a dangling
                    ' key.
                    SelectOnly(f.CategoryListView, 1)
                    f.RemoveCategoryButton.PerformClick()
                    ' After the removal the new category sits at row 1. Ticking part row 1 (body,
                    ' the second part added) gives Kid the single part body.
                    f.NewCategoryButton.PerformClick()
                    FinishLabelEdit(f.CategoryListView, "Kid")
                    SelectOnly(f.CategoryListView, 1)
                    f.PartsListView.Items(1).Checked = True
                    ' Enter on the selected suggested name leaves only the line break there.
                    f.NewCategoryButton.PerformClick()
                    FinishLabelEdit(f.CategoryListView, vbLf)
                    ' Apply is clicked inside the handler so the saved files can be read once the
                    ' editor has closed.
                    f.ApplyButton.PerformClick()
                End Sub)
            ' The handler above is registered before this click opens the categories editor, so it
            ' can drive the form once the editor is shown.
            Run(Sub() main.CategoriesToolStripMenuItem.PerformClick())

            ' Three keys in sorted order: Kid, Man and the untouched suggested name NewCategory.
            ' Female is gone.
            Dim categories = LoadData(Of Dictionary(Of String, RMXGEN_Category))("category.json")
            Assert.Equal({"Kid", "Man", "NewCategory"}, categories.Keys.OrderBy(Function(k) k))
            Assert.Equal({"body"}, categories("Kid").Parts)
            Assert.Equal({"Man"}, LoadData(Of Dictionary(Of String, RMXGEN_Resource))("resource.json")("hair01").Categories)
            Dim randomizer = LoadData(Of RMXGEN_Randomizer)("randomizer.json")
            Assert.Equal("Man", randomizer.PartCategories("hair"))
            Assert.Equal("", randomizer.PartCategories("body"))
            ' The filter panel of the main window must list the new categories too, so Apply has
            ' to refresh the open window and not only the files.
            Dim filter = DirectCast(main.FilterPanel.Controls(0), CategoryPartFilterForm)
            Assert.Equal({"Kid", "Man", "NewCategory"}, filter.CategoriesListBox.Items.Cast(Of Object).Select(Function(i) i.ToString()).OrderBy(Function(k) k))
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub RenamedPartKeepsItsPlaceThroughAMove()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            WhenShown(Of DatabaseCategoriesForm)(
                Sub(f)
                    ' Parts are listed hair then body. Hair becomes mane at row 0, then body at
                    ' row 1 moves up, so part.json and Male's own part list must both read body,
                    ' mane, with the new name kept through the move.
                    SelectOnly(f.PartsListView, 0)
                    f.RenamePartButton.PerformClick()
                    FinishLabelEdit(f.PartsListView, "mane")
                    SelectOnly(f.PartsListView, 1)
                    f.MovePartUpButton.PerformClick()
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.CategoriesToolStripMenuItem.PerformClick())

            Assert.Equal({"body", "mane"}, LoadData(Of RMXGEN_Parts)("part.json").Order)
            Assert.Equal({"body", "mane"}, LoadData(Of Dictionary(Of String, RMXGEN_Category))("category.json")("Male").Parts)
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub ColourEditAfterARenameAndACategoryChangeKeepsThem()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            WhenShown(Of DatabaseGradientsForm)(
                Sub(f)
                    ' Red is made of colour stops; the hue boxes are those of the other mode.
                    Field(Of DatabaseGradientGeneratedForm)(f, "childGradientFormGenerated").SwitchGradientModeButton.PerformClick()
                    ' Red is row 0. It is renamed to Crimson and moved to category Other before
                    ' its colours are edited, so the checks show that applying the colour change
                    ' later does not undo either edit.
                    RenameGradient(f, 0, "Crimson")
                    f.EditGradientCategoryButton.PerformClick()
                    f.EditGradientLabelComboBox.SelectedItem = "Other"
                    Dim colours = Field(Of DatabaseGradientManualForm)(f, "childGradientFormManual")
                    ' A hue of 90 is expected to move Red's dark stop, whose red channel was 120,
                    ' so the assert requires that value to change.
                    colours.HueNumericUpDown.Value = 90
                    colours.ApplyChangesButton.PerformClick()
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.GradientsToolStripMenuItem.PerformClick())

            Dim crimson = LoadData(Of Dictionary(Of String, RMXGEN_Gradient_JSON))("gradient.json")("Crimson")
            Assert.Equal({"Crimson", "Other"}, {crimson.Name, crimson.Category})
            ' The gradient rebuilt from its JSON form is indexed by position, and Data(255) is the
            ' dark end that started as (120, 0, 0).
            Assert.NotEqual(120, CInt(New RMXGEN_Gradient(crimson).Data(255).R))
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub OtherStaysFixedAfterTheGradientCategoryAboveItIsRemoved()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            ' Starts True so the assert fails if the handler never runs or never reads the button.
            Dim otherRenamable = True
            WhenShown(Of DatabaseGradientsForm)(
                Sub(f)
                    ' Removing row 0, the Hair category, leaves Other alone at row 0. Its rename
                    ' button is expected to stay disabled even in that first row.
                    SelectOnly(f.CategoryListView, 0)
                    f.RemoveCategoryButton.PerformClick()
                    SelectOnly(f.CategoryListView, 0)
                    otherRenamable = f.RenameCategoryButton.Enabled
                    ' Cancelling discards the removal, so nothing is saved and only the button
                    ' state is checked.
                    f.ButtonCancel.PerformClick()
                End Sub)
            Run(Sub() main.GradientsToolStripMenuItem.PerformClick())

            Assert.False(otherRenamable, "Other, now the only row, can be renamed.")
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    ''' <summary>
    ''' The gradient keys shown in the main window's colour panel.
    ''' </summary>
    Private Shared Function ColorPanelGradients(main As MainForm) As List(Of String)
        ' The first control of the colour panel is taken to be its ColorForm. Every item of every
        ' list view on every tab is gathered, and the "none" entry is dropped, so the result is
        ' the gradient keys in tab order, then item order.
        Dim colors = DirectCast(main.ColorPanel.Controls(0), ColorForm)
        Return colors.GradientTabs.TabPages.Cast(Of TabPage)().SelectMany(Function(p) p.Controls.OfType(Of ListView)()).
            SelectMany(Function(l) l.Items.Cast(Of ListViewItem)()).Select(Function(i) i.Name).Where(Function(n) n <> "none").ToList()
    End Function

    <Fact>
    Public Sub GradientRenamesAreCarriedIntoTheCharacterAndTheColourPanel()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            ' hair01 is put on the character with its propagated HAIR and its own EYES both set to
            ' Red, so the rename must reach both places.
            DressCharacterInRed()
            WhenShown(Of DatabaseGradientsForm)(
                Sub(f)
                    ' Red becomes Crimson first, then Blue at row 1 takes the freed name Red. The
                    ' character must follow the first rename only: its colours read Crimson
                    ' afterwards, not the new Red.
                    RenameGradient(f, 0, "Crimson")
                    RenameGradient(f, 1, "Red")
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.GradientsToolStripMenuItem.PerformClick())

            Assert.Equal({"Crimson", "Red"}, LoadData(Of Dictionary(Of String, RMXGEN_Gradient_JSON))("gradient.json").Keys.OrderBy(Function(k) k))
            Dim character = CharacterHandler.CurrentCharacter()
            Assert.Equal("Crimson", character.PropagatedMaskColors("HAIR"))
            Assert.Equal("Crimson", character.Elements(0).MaskColors("EYES"))
            Assert.Contains("Crimson", ColorPanelGradients(main))
            ' Pixel (12, 12) of the icon now stored under Red must be mostly blue, because it
            ' belongs to the former Blue. Red's old icon must not still be listed under that key.
            Dim newRedIcon = DirectCast(DirectCast(main.ColorPanel.Controls(0), ColorForm).GradientsImageList.Images("Red"), Bitmap).GetPixel(12, 12)
            Assert.True(newRedIcon.B > newRedIcon.R, "The colour panel shows the old Red's icon for the renamed Blue.")
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub GradientImportFromPngOnAFirstRunCustomDatabase()
        NewWorkingFolder()
        Dim picture = Path.GetFullPath("skin.png")
        ' A 256x8 picture: rows 0 to 3 ramp red from 0 to 255 across x, and rows 4 to 7 ramp green
        ' the same way. The import is expected to yield two gradients named after the file, one
        ' for each band.
        Using bmp As New Bitmap(256, 8)
            For x = 0 To 255
                For y = 0 To 7
                    bmp.SetPixel(x, y, If(y < 4, Color.FromArgb(x, 0, 0), Color.FromArgb(0, x, 0)))
                Next
            Next
            bmp.Save(picture, Imaging.ImageFormat.Png)
        End Using
        ' main stays Nothing until StartMainForm returns, and Finally then closes whatever was
        ' started.
        Dim main As MainForm = Nothing
        ' No database is written first, so the first-run form is expected. Choosing Custom there
        ' starts a custom database before the main window opens.
        WhenShown(Of InitializationForm)(
            Sub(f)
                f.MakerListBox.SelectedItem = "Custom"
                f.StartButton.PerformClick()
            End Sub)
        Run(Sub() main = StartMainForm())
        Try
            ImportGradients(main, picture)

            Assert.Empty(Messages)
            Dim gradients = LoadData(Of Dictionary(Of String, RMXGEN_Gradient_JSON))("gradient.json")
            Assert.Equal({"skin Gradient 1", "skin Gradient 2"}, gradients.Keys)
            Dim second = New RMXGEN_Gradient(gradients("skin Gradient 2"))
            ' The new custom database gives the imported gradients category Other.
            Assert.Equal("Other", second.Category)
            ' At x = 200 the green band has G = 200, so position 200 of the second gradient should
            ' read exactly 200.
            Assert.Equal(200, CInt(second.Data(200).G))
            Assert.Equal({"skin Gradient 1", "skin Gradient 2"}, ColorPanelGradients(main))
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub GradientImportFromRxgg2KeepsNamesAndCategories()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim pack = Path.GetFullPath("pack.rxgg2")
        ' BinaryWriter writes each String with a length prefix, each Integer as 4 bytes and each
        ' Boolean as 1 byte. The pack is a header string, the pack name, a count of 2, then for
        ' each gradient a category, a name, a colour string and a flag. Ocean, whose string is
        ' empty, is followed by a stop count and by a position byte and an ARGB value for each
        ' stop.
        Using writer As New BinaryWriter(File.Create(pack))
            writer.Write("RXGG2")
            writer.Write("Pack")
            writer.Write(2)
            writer.Write("Hair") : writer.Write("Ocean") : writer.Write("") : writer.Write(True)
            writer.Write(2)
            writer.Write(CByte(0)) : writer.Write(Color.White.ToArgb())
            writer.Write(CByte(255)) : writer.Write(Color.Navy.ToArgb())
            ' Sunset is given as 256 ARGB values, each prefixed with "#" and ramping red from 0 to
            ' 255, and it has no stop list.
            writer.Write("Other") : writer.Write("Sunset") : writer.Write(String.Concat(Enumerable.Range(0, 256).Select(Function(i) "#" & Color.FromArgb(255, i, 0).ToArgb()))) : writer.Write(False)
        End Using
        Dim main = StartMainForm()
        Try
            ImportGradients(main, pack)

            Assert.Empty(Messages)
            Dim gradients = LoadData(Of Dictionary(Of String, RMXGEN_Gradient_JSON))("gradient.json")
            Assert.Equal("Hair", gradients("Ocean").Category)
            Assert.Equal("Ocean", gradients("Ocean").Name)
            Assert.Equal("Other", gradients("Sunset").Category)
            ' Ocean's stop at position 255 is Navy, so the rebuilt gradient must end on exactly
            ' that ARGB value.
            Assert.Equal(Color.Navy.ToArgb(), New RMXGEN_Gradient(gradients("Ocean")).Data(255).ToColor().ToArgb())
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub GradientExportOfTheTickedOnesImportsBackFromRxgg3()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim pack = Path.GetFullPath("reds.rxgg3")
        Dim main = StartMainForm()
        Try
            ' Three handlers are queued before the menu click. The gradient editor opens the
            ' export form and is then cancelled. The export form unticks row 1 (Blue) and exports.
            ' The file dialog is answered with the pack path.
            WhenShown(Of DatabaseGradientsForm)(
                Sub(f)
                    f.ExportGradientsButton.PerformClick()
                    f.ButtonCancel.PerformClick()
                End Sub)
            WhenShown(Of DatabaseGradientExportForm)(
                Sub(f)
                    f.GradientListView.Items(1).Checked = False
                    f.ExportButton.PerformClick()
                End Sub)
            WhenFileDialog(pack)
            Run(Sub() main.GradientsToolStripMenuItem.PerformClick())
        Finally
            CloseMainForm(main)
        End Try

        ' A second fresh folder with an empty database, so only what the pack holds can appear
        ' after the import.
        NewWorkingFolder()
        WriteEmptyDatabase()
        main = StartMainForm()
        Try
            ImportGradients(main, pack)

            Assert.Empty(Messages)
            Dim gradients = LoadData(Of Dictionary(Of String, RMXGEN_Gradient_JSON))("gradient.json")
            ' Only Red was ticked, so it alone comes back, keeping category Hair and a red of 120
            ' at its dark end.
            Assert.Equal({"Red"}, gradients.Keys)
            Assert.Equal("Hair", gradients("Red").Category)
            Assert.Equal(120, CInt(New RMXGEN_Gradient(gradients("Red")).Data(255).R))
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub MaskColourKeyRenameIsCarriedIntoTheResourcesAndADuplicateIsRefused()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            WhenShown(Of DatabaseMaskColorsForm)(
                Sub(f)
                    ' Row 1 is HAIR, as the later asserts show: it becomes HAIRX and keeps the
                    ' name "Hair color".
                    SelectOnly(f.MaskColorListView, 1)
                    ' The first attempt, EYES, clashes with an existing key and must be refused
                    ' with one message. The second attempt then renames HAIR to HAIRX.
                    For Each newKey In {"EYES", "HAIRX"}
                        f.EditMaskKeyButton.PerformClick()
                        f.EditLabelTextBox.Text = newKey
                        CallPrivate(f, "EditLabelTextBox_Leave", f.EditLabelTextBox, EventArgs.Empty)
                    Next
                    ' A new mask colour takes the suggested key NewMaskColor1. The text typed here
                    ' sets its display name, Skin, not its key.
                    f.NewMaskButton.PerformClick()
                    f.EditLabelTextBox.Text = "Skin"
                    CallPrivate(f, "EditLabelTextBox_Leave", f.EditLabelTextBox, EventArgs.Empty)
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.MaskColorsToolStripMenuItem.PerformClick())

            Assert.Equal({"Mask key EYES is already in use."}, Messages)
            Dim masks = LoadData(Of Dictionary(Of String, RMXGEN_MaskColor))("maskcolors.json")
            Assert.Equal({"EYES", "HAIRX", "NewMaskColor1"}, masks.Keys.OrderBy(Function(k) k))
            Assert.Equal("Hair color", masks("HAIRX").Name)
            Assert.Equal("Skin", masks("NewMaskColor1").Name)
            ' File w1 named mask colour HAIR, so the key rename must be carried into
            ' resource.json.
            Assert.Equal("HAIRX", LoadData(Of Dictionary(Of String, RMXGEN_Resource))("resource.json")("hair01").Files("w1").MaskID)
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub WarningsListShowsAMaskColourWithoutGradientCategory()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            Dim shownWarnings As New List(Of String)
            WhenShown(Of DatabaseMaskColorsForm)(
                Sub(f)
                    ' A new mask colour has no gradient category, which the warnings list is
                    ' expected to report as its only warning.
                    f.NewMaskButton.PerformClick()
                    f.WarningButton.PerformClick()
                    ' Single requires exactly one warnings window to be open.
                    Dim list = Application.OpenForms.OfType(Of DatabaseWarningsForm)().Single()
                    ' Column 1 of each row holds the warning text.
                    shownWarnings.AddRange(list.WarningsListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))
                    list.Close() ' Mono leaves an owned window open when its owner closes
                    f.ButtonCancel.PerformClick()
                End Sub)
            Run(Sub() main.MaskColorsToolStripMenuItem.PerformClick())

            Assert.Equal({"Mask colors NewMaskColor1 has no associated color category. The color won't be randomized."}, shownWarnings)
            ' Cancelling after a change asks for confirmation, and that question is the only
            ' message expected.
            Assert.Equal({"Are you sure you want to cancel any change you've made?"}, Messages)
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub ResourcesApplyWritesTheNewRenamedAndDuplicatedResourcesAndTheirPictures()
        NewWorkingFolder()
        WriteFullDatabase()
        ' A 48x48 picture with a green square from 12 to 35 on each axis over a transparent
        ' background, dropped later as the new file's picture.
        Dim picture = Path.GetFullPath("hat.png")
        DrawPicture(picture, 48, 48, Color.Green, Color.Transparent)
        Dim main = StartMainForm()
        Try
            ' Both start at values the asserts reject, so a handler that never reaches them fails
            ' the test.
            Dim maskColourItemOn = False
            Dim missingPictures = -1
            WhenShown(Of DatabaseResourcesForm)(
                Sub(f)
                    f.NewResourceButton.PerformClick()
                    f.ResourceEditTextBox.Text = "hat01"
                    CallPrivate(f, "ResourceEditTextBox_Leave", f.ResourceEditTextBox, EventArgs.Empty)
                    Pump()
                    ' Category row 0 is Male, as the assert on hat01's categories requires.
                    f.CategoriesListView.Items(0).Checked = True
                    ' Typed under Mono, the lines of a text box are parted by a bare line feed.
                    f.TagsTextBox.Text = "green" & vbLf & "hat"
                    f.EditResourcePartToolStripMenuItem.PerformClick()
                    ' Part row 0 is hair, so the new resource is expected to end up on part hair.
                    f.ResourceEditComboBox.SelectedIndex = 0
                    f.NewResourceFileButton.PerformClick()
                    f.FileEditTextBox.Text = "front"
                    CallPrivate(f, "FileEditTextBox_Leave", f.FileEditTextBox, EventArgs.Empty)
                    ' The drop handler is called directly with a FileDrop payload naming the
                    ' picture, as a drag from the file manager would supply.
                    CallPrivate(f, "PreviewPanel_DragDrop", f.PreviewPanel, New DragEventArgs(New DataObject(DataFormats.FileDrop, {picture}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                    Pump()
                    ' Template face is mask-coloured, so the mask-colour item must be enabled for
                    ' a file on it.
                    maskColourItemOn = f.EditFileMaskColorToolStripMenuItem.Enabled
                    ' With the filter for new resources off, hair01 is expected at row 0, where
                    ' the rename to hair02 applies.
                    f.FilterNewCheckBox.Checked = False
                    SelectOnly(f.ResourcesListView, 0)
                    Pump()
                    f.EditResourceKeyToolStripMenuItem.PerformClick()
                    f.ResourceEditTextBox.Text = "hair02"
                    CallPrivate(f, "ResourceEditTextBox_Leave", f.ResourceEditTextBox, EventArgs.Empty)
                    Pump()
                    ' Until Apply, the pictures of the renamed resource, and of a file renamed
                    ' in it, stay in its first folder.
                    SelectOnly(f.FilesListView, f.FilesListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "f1").Index)
                    Pump()
                    f.EditFileKeyToolStripMenuItem.PerformClick()
                    f.FileEditTextBox.Text = "f1x"
                    CallPrivate(f, "FileEditTextBox_Leave", f.FileEditTextBox, EventArgs.Empty)
                    SelectOnly(f.ResourcesListView, 0)
                    Pump()
                    ' Rows with more than six subitems are counted as missing a picture. After
                    ' both renames none should be, since the pictures are still found in the first
                    ' folder.
                    missingPictures = f.FilesListView.Items.Cast(Of ListViewItem)().Count(Function(i) i.SubItems.Count > 6)
                    ' The duplicate of hair02 keeps its suggested key NewResource1, because the
                    ' edit box is left without typing.
                    f.DuplicateResourceButton.PerformClick()
                    CallPrivate(f, "ResourceEditTextBox_Leave", f.ResourceEditTextBox, EventArgs.Empty)
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.ResourcesToolStripMenuItem.PerformClick())

            Assert.Empty(Messages)
            Assert.True(maskColourItemOn, "The mask colour item is off for a file of a mask-coloured template.")
            Assert.Equal(0, missingPictures)
            Dim resources = LoadData(Of Dictionary(Of String, RMXGEN_Resource))("resource.json")
            ' Ordinal comparison puts uppercase N (78) before lowercase h (104), so NewResource1
            ' sorts first.
            Assert.Equal({"NewResource1", "hair02", "hat01"}, resources.Keys.OrderBy(Function(k) k, StringComparer.Ordinal))
            ' The duplicate's files carry the duplicate's own name, and their pictures are copied
            ' into its folder.
            Assert.Equal("NewResource1", resources("NewResource1").Files("f1m").Name)
            Assert.True(File.Exists(Path.Combine("resources", "NewResource1", "f1m.png")))
            Assert.Equal({"Male"}, resources("hat01").Categories)
            Assert.Equal({"green", "hat"}, resources("hat01").Tags)
            Assert.Equal("hair", resources("hat01").Part)
            Assert.Equal({"front"}, resources("hat01").Files.Keys)
            Assert.Equal("hairL", resources("hat01").Files("front").Layer)
            Assert.Equal("hair02", resources("hair02").Files("w1").Name)
            Using saved As New Bitmap(Path.Combine("resources", "hat01", "front.png"))
                ' Pixel (24, 24) lies inside the green square, which spans 12 to 35 on each axis,
                ' so the saved picture is the dropped one.
                Assert.Equal(Color.Green.ToArgb(), saved.GetPixel(24, 24).ToArgb())
            End Using
            Assert.True(File.Exists(Path.Combine("resources", "hair02", "f1m.png")))
            ' Apply moves the renamed resource's folder: hair02's pictures exist and the hair01
            ' folder is gone.
            Assert.False(Directory.Exists(Path.Combine("resources", "hair01")))
            Assert.True(Program.database.OrganizedResources.ContainsKey("hat01"))
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub TemplatesApplySavesTemplatesLayersAndConfigurations()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            WhenShown(Of DatabaseTemplatesForm)(
                Sub(f)
                    ' Row 1 is walk. It becomes walk2, and its dimension is typed as width;height,
                    ' here 96;48.
                    SelectOnly(f.TemplateListView, 1)
                    Pump()
                    f.EditTemplateKeyButton.PerformClick()
                    f.TemplateEditTextBox.Text = "walk2"
                    CallPrivate(f, "TemplateEditTextBox_Leave", f.TemplateEditTextBox, EventArgs.Empty)
                    f.EditTemplateDimensionButton.PerformClick()
                    f.TemplateEditTextBox.Text = "96;48"
                    CallPrivate(f, "TemplateEditTextBox_Leave", f.TemplateEditTextBox, EventArgs.Empty)
                    ' The new layer beardW is appended after hairW and then given part body, so
                    ' the layer order becomes hairW, beardW.
                    f.NewLayerButton.PerformClick()
                    f.LayerEditTextBox.Text = "beardW"
                    CallPrivate(f, "LayerEditTextBox_Leave", f.LayerEditTextBox, EventArgs.Empty)
                    Pump()
                    f.EditLayerPartButton.PerformClick()
                    f.LayerEditComboBox.SelectedItem = "body"
                    ' Tab 1 holds the template configurations.
                    f.TabControl1.SelectedIndex = 1
                    f.NewConfigurationButton.PerformClick()
                    f.TemplateConfigurationEditTextBox.Text = "walking"
                    CallPrivate(f, "TemplateConfigurationEditTextBox_Leave", f.TemplateConfigurationEditTextBox, EventArgs.Empty)
                    Pump()
                    ' Adding available row 1 and then row 0 gives walking walk2 then face, in that
                    ' order. Face, added second, is expected at y 48.
                    SelectOnly(f.AvailableTemplatesListView, 1)
                    Pump()
                    f.AddToTemplateConfigurationToolStripMenuItem.PerformClick()
                    SelectOnly(f.AvailableTemplatesListView, 0)
                    Pump()
                    f.AddToTemplateConfigurationToolStripMenuItem.PerformClick()
                    ' The configuration idle is created with no templates and is still saved.
                    f.NewConfigurationButton.PerformClick()
                    f.TemplateConfigurationEditTextBox.Text = "idle"
                    CallPrivate(f, "TemplateConfigurationEditTextBox_Leave", f.TemplateConfigurationEditTextBox, EventArgs.Empty)
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.TemplatesToolStripMenuItem.PerformClick())

            Assert.Empty(Messages)
            Dim templates = LoadData(Of Dictionary(Of String, RMXGEN_Template))("template.json")
            Assert.Equal({"face", "walk2"}, templates.Keys.OrderBy(Function(k) k))
            Assert.Equal(96, templates("walk2").Dimension.X)
            Assert.Equal({"hairW", "beardW"}, templates("walk2").LayerOrder)
            Assert.Equal("body", templates("walk2").Layers("beardW").AssociatedPart)
            Dim configurations = LoadData(Of Dictionary(Of String, RMXGEN_TemplateConfiguration))("templateconfiguration.json")
            Assert.Equal({"cfg", "idle", "walking"}, configurations.Keys.OrderBy(Function(k) k))
            Assert.Equal({"walk2", "face"}, configurations("walking").Templates.Keys)
            Assert.Equal(48, configurations("walking").Templates("face").ScreenLocation.Y)
            ' hair01's w1 follows the template rename both in resource.json and in the organized
            ' resources held in memory.
            Assert.Equal("walk2", LoadData(Of Dictionary(Of String, RMXGEN_Resource))("resource.json")("hair01").Files("w1").Template)
            Assert.True(Program.database.OrganizedResources("hair01").Templates.ContainsKey("walk2"))
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub TemplateConfigurationTakesATickedTemplateAndADraggedPlacement()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            WhenShown(Of DatabaseTemplatesForm)(
                Sub(f)
                    f.TabControl1.SelectedIndex = 1
                    Pump()
                    ' Configuration row 0 is cfg, which holds face alone at (0, 0).
                    SelectOnly(f.TemplateConfigurationListView, 0)
                    Pump()
                    Dim walkRow = f.AvailableTemplatesListView.Items(1).Bounds
                    ' A press on walk's row comes before its tick. Walk is then expected at (48,
                    ' 0), next to face, which is 48 wide at (0, 0).
                    RaiseMouse(f.AvailableTemplatesListView, "OnMouseDown", walkRow.Left + 8, walkRow.Top + 6)
                    f.AvailableTemplatesListView.Items(1).Checked = True
                    ' A drag from (10, 10) to (40, 110) is a shift of (30, 100), so face, starting
                    ' at (0, 0), should end at (30, 100).
                    RaiseMouse(f.PreviewPictureBox, "OnMouseDown", 10, 10)
                    RaiseMouse(f.PreviewPictureBox, "OnMouseMove", 40, 110)
                    RaiseMouse(f.PreviewPictureBox, "OnMouseUp", 40, 110)
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.TemplatesToolStripMenuItem.PerformClick())

            Dim placed = LoadData(Of Dictionary(Of String, RMXGEN_TemplateConfiguration))("templateconfiguration.json")("cfg").Templates
            Assert.Equal({48, 0}, {placed("walk").ScreenLocation.X, placed("walk").ScreenLocation.Y})
            Assert.Equal({30, 100}, {placed("face").ScreenLocation.X, placed("face").ScreenLocation.Y})
        Finally
            CloseMainForm(main)
        End Try
    End Sub

    <Fact>
    Public Sub ARemovedTemplateLeavesTheCharacterAndItsResourcesEditable()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim main = StartMainForm()
        Try
            ' The character wears hair01, whose files w1 and w2 use walk, before walk is removed.
            DressCharacterInRed()
            WhenShown(Of DatabaseTemplatesForm)(
                Sub(f)
                    ' Row 1 is walk. Removing it leaves hair01's w1 and w2 without their template.
                    SelectOnly(f.TemplateListView, 1)
                    Pump()
                    f.RemoveTemplateButton.PerformClick()
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.TemplatesToolStripMenuItem.PerformClick())
            WhenShown(Of DatabaseGradientsForm)(
                Sub(f)
                    ' A gradient rename after the removal has to update the character's colours,
                    ' whose element still refers to the removed template.
                    RenameGradient(f, 1, "Navy")
                    f.ApplyButton.PerformClick()
                End Sub)
            Run(Sub() main.GradientsToolStripMenuItem.PerformClick())
            Dim listedFiles As Integer
            WhenShown(Of DatabaseResourcesForm)(
                Sub(f)
                    Pump()
                    listedFiles = f.FilesListView.Items.Count
                    f.ButtonCancel.PerformClick()
                End Sub)
            Run(Sub() main.ResourcesToolStripMenuItem.PerformClick())

            ' All four of hair01's files are still listed, including w1 and w2, whose template is
            ' gone.
            Assert.Equal(4, listedFiles)
            ' w1 keeps its entry, but its template is cleared to Nothing.
            Assert.Null(LoadData(Of Dictionary(Of String, RMXGEN_Resource))("resource.json")("hair01").Files("w1").Template)
        Finally
            CloseMainForm(main)
        End Try
    End Sub

End Class

''' <summary>
''' Drives the editors' own list views and picture boxes as a user does.
''' </summary>
Friend Module EditorDriver

    ''' <summary>
    ''' Renames the gradient at index as the user does: Rename, type the name, leave the box.
    ''' </summary>
    Public Sub RenameGradient(f As DatabaseGradientsForm, index As Integer, name As String)
        ' SelectOnly makes the given row the only selection, so Rename acts on that gradient.
        SelectOnly(f.GradientListView, index)
        f.RenameGradientButton.PerformClick()
        f.EditGradientLabelTextBox.Text = name
        ' The Leave handler is called directly because the test moves no focus, and leaving the
        ' box is what ends the edit.
        CallPrivate(f, "EditGradientLabelTextBox_Leave", f.EditGradientLabelTextBox, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Imports the gradients of filePath as the user does: Gradients menu, Import, the file, Import,
    ''' then Apply in the gradient editor.
    ''' </summary>
    Public Sub ImportGradients(main As MainForm, filePath As String)
        ' Queued in the order the windows are met: the gradient editor clicks Import, the file
        ' dialog gets filePath, the import form imports, and the editor then applies.
        WhenShown(Of DatabaseGradientsForm)(
            Sub(f)
                f.ImportGradientsButton.PerformClick()
                f.ApplyButton.PerformClick()
            End Sub)
        WhenFileDialog(filePath)
        WhenShown(Of DatabaseGradientImportForm)(Sub(f) f.ImportButton.PerformClick())
        Run(Sub() main.GradientsToolStripMenuItem.PerformClick())
    End Sub

    Public Sub SelectOnly(list As ListView, index As Integer)
        ' Clearing first ensures the given index is the only selected item, which the editors'
        ' buttons act on.
        list.SelectedItems.Clear()
        list.Items(index).Selected = True
    End Sub

    ''' <summary>
    ''' Ends the label edit that a BeginEdit opened on list, as if text was typed and Enter pressed.
    ''' </summary>
    Public Sub FinishLabelEdit(list As ListView, text As String)
        ' Reaches the list's private item control and its edit text box by reflection.
        ' LabelEditFinished then ends the edit with the given text, as Enter would, including any
        ' line break left in the text.
        Dim itemControl = GetType(ListView).GetField("item_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(list)
        Dim box = Field(Of TextBox)(itemControl, "edit_text_box")
        box.Text = text
        CallPrivate(itemControl, "LabelEditFinished", box, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raises a left-button mouse event on a control, as a press, move or release there does.
    ''' </summary>
    Public Sub RaiseMouse(target As Control, onEvent As String, x As Integer, y As Integer)
        ' Invokes the protected mouse method by name on the target, so the control's own handlers
        ' run with one left-button click at (x, y) and no wheel delta.
        GetType(Control).GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

End Module
