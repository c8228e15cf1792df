''' <summary>
''' Building a character in the main window, through the five panels as MainForm joins them, on
''' the database that SampleDatabase writes.
''' </summary>
Public Class CharacterBuildingTests

    ''' <summary>
    ''' A point inside the mask of body_a in the first tile of "chara", and the left edge of its
    ''' picture (outside the mask).
    ''' </summary>
    Private ReadOnly MaskPoint As New Point(BodyBox.X + 4, BodyBox.Y + 5)
    ''' <summary>
    ''' The left column of body_a's picture. It stays grey under a gradient and is left empty once
    ''' the drawing moves one pixel right.
    ''' </summary>
    Private ReadOnly EdgePoint As New Point(BodyBox.X, BodyBox.Y + 5)

    ''' <summary>
    ''' The sample database is written before the form starts, because MainForm_Load chooses between
    ''' loading the database and opening InitializationForm when it runs. The flag is reset before
    ''' the start for the same reason.
    ''' </summary>
    Private Shared Function StartOnSample() As MainForm
        NewWorkingFolder()
        WriteSampleDatabase()
        ' A global that MainFormManager.Initialize leaves as the last test set it.
        MainFormManager.TileEdition = False
        Return StartMainForm()
    End Function

    Private Shared Function PreviewPixel(p As Point) As Color
        ' The coordinates are pixels of the preview bitmap itself, not of the picture box on
        ' screen.
        Dim image = DirectCast(MainFormManager.PreviewForm.PreviewPictureBox.Image, Bitmap)
        Return image.GetPixel(p.X, p.Y)
    End Function

    Private Shared Sub AddSelectedResource()
        ' The Add button adds the resource selected in the elements panel, which is body_a in the
        ' sample.
        MainFormManager.ElementsForm.AddButton.PerformClick()
        Pump(100)
    End Sub

    Private Shared Sub ChooseGradient(gradientKey As String)
        Dim category = database.Gradients(gradientKey).Category
        ' Gradient lists sit on one tab per category, keyed "tabGradient_" plus the gradient's
        ' category. Each tab's first control is a ListView whose items are keyed by gradient key.
        Dim page = MainFormManager.ColorForm.GradientTabs.TabPages($"tabGradient_{category}")
        ' Selecting the item is what applies the gradient; the tests read the result straight
        ' after.
        DirectCast(page.Controls(0), ListView).Items(gradientKey).Selected = True
    End Sub

    ''' <summary>
    ''' Presses and releases one of the offset or rotation buttons, whose handlers act on mouse
    ''' up rather than on click.
    ''' </summary>
    Private Shared Sub PressAndRelease(button As Button)
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
        For Each handler In {"OffsetRotationButton_MouseDown", "OffsetRotationButton_MouseUp"}
            ' PerformClick raises only Click, so the private MouseDown and MouseUp handlers are
            ' called by name with the same left-button arguments.
            CallPrivate(MainFormManager.CharacterForm, handler, button, args)
        Next
    End Sub

    <Fact>
    Public Sub AddedElementIsDrawnInThePreview()
        Dim form = StartOnSample()
        Try
            Pump()
            Assert.Equal("body_a", MainFormManager.SelectedResource().Name)
            ' Before anything is added, the mask point is not the grey of body_a's mask.
            Assert.NotEqual(Grey.ToArgb(), PreviewPixel(MaskPoint).ToArgb())

            AddSelectedResource()

            Assert.Equal("body_a", CharacterHandler.CurrentCharacter().Elements.Single().Resource.Name)
            Assert.Same(CharacterHandler.CurrentCharacter().Elements(0), MainFormManager.CharacterForm.SelectedElement)
            ' Right after adding, with no gradient chosen yet, the mask pixel shows the picture's
            ' own grey.
            Assert.Equal(Grey.ToArgb(), PreviewPixel(MaskPoint).ToArgb())
            ' The trailing asterisk in the title marks the character as modified.
            Assert.EndsWith("*", form.Text)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub GradientChoiceRecoloursTheMaskPixelsOnly()
        Dim form = StartOnSample()
        Try
            Pump()
            AddSelectedResource()
            ' Adding the element selects its first mask colour, so the gradient chosen next goes
            ' to "skin".
            Assert.Equal("skin", MainFormManager.ColorForm.MaskColorListView.SelectedItems(0).Name)

            ChooseGradient("Peach")

            ' A mask pixel's grey level picks the gradient entry counted from the light end: a
            ' grey with R 200 would read entry 55.
            Dim index = 255 - Grey.R
            Assert.Equal("Peach", CharacterHandler.CurrentCharacter().Elements(0).MaskColors("skin"))
            Assert.Equal(database.Gradients("Peach").ColorTrueArray()(index).ToColor().ToArgb(), PreviewPixel(MaskPoint).ToArgb())
            ' Pixels outside the mask keep the picture's grey; only mask pixels are recoloured.
            Assert.Equal(Grey.ToArgb(), PreviewPixel(EdgePoint).ToArgb())

            ' A second gradient on the same mask colour replaces the first, so the pixel now
            ' follows Olive.
            ChooseGradient("Olive")

            Assert.Equal(database.Gradients("Olive").ColorTrueArray()(index).ToColor().ToArgb(), PreviewPixel(MaskPoint).ToArgb())
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub CreateNewGradientsOpensTheGradientEditor()
        Dim form = StartOnSample()
        Try
            Dim opened As Form = Nothing
            ' The editor is recorded and closed as soon as it shows, so the click below does not
            ' wait on it.
            WhenShown(Of DatabaseGradientsForm)(Sub(f)
                                                    opened = f
                                                    f.Close()
                                                End Sub)

            Run(Sub() MainFormManager.ColorForm.CreateNewGradientsToolStripMenuItem.PerformClick())

            Assert.IsType(Of DatabaseGradientsForm)(opened)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub DeletedElementLeavesThePreview()
        Dim form = StartOnSample()
        Try
            Pump()
            AddSelectedResource()

            MainFormManager.CharacterForm.RemoveElementButton.PerformClick()

            Assert.Empty(CharacterHandler.CurrentCharacter().Elements)
            ' Removing the only element brings the mask point back to its look before the element
            ' was added.
            Assert.NotEqual(Grey.ToArgb(), PreviewPixel(MaskPoint).ToArgb())
            ' With no element left there is nothing to remove, so the button is disabled.
            Assert.False(MainFormManager.CharacterForm.RemoveElementButton.Enabled)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub NumberedFilesOfALayerArePaintedFromTheLowestUp()
        NewWorkingFolder()
        WriteFullDatabase()
        Dim form = StartMainForm()
        Try
            DressCharacterInRed()
            ' EYES is set apart from the red HAIR, so the colour at the shared square tells which
            ' file was painted last.
            CharacterHandler.CurrentCharacter().Elements(0).MaskColors("EYES") = "Blue"
            ' On "walk", file 1 (HAIR, red) and file 2 (EYES, blue) cover the same square.
            Dim centre = New RMXGEN_CharacterPreview(CharacterHandler.CurrentCharacter()).TemplatePicture("walk").GetPixel(24, 24)
            ' More blue than red means file 2 (EYES) lies on top, i.e. files are painted from the
            ' lowest number up.
            Assert.True(centre.B > centre.R, $"File 1 is drawn over file 2: {centre}")
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub OffsetButtonMovesTheDrawing()
        Dim form = StartOnSample()
        Try
            Pump()
            AddSelectedResource()
            Dim characterForm = MainFormManager.CharacterForm

            ' One press moves the selected element one pixel right on "chara".
            PressAndRelease(characterForm.OffsetRightButton)

            Assert.Equal(1, characterForm.SelectedElement.Offsets("chara").X)
            Assert.Contains("X : 1", characterForm.OffsetLabel.Text)
            ' After the move, the old left column is no longer drawn grey.
            Assert.NotEqual(Grey.ToArgb(), PreviewPixel(EdgePoint).ToArgb())
            ' The column just past the old right edge of the box now carries the picture's grey
            ' edge.
            Assert.Equal(Grey.ToArgb(), PreviewPixel(New Point(BodyBox.Right, EdgePoint.Y)).ToArgb())
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub TileRotationTurnsTheTileClickedInThePreview()
        Dim form = StartOnSample()
        Try
            Pump()
            AddSelectedResource()
            Dim characterForm = MainFormManager.CharacterForm
            ' With tile edition on, a click in the preview picks the tile that rotation acts on,
            ' instead of the whole picture.
            MainFormManager.PreviewForm.TileEditionCheckBox.Checked = True
            ' The click at (36, 10) selects the tile whose rotation is then stored under "2,1".
            CallPrivate(MainFormManager.PreviewForm, "PreviewPictureBox_MouseClick", MainFormManager.PreviewForm.PreviewPictureBox, New MouseEventArgs(MouseButtons.Left, 1, 36, 10, 0))

            ' Eighteen presses give 90 degrees, so each press turns the tile 5 degrees.
            For turn = 1 To 18
                PressAndRelease(characterForm.RotationRightButton)
            Next

            Assert.Equal(90, characterForm.SelectedElement.TileRotation("chara")("2,1"))
            ' The points at x 28 and x 33 fall inside the tile that turned; (9, 20) lies left of x
            ' 24, outside it.
            Assert.Equal(Grey.ToArgb(), PreviewPixel(New Point(24 + 4, 9)).ToArgb())
            Assert.NotEqual(Grey.ToArgb(), PreviewPixel(New Point(24 + 9, 20)).ToArgb())
            Assert.Equal(Grey.ToArgb(), PreviewPixel(New Point(9, 20)).ToArgb())
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub TagButtonsCheckAllOrNoTags()
        Dim form = StartOnSample()
        Try
            Pump()
            Dim filter = MainFormManager.CategoryPartFilterForm
            ' Both sample resources are listed while all tags are checked.
            Assert.Equal(2, MainFormManager.ElementsForm.ElementsListView.Items.Count)

            filter.TagSelectNoneButton.PerformClick()
            Pump(100)

            Assert.Empty(filter.TagsCheckedListBox.CheckedIndices)
            Assert.Empty(MainFormManager.SelectedTags)
            ' Select None also clears the entry for resources without tags, which empties the
            ' list.
            Assert.False(MainFormManager.EmptyTagSelected)
            Assert.Equal(0, MainFormManager.ElementsForm.ElementsListView.Items.Count)

            filter.TagSelectAllButton.PerformClick()
            Pump(100)

            Assert.Equal(filter.TagsCheckedListBox.Items.Count, filter.TagsCheckedListBox.CheckedIndices.Count)
            ' Select All checks every entry again, including the one for resources without tags,
            ' so both resources come back.
            Assert.True(MainFormManager.EmptyTagSelected)
            Assert.Equal(2, MainFormManager.ElementsForm.ElementsListView.Items.Count)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RandomCharacterHoldsElementsOfTheCategorysParts()
        Dim form = StartOnSample()
        Try
            Pump()
            ' In the sample, index 1 selects a category made of the parts Body and Hat.
            MainFormManager.CategoryPartFilterForm.CategoriesListBox.SelectedIndex = 1

            form.RandomCharacterToolStripMenuItem.PerformClick()

            ' The parts are sorted so the check does not depend on the order the elements were
            ' added.
            Dim parts = CharacterHandler.CurrentCharacter().Elements.Select(Function(e) e.Resource.Part).OrderBy(Function(p) p).ToList()
            Assert.Equal({"Body", "Hat"}, parts)
            Assert.Equal(2, MainFormManager.CharacterForm.ElementsListView.Items.Count)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RulesAreSavedLoadedBackAndApplied()
        Dim form = StartOnSample()
        ' Shown modeless rather than with ShowDialog, so the test can drive its controls directly.
        Dim rules As New RandomizationRulesForm()
        Try
            Pump()
            rules.Show(form)
            Pump(100)
            rules.PartsListView.Items(0).Selected = True
            Pump()
            ' Sets the first part in the list, Body, to 0 % before the rules are saved.
            rules.SetProbabilityTo0ToolStripMenuItem.PerformClick()
            Dim rulesPath = Path.GetFullPath("rules.rxgr3")

            WhenFileDialog(rulesPath)
            Run(Sub() rules.SaveRulesButton.PerformClick())
            ' Answers Yes to the confirmation that Reset asks for.
            MessageAnswer = DialogResult.Yes
            Run(Sub() rules.ResetRulesButton.PerformClick())
            Assert.Equal("100 %", rules.PartsListView.Items(0).SubItems(1).Text)
            WhenFileDialog(rulesPath)
            ' Reading 0 % again after the reset shows the value came back from the saved file.
            Run(Sub() rules.LoadRulesButton.PerformClick())

            Assert.Equal("0 %", rules.PartsListView.Items(0).SubItems(1).Text)
            rules.ApplyButton.PerformClick()
            Assert.Equal(0, database.Randomizer.PartProbabilities("Body"))
            ' Reloading from disk shows that Apply also wrote the rules into the stored database.
            Assert.Equal(0, DatabaseHandler.LoadDatabase().Randomizer.PartProbabilities("Body"))
        Finally
            rules.Dispose()
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub ExportedPictureHasTheSheetSizeAndTheElement()
        Dim form = StartOnSample()
        ' As the preview's context menu opens it, on the selected template ("chara").
        Dim export As New ExportPicturesForm(MainFormManager.SelectedConfigurationKey(), MainFormManager.SelectedTemplateKey)
        Try
            Pump()
            AddSelectedResource()
            ChooseGradient("Peach")
            ' A configuration with no templates, which ends up at index 2 of the combo box.
            database.AddTemplateConfiguration("empty", "Empty sheet", "")
            export.Show(form)
            Pump(100)

            export.TemplateConfigurationComboBox.SelectedIndex = 1
            Dim picturePath = Path.GetFullPath("faces.png")
            WhenFileDialog(picturePath)
            Run(Sub() export.SavePictureButton.PerformClick())

            Using sheet As New Bitmap(picturePath)
                ' The sheet measures four by two cells of 32 pixels, 128 by 64, for the
                ' configuration at index 1.
                Assert.Equal(New Size(4 * 32, 2 * 32), sheet.Size)
                Assert.Equal(database.Gradients("Peach").ColorTrueArray()(255 - Grey.R).ToColor().ToArgb(), sheet.GetPixel(MaskPoint.X, MaskPoint.Y).ToArgb())
                ' The next cell has nothing drawn, so its pixel at the same spot is fully
                ' transparent.
                Assert.Equal(0, sheet.GetPixel(32 + MaskPoint.X, MaskPoint.Y).A)
            End Using

            ' A configuration without templates leaves none selected: a click on the empty
            ' picture, Save, Load and a dropped picture do nothing.
            export.TemplateConfigurationComboBox.SelectedIndex = 2
            ' Each of these four actions on a configuration without templates must leave the
            ' picture empty.
            RaiseMouse(export.ExportPictureBox, "OnMouseClick", 10, 10)
            export.SavePictureButton.PerformClick()
            Run(Sub() export.LoadPictureButton.PerformClick())
            CallPrivate(export, "ExportPanel_DragDrop", export.ExportPanel, New DragEventArgs(New DataObject(DataFormats.FileDrop, {picturePath}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            Assert.Null(export.ExportPictureBox.Image)
        Finally
            export.Dispose()
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub SecondNewCharacterStartsEmptyWithoutOffsetArrows()
        Dim form = StartOnSample()
        Try
            Pump()
            AddSelectedResource()

            ' A second New clears the elements, disables the offset arrows, hides the offset label
            ' and resets the title.
            form.NewToolStripMenuItem.PerformClick()

            Assert.Empty(CharacterHandler.CurrentCharacter().Elements)
            Assert.Equal(0, MainFormManager.CharacterForm.ElementsListView.Items.Count)
            Assert.False(MainFormManager.CharacterForm.OffsetRightButton.Enabled)
            Assert.False(MainFormManager.CharacterForm.OffsetLabel.Visible)
            Assert.Equal("RPG Maker Extended Generator - New character", Title(form))
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub CleaningDropsPartsNoLongerInTheDatabase()
        NewWorkingFolder()
        ' Built in memory only; nothing here reads the working folder.
        Dim db As New RMXGEN_Database()
        db.Parts.AddPart("Body", "Body")
        db.Parts.AddPart("Hat", "Hat")
        db.AddCategory("Female")
        db.AddPartToCategory("Female", "Body")
        db.AddPartToCategory("Female", "Hat")
        ' Runs while Hat still exists, so the randomizer holds a Hat entry for the later call to
        ' drop.
        db.CleanRandomizer()
        db.Parts.DeletePart("Hat")

        ' Both cleanings run after the part is deleted: the category loses Hat, then the
        ' randomizer keeps only parts still in the database.
        db.CleanCategories()
        db.CleanRandomizer()

        Assert.Equal({"Body"}, db.Categories("Female").Parts)
        Assert.Equal({"Body"}, db.Randomizer.PartProbabilities.Keys)
    End Sub

End Class
