''' <summary>
''' The main window: it hosts the five panels and starts every job of its menus.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' The save filters. SaveCharacter hands them to the save dialog when no path is known yet; the
    ''' Open dialog builds its own combined filter instead.
    ''' </summary>
    Private Const CharacterFilter As String = "RXGC3 character (*.rxgc3)|*.rxgc3"
    Private Const SetFilter As String = "RXGS3 set (*.rxgs3)|*.rxgs3"

    ''' <summary>
    ''' Order matters here. The colour scheme is applied first, then the database is made ready.
    ''' After that the five child forms are docked into their panels, then handed to
    ''' MainFormManager.Initialize. NewCharacter runs only after Initialize has received all of
    ''' them.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Logger.DebugStartHandler("MainForm.MainForm_Load()")
        ColorScheme.ApplyFormColorScheme(Me, chosenColorScheme)

        ' InitializationForm sets Program.database itself.
        If DatabaseHandler.IsDatabaseComplete(database.DatabaseDirectory) Then
            ' Replaces the placeholder database, whose DatabaseDirectory the check above read,
            ' with the one loaded from disk.
            database = DatabaseHandler.LoadDatabase()
        Else
            Dim initializationWindow As New InitializationForm()
            ' The dialog is modal, so the panels below are built only after it closes.
            initializationWindow.ShowDialog()
        End If

        Dim filterForm As New CategoryPartFilterForm()
        Dim elementsForm As New ElementsForm()
        Dim characterForm As New CharacterForm()
        Dim colorForm As New ColorForm()
        Dim previewForm As New PreviewForm()
        FormManager.SetupChildForm(filterForm, FilterPanel)
        FormManager.SetupChildForm(previewForm, PreviewPanel)
        FormManager.SetupChildForm(elementsForm, ElementsPanel)
        FormManager.SetupChildForm(characterForm, CharacterPanel)
        FormManager.SetupChildForm(colorForm, ColorPanel)

        ' After this call the forms are reached through MainFormManager, as in
        ' MainFormManager.CharacterForm or MainFormManager.PreviewForm.
        MainFormManager.Initialize(Me, filterForm, elementsForm, characterForm, colorForm, previewForm)
        MainFormManager.NewCharacter()
        Logger.DebugEndHandler("MainForm.MainForm_Load()")
    End Sub

    ''' <summary>
    ''' The question is asked only when the character is marked modified. No closes without saving,
    ''' Cancel keeps the window open, and Yes closes only if the save below succeeds.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Logger.DebugStartHandler("MainForm.MainForm_FormClosing()")
        If MainFormManager.CharacterModified Then
            Select Case MessageBox.Show("The character has been modified. Save it before closing?", "Unsaved character", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    ' SaveCharacter returns False when the save dialog is cancelled or the
                    ' character is still marked modified after saving, and either case keeps the
                    ' window open.
                    e.Cancel = Not SaveCharacter(CharacterHandler.CurrentCharacter().SavePath, CharacterFilter)
                Case DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
        ' With a custom Sub Main, My.Settings is not saved on exit.
        If Not e.Cancel Then MainFormManager.SaveRecentFiles()
        Logger.DebugEndHandler("MainForm.MainForm_FormClosing()")
    End Sub

#Region "Called by MainFormManager"

    ''' <summary>
    ''' Only the menu item's state changes. A disabled item cannot be clicked, so Undo below is not
    ''' reached from the menu while this is False.
    ''' </summary>
    Public Sub SetUndoEnabled(enabled As Boolean)
        UndoToolStripMenuItem.Enabled = enabled
    End Sub

    Public Sub SetRedoEnabled(enabled As Boolean)
        RedoToolStripMenuItem.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Rebuilds the recent files menu from MainFormManager.RecentFiles, newest first.
    ''' </summary>
    Public Sub UpdateRecentFilesMenu()
        ' The dropdown is emptied first, so each call rebuilds it from scratch and never keeps
        ' items from an earlier call.
        RecentFilesToolStripMenuItem.DropDownItems.Clear()
        For Each recentFile In MainFormManager.RecentFiles
            Dim item = RecentFilesToolStripMenuItem.DropDownItems.Add(recentFile)
            ' A For Each variable is fresh on each pass in VB, so each item's lambda opens its own
            ' path. A path that has since been deleted is caught by the existence check in
            ' OpenCharacter.
            AddHandler item.Click, Sub() OpenCharacter(recentFile)
        Next
        ' With no recent files the parent item is disabled rather than showing an empty dropdown.
        RecentFilesToolStripMenuItem.Enabled = MainFormManager.RecentFiles.Count > 0
    End Sub

#End Region

#Region "File dialogs"

    ''' <summary>
    ''' Returns the chosen file, or "" when the dialog is cancelled.
    ''' </summary>
    Private Function AskOpenPath(filter As String) As String
        ' CheckFileExists makes the dialog refuse names of missing files, so a non-empty result
        ' named an existing file when it was chosen.
        Using dialog As New OpenFileDialog With {.Filter = filter, .CheckFileExists = True}
            ' FileName is read before Using disposes the dialog, and the dialog is disposed on
            ' both the OK and the cancel path.
            Return If(dialog.ShowDialog(Me) = DialogResult.OK, dialog.FileName, "")
        End Using
    End Function

    Private Function AskSavePath(filter As String) As String
        Using dialog As New SaveFileDialog With {.Filter = filter}
            Return If(dialog.ShowDialog(Me) = DialogResult.OK, dialog.FileName, "")
        End Using
    End Function

    ''' <summary>
    ''' Saves the character to savePath, asking for a file when it is empty. Returns whether it was
    ''' saved.
    ''' </summary>
    Private Function SaveCharacter(savePath As String, filter As String) As Boolean
        ' An empty path means no file is known, as for a new character or any Save As, so the user
        ' is asked. The second test catches a cancelled dialog: Save As, then Cancel, gives "" and
        ' returns False without writing anything.
        If savePath = "" Then savePath = AskSavePath(filter)
        If savePath = "" Then Return False
        CharacterHandler.SaveCurrentCharacter(savePath)
        ' Success is judged by the modified flag rather than by a result from the save call. The
        ' function returns True only if saving cleared CharacterModified.
        Return Not MainFormManager.CharacterModified
    End Function

    ''' <summary>
    ''' Used by both the Open dialog and the recent files menu. Recent paths skip the dialog's
    ''' CheckFileExists, so the existence check here is what catches them. Characters and sets both
    ''' go through OpenCharacterRXGC3.
    ''' </summary>
    Private Sub OpenCharacter(filePath As String)
        If Not IO.File.Exists(filePath) Then
            MessageBox.Show($"The file {filePath} doesn't exist.", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        MainFormManager.OpenCharacterRXGC3(filePath)
    End Sub

#End Region

#Region "File menu"

    Private Sub NewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.NewToolStripMenuItem_Click()")
        MainFormManager.NewCharacter()
        Logger.DebugEndHandler("MainForm.NewToolStripMenuItem_Click()")
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.OpenToolStripMenuItem_Click()")
        ' One filter lists both extensions so a single dialog can pick either kind.
        Dim filePath = AskOpenPath("RXGC3 character or RXGS3 set (*.rxgc3;*.rxgs3)|*.rxgc3;*.rxgs3")
        If filePath <> "" Then OpenCharacter(filePath)
        Logger.DebugEndHandler("MainForm.OpenToolStripMenuItem_Click()")
    End Sub

    Private Sub AddSetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddSetToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.AddSetToolStripMenuItem_Click()")
        Dim filePath = AskOpenPath(SetFilter)
        If filePath <> "" Then MainFormManager.AddCharacterRXGC3(filePath)
        Logger.DebugEndHandler("MainForm.AddSetToolStripMenuItem_Click()")
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.SaveToolStripMenuItem_Click()")
        ' An empty SavePath makes SaveCharacter ask for a file. The returned flag is not needed
        ' here.
        SaveCharacter(CharacterHandler.CurrentCharacter().SavePath, CharacterFilter)
        Logger.DebugEndHandler("MainForm.SaveToolStripMenuItem_Click()")
    End Sub

    Private Sub SaveAsCharacterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsCharacterToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.SaveAsCharacterToolStripMenuItem_Click()")
        ' Passing "" always opens the dialog, even when the character already has a save path.
        SaveCharacter("", CharacterFilter)
        Logger.DebugEndHandler("MainForm.SaveAsCharacterToolStripMenuItem_Click()")
    End Sub

    Private Sub SaveAsSetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsSetToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.SaveAsSetToolStripMenuItem_Click()")
        ' Differs from Save As character only in the dialog filter; the chosen path goes to the
        ' same SaveCurrentCharacter call.
        SaveCharacter("", SetFilter)
        Logger.DebugEndHandler("MainForm.SaveAsSetToolStripMenuItem_Click()")
    End Sub

    Private Sub ImportRXGC1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportRXGC1ToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.ImportRXGC1ToolStripMenuItem_Click()")
        Dim filePath = AskOpenPath("RXGC1 character (*.rxgc)|*.rxgc|All files (*.*)|*.*")
        If filePath <> "" Then MainFormManager.ImportCharacterRXGC1(filePath)
        Logger.DebugEndHandler("MainForm.ImportRXGC1ToolStripMenuItem_Click()")
    End Sub

    Private Sub ImportRXGC2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportRXGC2ToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.ImportRXGC2ToolStripMenuItem_Click()")
        Dim filePath = AskOpenPath("RXGC2 character (*.rxgc2)|*.rxgc2|All files (*.*)|*.*")
        If filePath <> "" Then MainFormManager.ImportCharacterRXGC2(filePath)
        Logger.DebugEndHandler("MainForm.ImportRXGC2ToolStripMenuItem_Click()")
    End Sub

    Private Sub ImportRMMVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportRMMVToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.ImportRMMVToolStripMenuItem_Click()")
        Dim filePath = AskOpenPath("RPG Maker MV character (*.json)|*.json")
        If filePath <> "" Then MainFormManager.ImportCharacterRMMV(filePath)
        Logger.DebugEndHandler("MainForm.ImportRMMVToolStripMenuItem_Click()")
    End Sub

    Private Sub ImportRMMZToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportRMMZToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.ImportRMMZToolStripMenuItem_Click()")
        Dim filePath = AskOpenPath("RPG Maker MZ character (*.json)|*.json")
        If filePath <> "" Then MainFormManager.ImportCharacterRMMZ(filePath)
        Logger.DebugEndHandler("MainForm.ImportRMMZToolStripMenuItem_Click()")
    End Sub

    Private Sub ImportRXGEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportRXGEToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.ImportRXGEToolStripMenuItem_Click()")
        Dim filePath = AskOpenPath("Resource package (*.rxge;*.rxge2)|*.rxge;*.rxge2")
        If filePath <> "" Then MainFormManager.ImportRXGE(filePath)
        Logger.DebugEndHandler("MainForm.ImportRXGEToolStripMenuItem_Click()")
    End Sub

    Private Sub ImportDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportDatabaseToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.ImportDatabaseToolStripMenuItem_Click()")
        Dim filePath = AskOpenPath("RXGD3 database (*.rxgd3)|*.rxgd3")
        If filePath <> "" Then MainFormManager.ImportDatabaseRXGD3(filePath)
        Logger.DebugEndHandler("MainForm.ImportDatabaseToolStripMenuItem_Click()")
    End Sub

    Private Sub ExportDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportDatabaseToolStripMenuItem.Click
        Logger.DebugStartHandler("MainForm.ExportDatabaseToolStripMenuItem_Click()")
        Dim filePath = AskSavePath("RXGD3 database (*.rxgd3)|*.rxgd3")
        ' Export writes through DatabaseHandler directly, without going through MainFormManager.
        If filePath <> "" Then DatabaseHandler.ExportDatabaseRXGD3(filePath)
        Logger.DebugEndHandler("MainForm.ExportDatabaseToolStripMenuItem_Click()")
    End Sub

    Private Sub ExportPicturesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportPicturesToolStripMenuItem.Click
        ' As in PreviewForm, the export needs a selected template configuration.
        If MainFormManager.SelectedTemplateConfigurationIndex < 0 Then Return
        ' Reached only with a configuration selected, because of the index test above.
        Dim exportPicturesForm As New ExportPicturesForm(MainFormManager.SelectedConfigurationKey())
        exportPicturesForm.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here, as
        ' in the other menu handlers below.
        exportPicturesForm.Dispose()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        ' Close raises FormClosing, so Exit goes through the same unsaved-character question as
        ' closing the window.
        Close()
    End Sub

#End Region

#Region "Edit and Character menus"

    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click
        ' The Undo and Redo items are enabled and disabled by MainFormManager through
        ' SetUndoEnabled and SetRedoEnabled.
        MainFormManager.Undo()
    End Sub

    Private Sub RedoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RedoToolStripMenuItem.Click
        MainFormManager.Redo()
    End Sub

    Private Sub RandomCharacterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RandomCharacterToolStripMenuItem.Click
        ' The tests show the result follows the category selected in the filter panel: one element
        ' is made per part of that category.
        MainFormManager.RandomizeCharacter()
    End Sub

    Private Sub RandomizationRulesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RandomizationRulesToolStripMenuItem.Click
        Dim form As New RandomizationRulesForm()
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

#End Region

#Region "Database and Help menus"

    Private Sub CategoriesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CategoriesToolStripMenuItem.Click
        Dim form As New DatabaseCategoriesForm()
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

    Private Sub ResourcesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResourcesToolStripMenuItem.Click
        Dim form As New DatabaseResourcesForm()
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

    Private Sub TemplatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TemplatesToolStripMenuItem.Click
        Dim form As New DatabaseTemplatesForm()
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

    Private Sub GradientsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GradientsToolStripMenuItem.Click
        Dim form As New DatabaseGradientsForm(True)
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

    Private Sub MaskColorsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MaskColorsToolStripMenuItem.Click
        Dim form As New DatabaseMaskColorsForm()
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

    Private Sub ImportMakerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportMakerToolStripMenuItem.Click
        Dim form As New ImportMakerForm("folder")
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

    Private Sub ChangelogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChangelogToolStripMenuItem.Click
        Dim form As New ChangelogForm()
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim form As New AboutForm()
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

#End Region

End Class
