' Lets the user choose an import rule (RPG Maker MZ, RPG Maker MV or a custom folder), point to a
' source folder, and import its resources into the program database. The rules are built once in
' the constructor: an ordered key list whose indexes match the list box items, plus a dictionary
' of rule objects by key. Selecting a rule fills the prefix, tags and authors boxes, can fill the
' path from the registry, and revalidates the path, which turns the import button on or off.
' Importing runs asynchronously through ResourceHandler; it then loads gradients for generator
' rules, saves, loads and organizes the database, and for generator rules starts a countdown that
' closes the form.
Imports System.IO
Public Class ImportMakerForm

    ''' <summary>
    ''' Key of the current rule, first taken from the constructor argument; Load selects the list
    ''' item whose key matches it, and IndexOf gives -1 for an unknown key, so nothing is selected.
    ''' </summary>
    Private selectedRule As String

    ''' <summary>
    ''' Keeps the rules in insertion order, so list box item i is the rule whose key is
    ''' keysRules(i).
    ''' </summary>
    Private keysRules As List(Of String)
    ''' <summary>
    ''' The text box handlers change these rule objects in place, so edits stay with each rule while
    ''' the user switches between rules on this form.
    ''' </summary>
    Private rules As Dictionary(Of String, ImportMakerRules)

    ''' <summary>
    ''' Set only after an import finishes; CloseForm uses it to decide whether the main form must be
    ''' reinitialized.
    ''' </summary>
    Private hasImported As Boolean

    ''' <summary>
    ''' Stops a second import from starting while the first is still awaiting ResourceHandler.
    ''' </summary>
    Private isImporting As Boolean

    Public Sub New(selectedRule As String)
        Logger.DebugStartHandler("ImportMakerForm.New()", False)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' The rules exist before the key is stored, but the selection is applied only in Load,
        ' after the list box has been filled.
        GenerateRules()
        ' Ajoutez tout code d'initialisation après l'appel InitializeComponent().
        Me.selectedRule = selectedRule
        Logger.DebugEndHandler("ImportMakerForm.New()", False)
    End Sub

    Private Sub GenerateRules()
        Logger.DebugStart("ImportMakerForm.GenerateRules()", False)
        keysRules = New List(Of String)
        rules = New Dictionary(Of String, ImportMakerRules)
        AddRule("MZ", "RPG Maker MZ Default", True)
        AddRule("MV", "RPG Maker MV Default", True)
        AddRule("folder", "Custom folder", False)
        Logger.DebugEnd("ImportMakerForm.GenerateRules()", False)
    End Sub

    ''' <summary>
    ''' Generator rules take their defaults from the key, so AddRule("MV", ..., True) gives Prefix
    ''' "MV" and Tags "RPG Maker MV"; other rules get "Imported", "Untagged" and "Unknown". A
    ''' duplicate key makes Dictionary.Add throw after the key was already appended to keysRules.
    ''' </summary>
    Private Sub AddRule(key As String, name As String, isGenerator As Boolean)
        Logger.DebugStart("ImportMakerForm.AddRule()", False)
        keysRules.Add(key)
        rules.Add(key, New ImportMakerRules With {
            .Key = key,
            .Name = name,
            .Generator = isGenerator,
            .Prefix = If(isGenerator, key, "Imported"),
            .Tags = If(isGenerator, $"RPG Maker {key}", "Untagged"),
            .Authors = If(isGenerator, "Kadokawa", "Unknown"),
            .Notes = If(isGenerator, "Imported from RPG Maker Generator folder", "")
        })
        Logger.DebugEnd("ImportMakerForm.AddRule()", False)
    End Sub

    Private Sub ImportMakerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Logger.DebugStartHandler("ImportMakerForm.ImportMakerForm_Load()", False)
        hasImported = False
        LoadRules()
        ' If the index changes, this raises SelectedIndexChanged, which fills the boxes and
        ' validates the path for the chosen rule.
        RPGMakerVersionListBox.SelectedIndex = keysRules.IndexOf(selectedRule)
        Logger.DebugEndHandler("ImportMakerForm.ImportMakerForm_Load()", False)
    End Sub

    Private Sub LoadRules()
        Logger.DebugStart("ImportMakerForm.LoadRules()", False)
        RPGMakerVersionListBox.BeginUpdate()
        RPGMakerVersionListBox.Items.Clear()
        ' A non-Nothing Tag makes SelectedIndexChanged ignore the events raised while items are
        ' cleared and added again.
        RPGMakerVersionListBox.Tag = "refresh"
        For i As Integer = 0 To keysRules.Count - 1
            RPGMakerVersionListBox.Items.Add(rules(keysRules(i)).Name)
        Next
        RPGMakerVersionListBox.Tag = Nothing
        RPGMakerVersionListBox.EndUpdate()
        Logger.DebugEnd("ImportMakerForm.LoadRules()", False)
    End Sub

    Private Sub ButtonBrowse_Click(sender As Object, e As EventArgs) Handles ButtonBrowse.Click
        Logger.DebugStartHandler("ImportMakerForm.ButtonBrowse_Click()", False)
        Using folderDialog As New FolderBrowserDialog()
            ' Set the dialog properties (optional)
            folderDialog.Description = "Select a folder"
            folderDialog.ShowNewFolderButton = True

            ' Show the dialog and get the result
            Dim folderDialogResult As DialogResult = folderDialog.ShowDialog()

            ' Check if the user clicked the OK button
            If folderDialogResult = DialogResult.OK Then
                ' Get the selected folder path
                TextBoxPath.Text = folderDialog.SelectedPath
            End If
        End Using
        Logger.DebugEndHandler("ImportMakerForm.ButtonBrowse_Click()", False)
    End Sub

    Private Sub RPGMakerVersionListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RPGMakerVersionListBox.SelectedIndexChanged
        ' Skips the refresh pass and the no-selection state, since keysRules(-1) would throw.
        If RPGMakerVersionListBox.Tag IsNot Nothing OrElse RPGMakerVersionListBox.SelectedIndex < 0 Then
            Exit Sub
        End If
        Logger.DebugStartHandler("ImportMakerForm.RPGMakerVersionListBox_SelectedIndexChanged()", False)
        selectedRule = keysRules(RPGMakerVersionListBox.SelectedIndex)
        With rules(selectedRule)
            ' Setting these boxes fires their TextChanged handlers, which write the same values
            ' back into this rule because SelectedIndex already points to it.
            PrefixTextBox.Text = .Prefix
            TagsTextBox.Text = .Tags
            AuthorsTextBox.Text = .Authors
            ' Only generator rules overwrite the path from the registry; the custom folder rule
            ' keeps whatever path was typed.
            If .Generator Then
                UpdateDefaultPathFromRegistry()
            End If
            ' Still needed after the registry update: if the path text did not change, no
            ' TextChanged fires, yet the status message depends on the newly selected rule.
            EnsurePathValidity()
        End With
        Logger.DebugEndHandler("ImportMakerForm.RPGMakerVersionListBox_SelectedIndexChanged()", False)
    End Sub

    Private Sub TextBoxPath_TextChanged(sender As Object, e As EventArgs) Handles TextBoxPath.TextChanged
        EnsurePathValidity()
    End Sub

    Private Sub ButtonImportation_Click(sender As Object, e As EventArgs) Handles ButtonImportation.Click
        StartImportProcess()
    End Sub

    ''' <summary>
    ''' Returns "" when the key or value is missing, empty, or when reading or converting it throws,
    ''' so callers deal with a single failure value.
    ''' </summary>
    Private Function GetRegistryValue(registryKeyName As String, registryKeyValue As String) As String
        Try
            Dim registryValue As String = CStr(My.Computer.Registry.GetValue(registryKeyName, registryKeyValue, Nothing))

            If String.IsNullOrEmpty(registryValue) Then
                Return ""
            End If

            Return registryValue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub UpdateDefaultPathFromRegistry()
        Dim defaultPath As String = ""
        ' The path is the install folder plus "Generator". For example, applicationpath
        ' "C:\X\RPGMV" gives "C:\X\RPGMV\Generator". If either folder is missing the result is "",
        ' and Directory.Exists("") is False.
        Select Case selectedRule
            Case "MV"
                defaultPath = GetRegistryValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\KADOKAWA\RPGMV", "applicationpath")
                If Directory.Exists(defaultPath) Then
                    defaultPath = System.IO.Path.Combine(defaultPath, "Generator")
                    If Not Directory.Exists(defaultPath) Then
                        defaultPath = ""
                    End If
                Else
                    defaultPath = ""
                End If
            Case "MZ"
                defaultPath = GetRegistryValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\KADOKAWA\RPGMZ", "applicationpath")
                If Directory.Exists(defaultPath) Then
                    defaultPath = System.IO.Path.Combine(defaultPath, "Generator")
                    If Not Directory.Exists(defaultPath) Then
                        defaultPath = ""
                    End If
                Else
                    defaultPath = ""
                End If
        End Select
        ' An empty result clears the box, so validation then fails and the import button is turned
        ' off.
        TextBoxPath.Text = defaultPath
    End Sub

    Private Sub EnsurePathValidity()
        Dim currentPath As String = TextBoxPath.Text
        Dim pathIsValid As Boolean = False
        ' Any key other than these three leaves pathIsValid False.
        Select Case selectedRule
            Case "MV"
                pathIsValid = IsPathValidMV(currentPath)
            Case "MZ"
                pathIsValid = IsPathValidMZ(currentPath)
            Case "folder"
                pathIsValid = IsPathValidFolder(currentPath)
        End Select

        If pathIsValid Then
            If rules(selectedRule).Generator Then
                LabelImportationStatus.Text = $"Valid RPG Maker {selectedRule} Generator folder path found.{vbCrLf}You can start importing the resources."
            Else
                LabelImportationStatus.Text = $"Valid RPG Maker-like folder path found.{vbCrLf}You can start importing the resources."
            End If
            ButtonImportation.Enabled = True
        Else
            If rules(selectedRule).Generator Then
                LabelImportationStatus.Text = $"Please select or enter a valid RPG Maker {selectedRule} Generator folder path to import the resources."
            Else
                LabelImportationStatus.Text = "Please select or enter a valid RPG Maker-like folder path to import the resources. The folder must contain at least a 'Variation' folder and an additional folder."
            End If
            ButtonImportation.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' MV Generator folders are recognised only by the single gradients.png file.
    ''' </summary>
    Private Function IsPathValidMV(folderPath As String) As Boolean
        'shall contains gradients.png
        Return Directory.Exists(folderPath) AndAlso
               File.Exists(System.IO.Path.Combine(folderPath, "gradients.png"))
    End Function

    Private Function IsPathValidMZ(folderPath As String) As Boolean
        'shall contains grad_skin.png, grad_eyes.png, grad_common.png and grad_hair.png
        Return Directory.Exists(folderPath) AndAlso
               File.Exists(System.IO.Path.Combine(folderPath, "grad_skin.png")) AndAlso
               File.Exists(System.IO.Path.Combine(folderPath, "grad_eyes.png")) AndAlso
               File.Exists(System.IO.Path.Combine(folderPath, "grad_common.png")) AndAlso
                File.Exists(System.IO.Path.Combine(folderPath, "grad_hair.png"))
    End Function

    ''' <summary>
    ''' Needs at least two subfolders, one named "Variation". Subfolders "Face" and "Variation"
    ''' pass; "Variation" alone fails. GetFileNameWithoutExtension also turns a folder
    ''' "Variation.old" into "Variation", so such a folder matches.
    ''' </summary>
    Private Function IsPathValidFolder(folderPath As String) As Boolean
        'shall contains a "Variation" folder and at least a second folder
        If Not Directory.Exists(folderPath) Then
            Return False
        End If

        Dim directories As String()
        Try
            directories = Directory.GetDirectories(folderPath)
        Catch ex As UnauthorizedAccessException
            Return False
        End Try

        If directories.Length < 2 Then
            Return False
        End If

        For Each subDirectory As String In directories
            Dim folderName As String = Path.GetFileNameWithoutExtension(subDirectory)
            If folderName = "Variation" Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        CloseForm()
    End Sub

    Private Sub CloseTimer_Tick(sender As Object, e As EventArgs) Handles CloseTimer.Tick
        ' Static keeps the count between ticks, so the button shows 4, 3, 2, 1, 0 and the form
        ' closes on the fifth tick.
        Static timesRemaining As Integer = 5
        timesRemaining -= 1
        CloseButton.Text = $"Close ({timesRemaining})"
        If timesRemaining = 0 Then
            'we done
            CloseForm()
        End If
    End Sub

    Private Sub CloseForm()
        ' Stopping the timer first means a pending tick cannot call CloseForm again while the form
        ' closes.
        CloseTimer.Stop()
        If hasImported Then
            'we reload the main form if opened
            If MainFormManager.MainForm IsNot Nothing Then
                ' Done only when something was imported and a main form exists, so the main form
                ' picks up the new resources.
                MainFormManager.Reinitialize()
            End If
        End If
        Me.Close()
    End Sub

    Private Sub PrefixTextBox_TextChanged(sender As Object, e As EventArgs) Handles PrefixTextBox.TextChanged
        If RPGMakerVersionListBox.SelectedIndex > -1 Then
            ' Edits go into the selected rule object, which StartImportProcess later passes to
            ' ResourceHandler.
            rules(keysRules(RPGMakerVersionListBox.SelectedIndex)).Prefix = PrefixTextBox.Text
        End If
    End Sub

    Private Sub TagsTextBox_TextChanged(sender As Object, e As EventArgs) Handles TagsTextBox.TextChanged
        If RPGMakerVersionListBox.SelectedIndex > -1 Then
            rules(keysRules(RPGMakerVersionListBox.SelectedIndex)).Tags = TagsTextBox.Text
        End If
    End Sub

    Private Sub AuthorsTextBox_TextChanged(sender As Object, e As EventArgs) Handles AuthorsTextBox.TextChanged
        If RPGMakerVersionListBox.SelectedIndex > -1 Then
            rules(keysRules(RPGMakerVersionListBox.SelectedIndex)).Authors = AuthorsTextBox.Text
        End If
    End Sub

    Private Async Sub StartImportProcess()
        If isImporting Then
            Exit Sub
        End If
        isImporting = True
        ' The rule key and source path are captured before the await, so the rest of the import
        ' uses them even if the user changes the selection while waiting.
        Dim ruleKey As String = selectedRule
        Dim sourcePath As String = TextBoxPath.Text
        Dim resourcesDirectory As String = Path.Combine(Directory.GetCurrentDirectory(), "resources")
        ' The progress bar is passed in so ResourceHandler can report progress while the import
        ' runs.
        Dim resourceHandler As New ResourceHandler(rules(ruleKey), sourcePath, resourcesDirectory, ProgressBarImportation, Program.database)
        LabelImportationStatus.Text = "Importing resources..."
        Await resourceHandler.ImportMVMZFolder()
        ' The flag is cleared as soon as the resource import finishes, before gradients are loaded
        ' and the database is saved.
        isImporting = False
        If rules(ruleKey).Generator Then
            LabelImportationStatus.Text = "Importing gradients..."
            ' Gradients are read from the same source folder that the MV or MZ check accepted.
            GradientHandler.LoadMVMZGradients(Program.database, ruleKey, sourcePath)
        End If
        LabelImportationStatus.Text = "Importation completed."
        ' Steps run in order: save, load, then organize.
        DatabaseHandler.SaveDatabase(Program.database)
        DatabaseHandler.LoadDatabase()
        Program.database.OrganizeResources()
        hasImported = True
        ' Custom folder imports leave the form open; the Close button still reinitializes the main
        ' form, because hasImported is now True.
        If rules(ruleKey).Generator Then
            CloseTimer.Start()
        End If
    End Sub

End Class
