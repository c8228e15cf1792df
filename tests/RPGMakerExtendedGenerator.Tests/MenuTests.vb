''' <summary>
''' The main window's menus (issue 3), through the real MainForm and MainFormManager on the sample
''' database. The file dialogs are skipped by calling what the items call once a path is chosen.
''' </summary>
Public Class MenuTests

    Private Shared Function StartOnSample() As MainForm
        NewWorkingFolder()
        SampleDatabase.Write()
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
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Calls a private member of a form, e.g. a handler or what a menu item does after its dialog.
    ''' </summary>
    Private Shared Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Saves as the Save as items do once the dialog returned savePath.
    ''' </summary>
    Private Shared Function SaveAs(form As MainForm, savePath As String) As Boolean
        Return CBool(CallPrivate(form, "SaveCharacter", savePath, ""))
    End Function

    ''' <summary>
    ''' Starts a timer that answers every MessageBox (a Form under Mono) with the button whose text
    ''' is answer, and records the boxes' captions in seen.
    ''' </summary>
    Private Shared Function AnswerMessageBoxes(answer As String, seen As List(Of String)) As Timer
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                    seen.Add(box.Text)
                    Dim button = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = answer)
                    If button IsNot Nothing Then button.PerformClick() Else box.Close()
                Next
            End Sub
        timer.Start()
        Return timer
    End Function

    Private Shared Function Title(form As MainForm) As String
        Return form.Text.TrimEnd(ChrW(0), " "c)
    End Function

    <Fact>
    Public Sub SaveAsCharacterThenOpenBringsElementsColoursAndOffsetsBack()
        Dim form = StartOnSample()
        Try
            AddSampleElement()
            CharacterHandler.CurrentCharacter().SetColor(0, SampleDatabase.MaskKey, SampleDatabase.RedGradient)
            CallPrivate(MainFormManager.CharacterForm, "ChangeOffset", 3, -2)
            Dim savePath = Path.GetFullPath("hero.rxgc3")
            Assert.True(SaveAs(form, savePath))
            Assert.Equal("RPG Maker Extended Generator - hero.rxgc3", Title(form))

            form.NewToolStripMenuItem.PerformClick()
            Assert.Empty(CharacterHandler.CurrentCharacter().Elements)
            MainFormManager.OpenCharacterRXGC3(savePath)

            Dim element = CharacterHandler.CurrentCharacter().Elements.Single()
            Assert.Equal(SampleDatabase.ResourceName, element.Resource.Name)
            Assert.Equal(SampleDatabase.RedGradient, element.MaskColors(SampleDatabase.MaskKey))
            Assert.Equal("(3,-2)", element.Offsets(SampleDatabase.TemplateKey).ToString())
            Assert.Equal("RPG Maker Extended Generator - hero.rxgc3", Title(form))
            Assert.True(form.Enabled)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub UndoAndRedoAfterAChangeThenNewDisablesBoth()
        Dim form = StartOnSample()
        Try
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
            Assert.EndsWith("*", Title(form))

            form.UndoToolStripMenuItem.PerformClick()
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
        Dim timer = AnswerMessageBoxes("OK", seen)
        Try
            AddSampleElement()
            Dim before = CharacterHandler.CurrentCharacter()
            File.WriteAllText("broken.rxgc3", "this is not json")
            For Each badPath In {Path.GetFullPath("missing.rxgc3"), Path.GetFullPath("broken.rxgc3")}
                MainFormManager.OpenCharacterRXGC3(badPath)
                Assert.True(form.Enabled)
                Assert.Same(before, CharacterHandler.CurrentCharacter())
                Assert.Equal(SampleDatabase.ResourceName, before.Elements.Single().Resource.Name)
                Assert.True(MainFormManager.CharacterModified)
                Assert.Empty(MainFormManager.RecentFiles)
            Next
            Assert.Equal(2, seen.Count)
        Finally
            timer.Dispose()
            CloseMainForm(form)
        End Try
    End Sub

End Class
