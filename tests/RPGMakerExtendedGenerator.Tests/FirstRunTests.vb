''' <summary>
''' The first run: the RPG Maker MZ and MV choices seed data/ from defaults/, then ImportMakerForm
''' imports a generator folder that the test draws itself.
''' </summary>
Public Class FirstRunTests

    ''' <summary>The grey of the drawn pictures; it reads the gradient at index 127.</summary>
    Private Shared ReadOnly Grey As Color = Color.FromArgb(128, 128, 128)
    ''' <summary>MZ_Hair1 in the defaults' mask colours.</summary>
    Private Shared ReadOnly HairMask As Color = ColorTranslator.FromHtml("#FCCB0A")

    <Fact>
    Public Sub MZChoiceImportsAGeneratorFolderAndItsElementDrawsInColour()
        Dim generator = StartFirstRun("MZ")
        SaveGradients(Path.Combine(generator, "grad_hair.png"), 2)
        SaveGradients(Path.Combine(generator, "grad_eyes.png"), 1)
        SaveGradients(Path.Combine(generator, "grad_skin.png"), 1)
        SaveGradients(Path.Combine(generator, "grad_common.png"), 2)
        SavePicture(Path.Combine(generator, "Face", "Male", "FG_FrontHair_p01.png"), Grey)
        SavePicture(Path.Combine(generator, "Face", "Male", "FG_FrontHair_p01_c.png"), HairMask)
        SavePicture(Path.Combine(generator, "Variation", "Male", "icon_FrontHair_p01.png"), HairMask)

        RunImport("MZ", generator)

        Dim saved = DatabaseHandler.LoadDatabase()
        Assert.Equal({"FG", "TV", "TVD", "SV"}, saved.Templates.Keys)
        Assert.Equal(24, saved.MaskColors.Count)
        Dim resource = saved.Resources("MZ_Male_FrontHair_p01")
        Assert.Equal("FrontHair", resource.Part)
        Assert.Equal({"Male"}, resource.Categories)
        Assert.True(resource.Files("FG_FrontHair_p01_c").IsMaskFile)
        Assert.Equal("icon", resource.Files("icon_FrontHair_p01").Template)
        Assert.True(File.Exists(Path.Combine("resources", "MZ_Male_FrontHair_p01", "FG_FrontHair_p01_c.png")))
        Assert.Equal({"RMMZ Hair Color 1", "RMMZ Hair Color 2", "RMMZ Eye Color 1", "RMMZ Skin Color 1", "RMMZ Unused Color 1", "RMMZ Clothing Color 1"}, saved.Gradients.Keys)
        Assert.Equal("Clothes", saved.Gradients("RMMZ Clothing Color 1").Category)

        Assert.Equal(GradientColour(0, 127), PreviewPixelOfAddedElement("FrontHair", "RMMZ Hair Color 1", New Point(70, 30)))
    End Sub

    <Fact>
    Public Sub MVChoiceImportsAGeneratorFolderAndItsElementDrawsInColour()
        Dim generator = StartFirstRun("MV")
        SaveGradients(Path.Combine(generator, "gradients.png"), 70)
        SavePicture(Path.Combine(generator, "Face", "Male", "FG_FrontHair_p01_c1_m003.png"), Grey)
        SavePicture(Path.Combine(generator, "Variation", "Male", "icon_FrontHair_p01.png"), HairMask)

        RunImport("MV", generator)

        Dim saved = DatabaseHandler.LoadDatabase()
        Dim resource = saved.Resources("MV_Male_FrontHair_p01")
        Assert.Equal("FrontHair", resource.Part)
        Assert.Equal("MV_Hair1", resource.Files("FG_FrontHair_p01_c1_m003").MaskID)
        Assert.Equal(RMXGEN_Template.COLOR_MODE.Files, saved.Templates("FG").Coloring)
        Assert.True(File.Exists(Path.Combine("resources", "MV_Male_FrontHair_p01", "FG_FrontHair_p01_c1_m003.png")))
        Assert.Equal(70, saved.Gradients.Count)
        Assert.Equal("Other", saved.Gradients("RMMV Unused Color 1").Category)
        Assert.Equal("Clothes", saved.Gradients("RMMV Clothing Color 17").Category)

        Assert.Equal(GradientColour(0, 127), PreviewPixelOfAddedElement("FrontHair", "RMMV Hair Color 1", New Point(70, 30)))
    End Sub

    <Fact>
    Public Sub FoldersThatDoNotFitTheRuleAreRefused()
        Dim generator = StartFirstRun("MZ")
        ' Three of the four MZ gradient files, and no gradients.png for MV.
        SaveGradients(Path.Combine(generator, "grad_hair.png"), 1)
        SaveGradients(Path.Combine(generator, "grad_eyes.png"), 1)
        SaveGradients(Path.Combine(generator, "grad_skin.png"), 1)
        SavePicture(Path.Combine(generator, "Variation", "Male", "icon_FrontHair_p01.png"), HairMask)

        For Each rule In {"MZ", "MV", "folder"}
            Using form As New ImportMakerForm(rule)
                form.Show()
                form.TextBoxPath.Text = generator
                Assert.False(form.ButtonImportation.Enabled)
                Assert.StartsWith("Please select or enter a valid RPG Maker", form.LabelImportationStatus.Text)
                form.ButtonImportation.PerformClick()
                Application.DoEvents()
            End Using
        Next
        Assert.False(Directory.Exists("resources"))
        Assert.Empty(Program.database.Resources)

        ' The folder rule wants a Variation folder and another one.
        Directory.CreateDirectory(Path.Combine(generator, "Face"))
        Using form As New ImportMakerForm("folder")
            form.Show()
            form.TextBoxPath.Text = generator
            Assert.True(form.ButtonImportation.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ResourceTakesItsPartWhenItsIconIsReadFirstAndAStrayFileIsLeft()
        StartFirstRun("MZ")
        Dim icons = Path.Combine(Directory.GetCurrentDirectory(), "icons")
        SavePicture(Path.Combine(icons, "Variation", "Male", "icon_Beard_p02.png"), HairMask)
        Directory.CreateDirectory(Path.Combine(icons, "Face"))
        Dim pictures = Path.Combine(Directory.GetCurrentDirectory(), "pictures")
        SavePicture(Path.Combine(pictures, "Face", "Male", "FG_Beard_p02.png"), Grey)
        SavePicture(Path.Combine(pictures, "Face", "Male", "notes.png"), Grey)
        Directory.CreateDirectory(Path.Combine(pictures, "Variation"))

        RunImport("folder", icons)
        RunImport("folder", pictures)

        Assert.Equal("Beard", Program.database.Resources("Imported_Male_Beard_p02").Part)
        Assert.Equal(2, Program.database.Resources("Imported_Male_Beard_p02").Files.Count)
        Assert.False(File.Exists(Path.Combine("resources", "notes.png")), "A file of no known pattern was copied.")
    End Sub

#Region "Helpers"

    ''' <summary>
    ''' A new working folder (the defaults are read beside the program), the database the choice
    ''' gives, as InitializationForm makes it, and the path of an empty generator folder beside it.
    ''' </summary>
    Private Shared Function StartFirstRun(maker As String) As String
        Dim folder = NewWorkingFolder()
        Program.database = New RMXGEN_Database()
        Program.database = DatabaseHandler.InitializeDatabaseForMaker(maker)
        Return Path.Combine(folder, "generator")
    End Function

    ''' <summary>
    ''' Shows ImportMakerForm with the rule, enters the folder and clicks its import button, then
    ''' waits for the import to end. The form is closed without its CloseForm.
    ''' </summary>
    Private Shared Sub RunImport(rule As String, folder As String)
        Using form As New ImportMakerForm(rule)
            form.Show()
            form.TextBoxPath.Text = folder
            form.ButtonImportation.PerformClick()
            Dim deadline = DateTime.Now.AddSeconds(20)
            While form.LabelImportationStatus.Text <> "Importation completed." AndAlso DateTime.Now < deadline
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            Assert.Equal("Importation completed.", form.LabelImportationStatus.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Starts the main window on data/, selects the part of the first category, adds its element
    ''' and picks the gradient for its first mask colour, as the user does. Returns the preview's
    ''' pixel at the point.
    ''' </summary>
    Private Shared Function PreviewPixelOfAddedElement(part As String, gradientKey As String, point As Point) As Color
        Dim form = StartMainForm()
        Try
            Dim filter = MainFormManager.CategoryPartFilterForm
            Assert.Equal({"Male", "Female", "Kid"}, filter.CategoriesListBox.Items.Cast(Of String))
            filter.PartsListBox.SelectedIndex = filter.PartList.IndexOf(part)
            Pump()
            Assert.Equal(1, MainFormManager.ElementsForm.ElementsListView.Items.Count)
            MainFormManager.ElementsForm.AddButton.PerformClick()
            Pump()
            Dim colorForm = MainFormManager.ColorForm
            Dim gradients = CType(colorForm.GradientTabs.SelectedTab.Controls(0), ListView)
            gradients.Items(gradientKey).Selected = True
            Pump()
            Assert.Equal(gradientKey, CharacterHandler.CurrentCharacter().GetColor(0, colorForm.MaskColorListView.SelectedItems(0).Name))
            Return CType(MainFormManager.PreviewForm.PreviewPictureBox.Image, Bitmap).GetPixel(point.X, point.Y)
        Finally
            CloseMainForm(form)
        End Try
    End Function

    ''' <summary>Gradient n of the drawn gradient pictures, at index x.</summary>
    Private Shared Function GradientColour(n As Integer, x As Integer) As Color
        Return Color.FromArgb(255, x, (n * 3) Mod 256, 255 - x)
    End Function

    ''' <summary>A 256-pixel-wide picture of count gradients, 4 rows each.</summary>
    Private Shared Sub SaveGradients(filePath As String, count As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        Using bmp As New Bitmap(256, 4 * count)
            For y = 0 To bmp.Height - 1
                For x = 0 To 255
                    bmp.SetPixel(x, y, GradientColour(y \ 4, x))
                Next
            Next
            bmp.Save(filePath, Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>A faceset-sized picture, transparent but for a rectangle of the colour.</summary>
    Private Shared Sub SavePicture(filePath As String, fill As Color)
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        Using bmp As New Bitmap(144, 144)
            Using g = Graphics.FromImage(bmp), brush As New SolidBrush(fill)
                g.FillRectangle(brush, 30, 10, 84, 51)
            End Using
            bmp.Save(filePath, Imaging.ImageFormat.Png)
        End Using
    End Sub

#End Region

End Class
