''' <summary>
''' The main window's menus, through the real MainForm and MainFormManager on the sample
''' database. The file dialogs are skipped by calling what the items call once a path is chosen.
''' </summary>
Public Class MenuTests

    ''' <summary>
    ''' Gives every test the same start: a new folder holding the sample database and an empty
    ''' recent-files list.
    ''' </summary>
    Private Shared Function StartOnSample() As MainForm
        NewWorkingFolder()
        SampleDatabase.Write()
        ' Clearing and saving the list before the window starts keeps entries from an earlier test
        ' out of the RecentFiles assertions.
        MainFormManager.RecentFiles = New List(Of String)
        MainFormManager.SaveRecentFiles()
        Return StartMainForm()
    End Function

    ''' <summary>
    ''' Adds the sample resource as the ElementsForm's Add button does (the start selects the only
    ''' category and part).
    ''' </summary>
    Private Shared Sub AddSampleElement()
        MainFormManager.ElementsForm.AddElement()
        ' DoEvents lets pending window messages run, so the panels reflect the new element before
        ' the caller asserts.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Saves as the Save as items do once the dialog returned savePath.
    ''' </summary>
    Private Shared Function SaveAs(form As MainForm, savePath As String) As Boolean
        ' CallPrivate returns Object, so CBool turns SaveCharacter's result into the success flag
        ' the tests assert.
        Return CBool(CallPrivate(form, "SaveCharacter", savePath, ""))
    End Function

    ''' <summary>
    ''' Starts a timer that answers every MessageBox (a Form under Mono) with the button whose text
    ''' is answer, and records the boxes' captions in seen.
    ''' </summary>
    Private Shared Function AnswerMessageBoxes(answer As String, seen As List(Of String)) As Timer
        Return StartAnswering(
            Sub(box)
                ' Only forms whose type name contains MessageBox are handled; any other window is
                ' left for the test to deal with.
                If Not box.GetType().Name.Contains("MessageBox") Then Return
                ' The caption is recorded before answering, so tests can count the boxes shown and
                ' check their names.
                seen.Add(box.Text)
                ' Button texts may carry '&' for an access key, so it is stripped before
                ' comparing, letting "&Yes" match the answer "Yes".
                Dim button = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = answer)
                ' A box without the wanted button is closed instead, so it cannot block the test.
                If button IsNot Nothing Then button.PerformClick() Else box.Close()
            End Sub)
    End Function

    <Fact>
    Public Sub SaveAsCharacterThenSaveThenOpenBringsElementsColoursAndOffsetsBack()
        Dim form = StartOnSample()
        Try
            AddSampleElement()
            Dim savePath = Path.GetFullPath("hero.rxgc3")
            Assert.True(SaveAs(form, savePath))
            Assert.Equal("RPG Maker Extended Generator - hero.rxgc3", Title(form))

            CharacterHandler.CurrentCharacter().SetColor(0, SampleDatabase.MaskKey, SampleDatabase.RedGradient)
            ' Moves the only element by (3,-2); after reopening, the offset for the sample
            ' template is expected to print as "(3,-2)".
            CallPrivate(MainFormManager.CharacterForm, "ChangeOffset", 3, -2)
            Assert.EndsWith("*", Title(form))
            ' Save writes to the character's file without asking.
            form.SaveToolStripMenuItem.PerformClick()
            Assert.Equal("RPG Maker Extended Generator - hero.rxgc3", Title(form))

            ' New must empty the character first, otherwise the reopen below could pass without
            ' reading the file.
            form.NewToolStripMenuItem.PerformClick()
            Assert.Empty(CharacterHandler.CurrentCharacter().Elements)
            MainFormManager.OpenCharacterRXGC3(savePath)

            Dim element = CharacterHandler.CurrentCharacter().Elements.Single()
            Assert.Equal(SampleDatabase.ResourceName, element.Resource.Name)
            Assert.Equal(SampleDatabase.RedGradient, element.MaskColors(SampleDatabase.MaskKey))
            Assert.Equal("(3,-2)", element.Offsets(SampleDatabase.TemplateKey).ToString())
            Assert.Equal("RPG Maker Extended Generator - hero.rxgc3", Title(form))
            ' The window must still accept input once the open has finished.
            Assert.True(form.Enabled)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub SaveAsSetThenAddItToAnotherCharacter()
        Dim form = StartOnSample()
        Try
            AddSampleElement()
            CharacterHandler.CurrentCharacter().SetColor(0, SampleDatabase.MaskKey, SampleDatabase.BlueGradient)
            Dim setPath = Path.GetFullPath("hair.rxgs3")
            Assert.True(SaveAs(form, setPath))
            ' The .rxgs3 extension makes this a set save rather than a character save, as the
            ' SaveType assertion checks.
            Assert.Equal(RMXGEN_Character.CHARACTER_SAVE_TYPE.SetSave, CharacterHandler.CurrentCharacter().SaveType)

            form.NewToolStripMenuItem.PerformClick()
            ' The new character gets its own uncoloured element first, so adding the set must
            ' append: index 0 keeps no mask colour and index 1 carries Blue.
            AddSampleElement()
            MainFormManager.AddCharacterRXGC3(setPath)

            Dim elements = CharacterHandler.CurrentCharacter().Elements
            Assert.Equal(2, elements.Count)
            Assert.Null(elements(0).MaskColors(SampleDatabase.MaskKey))
            Assert.Equal(SampleDatabase.BlueGradient, elements(1).MaskColors(SampleDatabase.MaskKey))
            ' Adding a set changes the new character without naming it, so the title keeps "New
            ' character" plus the modified mark.
            Assert.Equal("RPG Maker Extended Generator - New character *", Title(form))
            Assert.Equal(setPath, MainFormManager.RecentFiles.First())
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RecentFilesKeepTheTenNewestAcrossARestartAndOpenTheirFile()
        Dim form = StartOnSample()
        Try
            AddSampleElement()
            ' Eleven paths, hero1 to hero11, one more than the list keeps.
            Dim paths = Enumerable.Range(1, 11).Select(Function(n) Path.GetFullPath($"hero{n}.rxgc3")).ToList()
            SaveAs(form, paths(0))
            ' Only the first file is saved; the rest are copies, so each one is a valid file to
            ' open.
            For Each filePath In paths.Skip(1)
                File.Copy(paths(0), filePath)
            Next
            ' Opening them in order makes hero11 the newest, so the list should run from hero11
            ' down to hero2, with hero1 dropped.
            For Each filePath In paths
                MainFormManager.OpenCharacterRXGC3(filePath)
            Next
            ' Enumerable.Reverse is called explicitly because List(Of String).Reverse is a Sub
            ' that reverses in place and returns nothing.
            Dim newestFirst = Enumerable.Reverse(paths).Take(10).ToList()
            Assert.Equal(newestFirst, MainFormManager.RecentFiles)

            ' A restart reads the list back from the saved settings.
            MainFormManager.RecentFiles = New List(Of String)
            ' Reload discards the in-memory settings, so the list that comes back must have been
            ' saved.
            RPG_Maker_Extended_Generator.My.MySettings.Default.Reload()
            MainFormManager.Reinitialize()
            Assert.Equal(newestFirst, MainFormManager.RecentFiles)
            ' DropDownItems is a non-generic collection, hence the Cast before using LINQ.
            Dim items = form.RecentFilesToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem)()
            Assert.Equal(newestFirst, items.Select(Function(item) item.Text))

            form.NewToolStripMenuItem.PerformClick()
            ' The last item is the oldest entry kept, hero2 (paths(1)); opening it must load that
            ' file and move it to the front.
            items.Last().PerformClick()
            Assert.Equal(paths(1), CharacterHandler.CurrentCharacter().SavePath)
            Assert.Single(CharacterHandler.CurrentCharacter().Elements)
            Assert.Equal(paths(1), MainFormManager.RecentFiles.First())
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub UndoAndRedoAfterAChangeThenNewDisablesBoth()
        Dim form = StartOnSample()
        Try
            ' A fresh start has nothing to undo.
            Assert.False(form.UndoToolStripMenuItem.Enabled)
            AddSampleElement()
            Assert.True(form.UndoToolStripMenuItem.Enabled)
            Assert.False(form.RedoToolStripMenuItem.Enabled)

            form.UndoToolStripMenuItem.PerformClick()
            Assert.Empty(CharacterHandler.CurrentCharacter().Elements)
            Assert.False(form.UndoToolStripMenuItem.Enabled)
            Assert.True(form.RedoToolStripMenuItem.Enabled)

            form.RedoToolStripMenuItem.PerformClick()
            Assert.Equal(SampleDatabase.ResourceName, CharacterHandler.CurrentCharacter().Elements.Single().Resource.Name)
            Assert.True(form.UndoToolStripMenuItem.Enabled)
            Assert.False(form.RedoToolStripMenuItem.Enabled)
            ' Redo counts as a change again, so the title gets the modified mark.
            Assert.EndsWith("*", Title(form))

            form.UndoToolStripMenuItem.PerformClick()
            ' After the undo, redo would be available; New must clear both histories.
            form.NewToolStripMenuItem.PerformClick()
            Assert.False(form.UndoToolStripMenuItem.Enabled)
            Assert.False(form.RedoToolStripMenuItem.Enabled)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub OpeningAMissingOrUnreadableFileKeepsTheCurrentCharacter()
        Dim form = StartOnSample()
        Dim seen As New List(Of String)
        ' Each failed open shows one box, which OK dismisses; seen should end with two captions.
        Dim timer = AnswerMessageBoxes("OK", seen)
        Try
            AddSampleElement()
            Dim before = CharacterHandler.CurrentCharacter()
            ' Text that is not JSON makes a file that exists but cannot be read, the second bad
            ' case next to the missing file.
            File.WriteAllText("broken.rxgc3", "this is not json")
            For Each badPath In {Path.GetFullPath("missing.rxgc3"), Path.GetFullPath("broken.rxgc3")}
                MainFormManager.OpenCharacterRXGC3(badPath)
                Assert.True(form.Enabled)
                ' Same checks identity: the current character object is not replaced by a failed
                ' open.
                Assert.Same(before, CharacterHandler.CurrentCharacter())
                Assert.Equal(SampleDatabase.ResourceName, before.Elements.Single().Resource.Name)
                ' The modified state from the added element survives both failed opens.
                Assert.True(MainFormManager.CharacterModified)
                ' Failed opens add nothing to the recent files.
                Assert.Empty(MainFormManager.RecentFiles)
            Next
            Assert.Equal(2, seen.Count)
        Finally
            timer.Dispose()
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingWithAModifiedCharacterAsksAndCancelKeepsTheWindow()
        Dim form = StartOnSample()
        Dim seen As New List(Of String)
        Dim timer = AnswerMessageBoxes("Cancel", seen)
        Try
            AddSampleElement()
            SaveAs(form, Path.GetFullPath("hero.rxgc3"))
            ' An offset change after saving makes the character modified again, so closing must
            ' ask.
            CallPrivate(MainFormManager.CharacterForm, "ChangeOffset", 1, 0)
            ' With Cancel answered, Close is refused and the form stays undisposed.
            form.Close()
            Assert.Equal({"Unsaved character"}, seen)
            Assert.False(form.IsDisposed)

            timer.Dispose()
            ' Yes saves before closing, which the file check below proves.
            timer = AnswerMessageBoxes("Yes", seen)
            form.Close()
            Assert.Equal(2, seen.Count)
            Assert.True(form.IsDisposed)
            ' The saved JSON must hold the new X offset of 1 written by the Yes answer.
            Assert.Contains("""X"": 1", File.ReadAllText("hero.rxgc3"))
        Finally
            timer.Dispose()
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RandomCharacterWarnsWithoutCategoryAndUsesTheSelectedOne()
        Dim form = StartOnSample()
        Dim seen As New List(Of String)
        Dim timer = AnswerMessageBoxes("OK", seen)
        Try
            ' Index -1 leaves no category selected, which triggers the warning and leaves the
            ' character empty.
            MainFormManager.CategoryPartFilterForm.CategoriesListBox.SelectedIndex = -1
            form.RandomCharacterToolStripMenuItem.PerformClick()
            Assert.Equal({"No category selected"}, seen)
            Assert.Empty(CharacterHandler.CurrentCharacter().Elements)

            ' Selecting the only category, Human, lets the randomizer add Hair, which it always
            ' adds, giving exactly the one sample resource.
            MainFormManager.CategoryPartFilterForm.CategoriesListBox.SelectedIndex = 0
            form.RandomCharacterToolStripMenuItem.PerformClick()
            Assert.Equal(SampleDatabase.ResourceName, CharacterHandler.CurrentCharacter().Elements.Single().Resource.Name)
            Assert.True(form.Enabled)
        Finally
            timer.Dispose()
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub EditorAndHelpItemsOpenTheirWindows()
        Dim form = StartOnSample()
        Dim opened As New List(Of String)
        ' Only modal dialogs are handled: each one's type name is recorded and the dialog is
        ' closed, so the PerformClick that showed it returns and the loop goes on.
        Dim timer = StartAnswering(
            Sub(dialog)
                If Not dialog.Modal Then Return
                opened.Add(dialog.GetType().Name)
                dialog.Close()
            End Sub)
        Try
            For Each item In {form.RandomizationRulesToolStripMenuItem, form.CategoriesToolStripMenuItem, form.ResourcesToolStripMenuItem,
                              form.TemplatesToolStripMenuItem, form.GradientsToolStripMenuItem, form.MaskColorsToolStripMenuItem,
                              form.ImportMakerToolStripMenuItem, form.ExportPicturesToolStripMenuItem, form.ChangelogToolStripMenuItem,
                              form.AboutToolStripMenuItem}
                item.PerformClick()
            Next
            ' The expected names follow the click order of the items above.
            Assert.Equal({"RandomizationRulesForm", "DatabaseCategoriesForm", "DatabaseResourcesForm", "DatabaseTemplatesForm",
                          "DatabaseGradientsForm", "DatabaseMaskColorsForm", "ImportMakerForm", "ExportPicturesForm",
                          "ChangelogForm", "AboutForm"}, opened)
        Finally
            timer.Dispose()
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub ExportPicturesDoesNothingWithoutATemplateConfiguration()
        NewWorkingFolder()
        WriteEmptyDatabase()
        ' The empty database has no template configuration, so Export pictures has nothing to work
        ' with.
        Dim form = StartMainForm()
        Try
            form.ExportPicturesToolStripMenuItem.PerformClick()
            ' No modal window may be open after the click, and the main window stays enabled.
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.Modal)
            Assert.True(form.Enabled)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

End Class
