<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests' shared setup: a fresh working folder, as the program's start command uses, and the
''' real MainForm started on it as Program.Main does.
''' </summary>
Public Module TestWorld

    ''' <summary>
    ''' Makes a new empty folder the current folder and returns it.
    ''' </summary>
    Public Function NewWorkingFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "rxg-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Writes a complete empty database into data/ of the current folder.
    ''' </summary>
    Public Sub WriteEmptyDatabase()
        Directory.CreateDirectory("data")
        DatabaseHandler.SaveDatabase(New RMXGEN_Database())
    End Sub

    ''' <summary>
    ''' Shows the real MainForm; its Load loads data/ and joins the five panels.
    ''' </summary>
    Public Function StartMainForm() As MainForm
        Program.characters = New Dictionary(Of String, RMXGEN_Character)
        Program.database = New RMXGEN_Database()
        Program.chosenColorScheme = "light"
        Dim form As New MainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Closes the form without the unsaved-character question.
    ''' </summary>
    Public Sub CloseMainForm(form As MainForm)
        MainFormManager.CharacterModified = False
        form.Close()
        form.Dispose()
    End Sub

End Module
