<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests' shared setup: a fresh working folder, as the program's start command uses, and the
''' real MainForm started on it as Program.Main does; and the helpers that every test file uses:
''' timers that answer the dialogs and message boxes a job opens, the message loop pumped, and
''' private members reached by reflection.
''' </summary>
Public Module TestWorld

    ''' <summary>
    ''' Makes a new empty folder the current folder and returns it.
    ''' </summary>
    Public Function NewWorkingFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "rxg-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
        ForgetFileDialogFolder()
        Return folder
    End Function

    ''' <summary>
    ''' Mono's file dialogs reopen in the folder kept in ~/.mono/mwf_config. A virtual folder kept
    ''' there (Desktop://) makes them refuse a typed full path, so it is dropped before the tests'
    ''' dialogs open and they start in the current folder.
    ''' </summary>
    Private Sub ForgetFileDialogFolder()
        Dim config = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "mwf_config")
        If File.Exists(config) Then File.WriteAllLines(config, File.ReadAllLines(config).Where(Function(line) Not line.Contains("""LastFolder""")))
    End Sub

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

    ''' <summary>
    ''' The main window's title without the padding that Mono leaves at its end.
    ''' </summary>
    Public Function Title(form As MainForm) As String
        Return form.Text.TrimEnd(ChrW(0), " "c)
    End Function

    ''' <summary>
    ''' Lets the forms' own timers, the icon tasks and queued events run for a while.
    ''' </summary>
    Public Sub Pump(Optional milliseconds As Integer = 300)
        Dim until = Date.Now.AddMilliseconds(milliseconds)
        While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Calls a private method (an event handler or the job a dialog leads to) of a form.
    ''' </summary>
    Public Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Reads a private field of an object.
    ''' </summary>
    Public Function Field(Of T)(target As Object, name As String) As T
        Return DirectCast(target.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(target), T)
    End Function

    ''' <summary>
    ''' Starts a timer that hands every other top-level form that is shown (dialogs, message boxes)
    ''' to answer, which must close it or click one of its buttons; dispose the timer to stop it.
    ''' </summary>
    Public Function StartAnswering(answer As Action(Of Form)) As Timer
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim forms As List(Of Form)
                                   Try
                                       forms = Application.OpenForms.Cast(Of Form).ToList()
                                   Catch ex As InvalidOperationException
                                       Return ' a form opened on a reader's thread meanwhile: next tick
                                   End Try
                                   For Each f In forms
                                       If f.TopLevel AndAlso f.Visible AndAlso Not TypeOf f Is MainForm Then answer(f)
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>
    ''' Runs the action while StartAnswering's timer hands the forms that open to answer.
    ''' </summary>
    Public Sub Answering(answer As Action(Of Form), action As Action)
        Dim timer = StartAnswering(answer)
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
    End Sub

End Module

''' <summary>
''' Runs a job that opens modal forms (an editor from the menu, and the dialogs it opens in turn)
''' without any of them blocking: a timer hands each newly shown form to the next registered step,
''' answers every message box (recording its text) and fails the job after 30 seconds.
''' </summary>
Friend Module DialogDriver

    Public ReadOnly Messages As New List(Of String)
    Public MessageAnswer As DialogResult = DialogResult.Yes

    Private ReadOnly steps As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly taken As New HashSet(Of Form)
    Private ReadOnly closing As New HashSet(Of Form)
    Private failure As Exception
    Private deadline As Date

    ''' <summary>
    ''' The next form of type T that is shown is handed to action.
    ''' </summary>
    Public Sub WhenShown(Of T As Form)(action As Action(Of T))
        steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
                  Function(f) TypeOf f Is T, Sub(f) action(DirectCast(f, T))))
    End Sub

    ''' <summary>
    ''' The next file dialog that is shown (Mono's open or save dialog) is answered with filePath.
    ''' </summary>
    Public Sub WhenFileDialog(filePath As String)
        steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
                  Function(f) f.GetType().Name = "DialogForm",
                  Sub(f)
                      f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = filePath
                      f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                  End Sub))
    End Sub

    ''' <summary>
    ''' Runs job, which opens a modal form, and rethrows the first failure of the steps or of the
    ''' program's handlers meanwhile.
    ''' </summary>
    Public Sub Run(job As Action)
        Messages.Clear()
        taken.Clear()
        closing.Clear()
        failure = Nothing
        deadline = Date.Now.AddSeconds(30)
        Dim onThreadException As Threading.ThreadExceptionEventHandler = Sub(s, e) Fail(e.Exception)
        AddHandler Application.ThreadException, onThreadException
        Using timer As New Timer With {.Interval = 25}
            AddHandler timer.Tick, AddressOf Tick
            timer.Start()
            Try
                job()
            Catch ex As Exception
                Fail(ex)
            Finally
                timer.Stop()
                RemoveHandler Application.ThreadException, onThreadException
                MessageAnswer = DialogResult.Yes
            End Try
        End Using
        Dim unused = steps.Count
        steps.Clear()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Assert.True(unused = 0, $"{unused} expected form(s) never shown.")
    End Sub

    Private Sub Fail(ex As Exception)
        If failure Is Nothing Then failure = ex
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        Dim shown = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.TopLevel).ToList()
        For Each box In shown.Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso taken.Add(f))
            Messages.Add(Field(Of String)(box, "msgbox_text"))
            box.DialogResult = MessageAnswer
        Next
        If failure Is Nothing AndAlso Date.Now > deadline Then Fail(New TimeoutException("The forms were not done with in time."))
        If failure IsNot Nothing Then
            ' Unwinds: every window but the main one is closed, its changes discarded.
            For Each f In shown.Where(Function(x) TypeOf x IsNot MainForm AndAlso closing.Add(x))
                Defer(AddressOf f.Close)
            Next
            Return
        End If
        If steps.Count = 0 Then Return
        Dim target = shown.LastOrDefault(Function(f) Not taken.Contains(f) AndAlso steps(0).Key(f))
        If target Is Nothing Then Return
        taken.Add(target)
        Dim action = steps(0).Value
        steps.RemoveAt(0)
        Defer(Sub()
                  Try
                      action(target)
                  Catch ex As Exception
                      Fail(ex)
                  End Try
              End Sub)
    End Sub

    ''' <summary>
    ''' Runs action from a timer of its own: under Mono a timer's Tick is not entered again while it
    ''' runs, so a dialog that action opens must not hold the watching timer.
    ''' </summary>
    Private Sub Defer(action As Action)
        Dim once As New Timer With {.Interval = 1}
        AddHandler once.Tick, Sub()
                                  once.Stop()
                                  action()
                              End Sub
        once.Start()
    End Sub

End Module
