''' <summary>
''' Starts the main window on a fresh working folder and checks what startup produces. With an empty
''' database, each of the five panels holds its own form, the title names a new character, and a
''' current character exists. With a full database whose gradient file is malformed JSON, startup
''' reports exactly one exception message and leaves the data files unchanged. Each test closes the
''' window in Finally, so a failed assertion does not leave it open.
''' </summary>
Public Class MainFormTests

    <Fact>
    Public Sub StartShowsFivePanelsAndNewCharacter()
        NewWorkingFolder()
        WriteEmptyDatabase()
        Dim form = StartMainForm()
        Try
            Assert.IsType(Of CategoryPartFilterForm)(form.FilterPanel.Controls(0))
            Assert.IsType(Of PreviewForm)(form.PreviewPanel.Controls(0))
            Assert.IsType(Of ElementsForm)(form.ElementsPanel.Controls(0))
            Assert.IsType(Of CharacterForm)(form.CharacterPanel.Controls(0))
            Assert.IsType(Of ColorForm)(form.ColorPanel.Controls(0))
            Assert.Equal("RPG Maker Extended Generator - New character", Title(form))
            Assert.NotNull(CharacterHandler.CurrentCharacter())
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub StartOnAStoreWithAnUnreadableFileShowsTheErrorAndLeavesTheFiles()
        NewWorkingFolder()
        WriteFullDatabase()
        File.WriteAllText(Path.Combine("data", "gradient.json"), "{")
        ' Read before startup so the later comparison shows startup did not rewrite resource.json.
        Dim resources = File.ReadAllText(Path.Combine("data", "resource.json"))
        ' Declared before the Try so Finally can close whatever StartMainForm returned.
        Dim form As MainForm = Nothing
        Try
            Run(Sub() form = StartMainForm())

            Assert.StartsWith("Exception: ", Messages.Single())
            Assert.Equal("{", File.ReadAllText(Path.Combine("data", "gradient.json")))
            Assert.Equal(resources, File.ReadAllText(Path.Combine("data", "resource.json")))
        Finally
            CloseMainForm(form)
        End Try
    End Sub

End Class
