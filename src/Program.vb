' Starts the Windows Forms application. It makes sure "logs" and "data" folders exist under the
' working directory, points logging at the logs folder, then creates the characters dictionary and
' the database in module-level fields before running MainForm. Errors after logging starts are
' logged and shown in a message box. Because these fields are public module members, the database,
' characters and color scheme set here are shared with the rest of the program.
Imports System.IO

Module Program

    ' Global variables
    Public database As RMXGEN_Database
    Public characters As Dictionary(Of String, RMXGEN_Character)
    Public characterPreview As RMXGEN_CharacterPreview
    ''' <summary>
    ''' Set to "light" in Main before any form is created.
    ''' </summary>
    Public chosenColorScheme As String

    ''' <summary>
    ''' Main entry point of the application.
    ''' </summary>
    Public Sub Main(args() As String)
        ' Create directories
        Dim logDirectory As String = Path.Combine(Directory.GetCurrentDirectory(), "logs")
        Dim dataDirectory As String = Path.Combine(Directory.GetCurrentDirectory(), "data")

        CreateNewDirectory(logDirectory)
        CreateNewDirectory(dataDirectory)
        ' CreateNewDirectory only shows a message and calls Application.Exit, which does not end
        ' Main because no message loop is running yet; this check is what actually stops startup
        ' when a folder is missing.
        If Not Directory.Exists(logDirectory) OrElse Not Directory.Exists(dataDirectory) Then
            Return
        End If

        Logger.ConfigureSerilog(logDirectory)
        Logger.DebugStart("Program.Main", False)

        ' Initialize variables
        chosenColorScheme = "light"

        ' Initialize characters dictionary
        Try
            characters = New Dictionary(Of String, RMXGEN_Character)
        Catch ex As Exception
            Logger.Err($"Exception initializing characters dictionary: {ex.Message}")
            MessageBox.Show($"Exception initializing characters dictionary: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        ' Initialize database
        Try
            database = New RMXGEN_Database()
        Catch ex As Exception
            Logger.Err($"Exception initializing database: {ex.Message}")
            MessageBox.Show($"Exception initializing database: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Logger.CloseLog()
            ' Without this Return, Main would go on to open MainForm with no database.
            Return
        End Try

        ' Run the main form
        Try

            Application.Run(New MainForm())

        Catch ex As Exception
            Logger.Err($"Exception: {ex.Message}")
            MessageBox.Show($"Exception: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally runs whether MainForm closes normally or throws, so the log is closed on
            ' both paths.
            Logger.DebugEnd("Program.Main", False)
            Logger.Info("Application exiting.")
            Logger.CloseLog()
        End Try
    End Sub

    ''' <summary>
    ''' Create a new directory for the application.
    ''' </summary>
    Public Sub CreateNewDirectory(newDirectory As String)
        Try
            If Not Directory.Exists(newDirectory) Then
                Directory.CreateDirectory(newDirectory)
            End If
        Catch ex As Exception
            ' During startup the logger is not configured yet, so this error goes only to a
            ' message box.
            MessageBox.Show($"Impossible to create or access directory: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try
    End Sub
End Module
