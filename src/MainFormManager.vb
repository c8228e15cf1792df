' Keeps the editor's shared state in one module and routes work to the child forms: it holds the
' main form and its five panels, the current selections and flags, the undo and redo snapshot
' stacks and the recent-file list. Initialize must run first, storing the form references that the
' refresh, selection and undo members dereference; Reinitialize later resets the selections and
' rebuilds the panels after the database changes. Opening, importing and creating characters share
' one pattern: the main form is disabled and the history cleared, a handler replaces the current
' character, then a new preview is built, the panels are refreshed and any warnings are shown.
' Most other public methods forward to a single child form, wrapped in debug start and end log
' calls.
Imports System.IO

Public Module MainFormManager


#Region "Public Properties"

    ''' <summary>
    ''' Most recent path first, at index 0; AddRecentFile keeps it at most maxRecentFiles long, and
    ''' LoadRecentFiles replaces it with the copy held in My.Settings.
    ''' </summary>
    Public Property RecentFiles As New List(Of String)
    ''' <summary>
    ''' Upper bound on RecentFiles: with 10, adding an eleventh new path drops the entry at the end
    ''' of the list.
    ''' </summary>
    Public Const maxRecentFiles As Integer = 10

#End Region

#Region "Children forms"

    ''' <summary>
    ''' The MainForm
    ''' </summary>
    Public Property MainForm As MainForm

    ''' <summary>
    ''' The CategoryPartFilterForm
    ''' </summary>
    Public Property CategoryPartFilterForm As CategoryPartFilterForm

    ''' <summary>
    ''' The ElementsForm
    ''' </summary>
    Public Property ElementsForm As ElementsForm

    ''' <summary>
    ''' The CharacterForm
    ''' </summary>
    Public Property CharacterForm As CharacterForm

    ''' <summary>
    ''' The ColorForm
    ''' </summary>
    Public Property ColorForm As ColorForm

    ''' <summary>
    ''' The PreviewForm
    ''' </summary>
    Public Property PreviewForm As PreviewForm

#End Region

#Region "Character status variables"

    ''' <summary>
    ''' Controls if the character has been modified
    ''' </summary>
    ''' <returns>The flag status</returns>
    Public Property CharacterModified As Boolean

    ''' <summary>
    ''' Indicates if the GUI is currently being manipulated programmatically.
    ''' If so, event calls will be disabled.
    ''' </summary>
    ''' <returns>The flag status</returns>
    Public Property GuiLocked As Boolean

    ''' <summary>
    ''' Controls the selected category index
    ''' </summary>
    Public Property SelectedCategoryIndex As Integer

    ''' <summary>
    ''' Controls the selected part index
    ''' </summary>
    Public Property SelectedPartIndex As Integer

    ''' <summary>
    ''' Controls the selected tags
    ''' </summary>
    Public Property SelectedTags As List(Of String)

    ''' <summary>
    ''' Controls if the empty tag has been selected
    ''' </summary>
    ''' <returns>The flag status</returns>
    Public Property EmptyTagSelected As Boolean

    ''' <summary>
    ''' Controls the selected resource
    ''' </summary>
    Public Property SelectedResourceIndex As Integer

    ''' <summary>
    ''' Controls the selected character element
    ''' </summary>
    Public Property SelectedCharacterElementIndex As Integer

    ''' <summary>
    ''' Controls the selected template configuration
    ''' </summary>
    Public Property SelectedTemplateConfigurationIndex As Integer

    ''' <summary>
    ''' Controls the selected template key
    ''' </summary>
    Public Property SelectedTemplateKey As String

    ''' <summary>
    ''' Controls if the app is in tile edition mode
    ''' </summary>
    Public Property TileEdition As Boolean

    ''' <summary>
    ''' Controls the selected tile
    ''' </summary>
    Public Property SelectedTile As RMXGEN_XY

#End Region

#Region "Initialization"

    ''' <summary>
    ''' Must run before the members that use the forms, since it is where the form references are
    ''' stored. Selections start at -1, meaning nothing selected, the tile at (1, 1) and the
    ''' template key at the first key of database.Templates, or Nothing when there are no templates.
    ''' </summary>
    Public Sub Initialize(
                            _mainForm As MainForm,
                            _cpfForm As CategoryPartFilterForm,
                            _elemForm As ElementsForm,
                            _characterForm As CharacterForm,
                            _colorForm As ColorForm,
                            _previewForm As PreviewForm
                       )

        Logger.DebugStart("MainFormManager.Initialize()", False)

        SelectedCategoryIndex = -1
        SelectedPartIndex = -1
        SelectedTags = New List(Of String)
        EmptyTagSelected = False
        SelectedResourceIndex = -1
        SelectedCharacterElementIndex = -1
        SelectedTemplateConfigurationIndex = -1
        If database.Templates.Count > 0 Then
            SelectedTemplateKey = database.Templates.Keys.First()
        Else
            SelectedTemplateKey = Nothing
        End If
        SelectedTile = New RMXGEN_XY(1, 1)

        ' Stored before LoadRecentFiles and SetupGUI, both of which reach into these forms:
        ' UpdateRecentFilesMenu calls MainForm, and SetupGUI calls the category, preview and
        ' elements forms.
        MainForm = _mainForm
        CategoryPartFilterForm = _cpfForm
        ElementsForm = _elemForm
        CharacterForm = _characterForm
        ColorForm = _colorForm
        PreviewForm = _previewForm

        ' Raised only around the programmatic setup below and lowered once SetupGUI returns.
        GuiLocked = True

        LoadRecentFiles()

        SetupGUI()

        GuiLocked = False

        Logger.DebugEnd("MainFormManager.Initialize()", False)

    End Sub

    ''' <summary>
    ''' Same reset as Initialize but keeps the stored forms, so it can only follow Initialize.
    ''' Unlike Initialize, it also builds a new preview for CharacterHandler's current character and
    ''' refreshes the character, color and preview panels while the GUI is still locked.
    ''' </summary>
    Public Sub Reinitialize()

        Logger.DebugStart("MainFormManager.Reinitialize()", False)

        SelectedCategoryIndex = -1
        SelectedPartIndex = -1
        SelectedTags = New List(Of String)
        EmptyTagSelected = False
        SelectedResourceIndex = -1
        SelectedCharacterElementIndex = -1
        SelectedTemplateConfigurationIndex = -1
        SelectedTemplateKey = If(
                                    database.Templates.Count > 0,
                                    database.Templates.Keys.First(),
                                    Nothing
                                )
        SelectedTile = New RMXGEN_XY(1, 1)

        GuiLocked = True

        LoadRecentFiles()

        SetupGUI()

        characterPreview = New RMXGEN_CharacterPreview(CharacterHandler.CurrentCharacter())
        ' keepSelection False, matching the element index reset to -1 above, so no earlier element
        ' choice is restored.
        RefreshCharacterPanel(keepSelection:=False)
        RefreshColorPanel()
        RefreshPreview()

        GuiLocked = False

        Logger.DebugEnd("MainFormManager.Reinitialize()", False)

    End Sub

#End Region

#Region "Character Opening/Importing"

    ''' <summary>
    ''' Replaces the current character with an empty one: history is cleared, the old character and
    ''' its preview are disposed, and CharacterModified ends False so the title carries no asterisk.
    ''' </summary>
    Public Sub NewCharacter()

        Logger.DebugStart("MainFormManager.NewCharacter()", False)
        Logger.Info("Creating new character.")

        ' The main form is disabled and its layout suspended for the whole swap; ResumeLayout and
        ' Enabled = True below must stay paired with these two lines or the window is left
        ' disabled.
        MainForm.Enabled = False
        MainForm.SuspendLayout()

        ' New stacks drop every snapshot of the previous character, so Undo cannot bring back a
        ' character from before this one; both buttons are turned off to match.
        undoStackCharacter = New Stack(Of RMXGEN_Character)
        redoStackCharacter = New Stack(Of RMXGEN_Character)
        MainForm.SetUndoEnabled(False)
        MainForm.SetRedoEnabled(False)

        SelectedCharacterElementIndex = -1
        ' Cleared before the old character is disposed, so the character form holds no element of
        ' it.
        CharacterForm.SelectedElement = Nothing

        ' The preview is disposed only together with an existing character; when there is no
        ' current character, neither is disposed.
        If CharacterHandler.CurrentCharacter IsNot Nothing Then
            CharacterHandler.CurrentCharacter().Dispose()
            characterPreview.Dispose()
        End If

        CharacterHandler.CreateNewCharacter()

        characterPreview = New RMXGEN_CharacterPreview(CharacterHandler.CurrentCharacter())
        RefreshCharacterPanel(keepSelection:=False)
        RefreshColorPanel()
        RefreshPreview()

        MainForm.ResumeLayout()
        MainForm.Enabled = True

        ' Set after the refreshes and just before RefreshMainFormTitle, which reads it to choose
        ' the suffix.
        CharacterModified = False
        RefreshMainFormTitle()

        Logger.DebugEnd("MainFormManager.NewCharacter()", False)

    End Sub

    ''' <summary>
    ''' Needs a selected category (index above -1), whose Name is passed to
    ''' CharacterHandler.RandomizeCharacter; otherwise only a warning box is shown and nothing
    ''' changes. Unlike NewCharacter and the readers, it leaves the undo and redo stacks and
    ''' CharacterModified as they were, and it disables the form itself instead of calling
    ''' PreOpenAddCharacter.
    ''' </summary>
    Public Sub RandomizeCharacter()

        If SelectedCategoryIndex > -1 Then

            Logger.DebugStart("MainFormManager.RandomizeCharacter()", False)
            Logger.Info("Generating random character.")

            MainForm.Enabled = False
            MainForm.SuspendLayout()

            CharacterForm.SelectedElement = Nothing

            If CharacterHandler.CurrentCharacter IsNot Nothing Then
                CharacterHandler.CurrentCharacter().Dispose()
                characterPreview.Dispose()
            End If

            CharacterHandler.RandomizeCharacter(SelectedCategory().Name)

            ' An empty warning list, so PostOpenAddCharacter re-enables the form and refreshes
            ' without opening the warning dialog.
            PostOpenAddCharacter(New List(Of String))

            Logger.DebugEnd("MainFormManager.RandomizeCharacter()", False)

        Else

            MessageBox.Show("To generate a random character, you must select a category first.", "No category selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End If

    End Sub

    ''' <summary>
    ''' First half of each character open, import and add: disables and freezes the main form and
    ''' starts a fresh undo and redo history. PostOpenAddCharacter must follow it, since only that
    ''' method resumes layout and re-enables the form.
    ''' </summary>
    Private Sub PreOpenAddCharacter()

        Logger.DebugStart("MainFormManager.PreOpenAddCharacter()", False)

        MainForm.Enabled = False
        MainForm.SuspendLayout()

        undoStackCharacter = New Stack(Of RMXGEN_Character)
        redoStackCharacter = New Stack(Of RMXGEN_Character)
        MainForm.SetUndoEnabled(False)
        MainForm.SetRedoEnabled(False)

        Logger.DebugEnd("MainFormManager.PreOpenAddCharacter()", False)

    End Sub

    ''' <summary>
    ''' Second half of the open sequence, also used by RandomizeCharacter: wraps whatever character
    ''' CharacterHandler now holds in a new preview, refreshes the panels, unfreezes the form and
    ''' updates the title. The warning dialog is shown modally only after the form is enabled again;
    ''' warnings must not be Nothing, since its Count is read.
    ''' </summary>
    Private Sub PostOpenAddCharacter(warnings As List(Of String))

        Logger.DebugStart("MainFormManager.PreOpenAddCharacter()", False)

        characterPreview = New RMXGEN_CharacterPreview(CharacterHandler.CurrentCharacter())
        RefreshCharacterPanel(keepSelection:=False)
        RefreshColorPanel()
        RefreshPreview()

        MainForm.ResumeLayout()
        MainForm.Enabled = True

        RefreshMainFormTitle()

        If warnings.Count > 0 Then
            Dim warningForm As New OpenWarning(warnings)
            warningForm.ShowDialog(owner:=MainForm)
        End If

        Logger.DebugEnd("MainFormManager.PreOpenAddCharacter()", False)

    End Sub

    ''' <summary>
    ''' Called after a reader ran: when it replaced previousCharacter, the previous character and
    ''' its preview are disposed and True is returned. A reader that refused the file or was
    ''' cancelled leaves the current character, which is kept as it was.
    ''' </summary>
    Private Function DisposeIfReplaced(previousCharacter As RMXGEN_Character) As Boolean
        ' Identity check on the instance. Example: previous A with current still A gives False and
        ' nothing is disposed; current B gives True and A plus the preview built on it are
        ' disposed; previous Nothing with current B gives True with nothing to dispose.
        If CharacterHandler.CurrentCharacter Is previousCharacter Then Return False
        If previousCharacter IsNot Nothing Then
            previousCharacter.Dispose()
            characterPreview.Dispose()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads the first older format through OldCharacterHandlerV01. A replaced character is marked
    ''' modified, so the title shows the asterisk, and the file is not added to the recent list.
    ''' </summary>
    Public Sub ImportCharacterRXGC1(filePath As String)

        Logger.Info($"Opening character/set {filePath}")
        Logger.DebugStart("MainFormManager.ImportCharacterRXGC1()", False)
        Logger.Debug($"{NameOf(filePath)}={filePath}")

        'Preliminary preparations
        PreOpenAddCharacter()

        'UI controls preparations
        SelectedCharacterElementIndex = -1
        ' Cleared before the reader runs, so the character form keeps no element of the character
        ' that may be replaced.
        CharacterForm.SelectedElement = Nothing

        'Keeping current character: it is disposed only once the import replaced it
        Dim previousCharacter As RMXGEN_Character = CharacterHandler.CurrentCharacter

        'Import of character and/or set
        Dim warnings As List(Of String) = OldCharacterHandlerV01.OpenCharacterRXGC1(filePath)
        If DisposeIfReplaced(previousCharacter) Then
            CharacterModified = True
        End If

        'Unlocking form
        PostOpenAddCharacter(warnings)

        Logger.DebugEnd("MainFormManager.ImportCharacterRXGC1()", False)

    End Sub

    ''' <summary>
    ''' Same sequence as ImportCharacterRXGC1, with OldCharacterHandlerV05 as the reader.
    ''' </summary>
    Public Sub ImportCharacterRXGC2(filePath As String)

        Logger.Info($"Opening character/set {filePath}")
        Logger.DebugStart("MainFormManager.ImportCharacterRXGC2()", False)
        Logger.Debug($"{NameOf(filePath)}={filePath}")

        'Preliminary preparations
        PreOpenAddCharacter()

        'UI controls preparations
        SelectedCharacterElementIndex = -1
        CharacterForm.SelectedElement = Nothing

        'Keeping current character: it is disposed only once the import replaced it
        Dim previousCharacter As RMXGEN_Character = CharacterHandler.CurrentCharacter

        'Import of character and/or set
        Dim warnings As List(Of String) = OldCharacterHandlerV05.OpenCharacterRXGC2(filePath)
        If DisposeIfReplaced(previousCharacter) Then
            CharacterModified = True
        End If

        'Unlocking form
        PostOpenAddCharacter(warnings)

        Logger.DebugEnd("MainFormManager.ImportCharacterRXGC2()", False)

    End Sub

    ''' <summary>
    ''' Same sequence with RMMVCharacterHandler as the reader; the path is not added to recent
    ''' files.
    ''' </summary>
    Public Sub ImportCharacterRMMV(filePath As String)

        Logger.Info($"Opening character/set {filePath}")
        Logger.DebugStart("MainFormManager.ImportCharacterRMMV()", False)
        Logger.Debug($"{NameOf(filePath)}={filePath}")

        'Preliminary preparations
        PreOpenAddCharacter()

        'UI controls preparations
        SelectedCharacterElementIndex = -1
        CharacterForm.SelectedElement = Nothing

        'Keeping current character: it is disposed only once the import replaced it
        Dim previousCharacter As RMXGEN_Character = CharacterHandler.CurrentCharacter

        'Import of character and/or set
        Dim warnings As List(Of String) = RMMVCharacterHandler.OpenCharacterRMMV(filePath)
        If DisposeIfReplaced(previousCharacter) Then
            CharacterModified = True
        End If

        'Unlocking form
        PostOpenAddCharacter(warnings)

        Logger.DebugEnd("MainFormManager.ImportCharacterRMMV()", False)

    End Sub

    ''' <summary>
    ''' Same sequence with RMMZCharacterHandler as the reader; its result is swapped for an empty
    ''' list before PostOpenAddCharacter reads its Count.
    ''' </summary>
    Public Sub ImportCharacterRMMZ(filePath As String)

        Logger.Info($"Opening character/set {filePath}")
        Logger.DebugStart("MainFormManager.ImportCharacterRMMZ()", False)
        Logger.Debug($"{NameOf(filePath)}={filePath}")

        'Preliminary preparations
        PreOpenAddCharacter()

        'UI controls preparations
        SelectedCharacterElementIndex = -1
        CharacterForm.SelectedElement = Nothing

        'Keeping current character: it is disposed only once the import replaced it
        Dim previousCharacter As RMXGEN_Character = CharacterHandler.CurrentCharacter

        'Import of character and/or set
        Dim warnings As List(Of String) = RMMZCharacterHandler.OpenCharacterRMMZ(filePath)
        If DisposeIfReplaced(previousCharacter) Then
            CharacterModified = True
        End If

        'Unlocking form
        ' The reader returns Nothing when the file's gender has no category.
        PostOpenAddCharacter(If(warnings, New List(Of String)))

        Logger.DebugEnd("MainFormManager.ImportCharacterRMMZ()", False)

    End Sub

    ''' <summary>
    ''' Opens the native format. On success the character counts as unmodified and its path moves to
    ''' the top of recent files; on failure the previous character stays, but PreOpenAddCharacter
    ''' has still cleared the history and the element selection is still reset.
    ''' </summary>
    Public Sub OpenCharacterRXGC3(filePath As String)

        Logger.Info($"Opening character/set {filePath}")
        Logger.DebugStart("MainFormManager.OpenCharacterRXGC3()", False)
        Logger.Debug($"{NameOf(filePath)}={filePath}")

        'Preliminary preparations
        PreOpenAddCharacter()

        'UI controls preparations
        SelectedCharacterElementIndex = -1
        CharacterForm.SelectedElement = Nothing

        'Keeping current character: it is disposed only once the file replaced it
        Dim previousCharacter As RMXGEN_Character = CharacterHandler.CurrentCharacter

        'OpenRXGC3 of character and/or set
        Dim warnings As List(Of String) = CharacterHandler.OpenCharacterRXGC3(filePath)
        ' A file that can't be read leaves the current character as it was.
        If DisposeIfReplaced(previousCharacter) Then
            CharacterModified = False

            'Add the load to the recent loads
            AddRecentFile(filePath)
        End If

        'Unlocking form
        PostOpenAddCharacter(warnings)

        Logger.DebugEnd("MainFormManager.OpenCharacterRXGC3()", False)

    End Sub

    ''' <summary>
    ''' Unlike the open methods, it neither keeps a previous character for disposal nor resets the
    ''' element selection. The character is marked modified and the path added to recent files
    ''' whatever the handler returns, and the undo history is cleared as for an open.
    ''' </summary>
    Public Sub AddCharacterRXGC3(filePath As String)

        Logger.Info($"Adding set {filePath}")
        Logger.DebugStart("MainFormManager.AddCharacterRXGC3()", False)
        Logger.Debug($"{NameOf(filePath)}={filePath}")

        'Preliminary preparations
        PreOpenAddCharacter()

        'Adding of set
        Dim warnings As List(Of String) = CharacterHandler.AddCharacterRXGC3(filePath)
        CharacterModified = True

        'Add the load to the recent loads
        AddRecentFile(filePath)

        'Unlocking form
        PostOpenAddCharacter(warnings)

        Logger.DebugEnd("MainFormManager.AddCharacterRXGC3()", False)

    End Sub

    ''' <summary>
    ''' Only shows ImportResourcePackageForm modally over the main form; nothing here refreshes the
    ''' panels afterwards.
    ''' </summary>
    Public Sub ImportRXGE(filePath As String)

        Logger.DebugStart("MainFormManager.ImportRXGE()", False)

        Dim rp As New ImportResourcePackageForm(filePath)
        rp.ShowDialog(owner:=MainForm)

        Logger.DebugEnd("MainFormManager.ImportRXGE()", False)

    End Sub

    Public Sub ImportDatabaseRXGD3(filePath As String)

        Logger.DebugStart("MainFormManager.ImportDatabaseRXGD3()", False)

        Dim loadedData As DatabaseHandler.RMXGEN_ImportedDatabaseData = DatabaseHandler.ImportDatabaseRXGD3(filePath)
        DatabaseHandler.RefreshDatabaseFromImported(loadedData)
        ' The character's elements are rebuilt on the imported templates, then the panels and the
        ' preview, so that they show the imported categories, parts, tags, templates and gradients.
        CharacterHandler.ReloadCharacter()
        ' Reinitialize sets every selection back to -1 and takes the first template key again.
        Reinitialize()

        If loadedData.warnings.Count > 0 Then
            ' Copied into a List and sorted in string order, so the dialog lists the warnings
            ' sorted whatever order the import produced them in.
            Dim warnings As List(Of String) = loadedData.warnings.ToList()
            warnings.Sort()
            Dim warningForm As New OpenWarning(warnings)
            warningForm.ShowDialog(owner:=MainForm)
        End If

        Logger.DebugEnd("MainFormManager.ImportDatabaseRXGD3()", False)

    End Sub

#End Region

#Region "Setup and Refresh"

    ''' <summary>
    ''' Fills the category, part, tag, template configuration and element lists in that order by
    ''' delegating to the child forms; it does not refresh the character, color or preview panels.
    ''' </summary>
    Public Sub SetupGUI()

        Logger.DebugStart("MainFormManager.SetupGUI()", False)

        SetupCategories()
        RefreshParts()
        SetupTags()
        SetupTemplateConfigurations()
        RefreshElements()

        Logger.DebugEnd("MainFormManager.SetupGUI()", False)

    End Sub

#End Region

#Region "Undo/Redo"

    ''' <summary>
    ''' Snapshots of whole characters: undo holds states to step back to, redo holds states that
    ''' were undone. Both are replaced by fresh stacks on each new, open, import and add of a
    ''' character.
    ''' </summary>
    Private undoStackCharacter As New Stack(Of RMXGEN_Character)
    Private redoStackCharacter As New Stack(Of RMXGEN_Character)

    ''' <summary>
    ''' Records a snapshot: a clone of the given character goes on the undo stack and the redo stack
    ''' is emptied, since a new edit branches away from the undone states. For Undo to step back,
    ''' callers must pass the state as it stood before their change.
    ''' </summary>
    Public Sub ExecuteAction(ByVal character As RMXGEN_Character)

        Logger.DebugStart("MainFormManager.ExecuteAction()", False)

        CharacterModified = True
        undoStackCharacter.Push(DirectCast(character.Clone(), RMXGEN_Character))
        redoStackCharacter.Clear()
        MainForm.SetUndoEnabled(True)
        MainForm.SetRedoEnabled(False)
        RefreshMainFormTitle()

        Logger.DebugEnd("MainFormManager.ExecuteAction()", False)

    End Sub

    ''' <summary>
    ''' Swaps the current character for the newest undo snapshot: a clone of the current one goes on
    ''' the redo stack first, then the popped snapshot is cloned and set as current, and the preview
    ''' is disposed and rebuilt on it. Example: undo [A, B] with current C leaves undo [A], redo [C]
    ''' and current a copy of B.
    ''' </summary>
    Public Sub Undo()

        Logger.DebugStart("MainFormManager.Undo()", False)

        If undoStackCharacter.Count > 0 Then
            CharacterModified = True
            redoStackCharacter.Push(DirectCast(CharacterHandler.CurrentCharacter().Clone(), RMXGEN_Character))
            Dim tempCharacter As RMXGEN_Character = DirectCast(undoStackCharacter.Pop().Clone(), RMXGEN_Character)
            CharacterHandler.SetCurrentCharacter(tempCharacter)
            characterPreview.Dispose()
            characterPreview = New RMXGEN_CharacterPreview(tempCharacter)
            RefreshMainFormTitle()
            ' keepSelection True keeps the selected element across the swap.
            RefreshCharacterPanel(keepSelection:=True)
            RefreshGradientMaskColorList()
            RefreshPreview()
        End If
        MainForm.SetRedoEnabled(True)
        ' Undo stays enabled only while snapshots remain.
        MainForm.SetUndoEnabled(undoStackCharacter.Count > 0)

        Logger.DebugEnd("MainFormManager.Undo()", False)

    End Sub

    ''' <summary>
    ''' Mirror of Undo: the current character is cloned onto the undo stack, the newest redo
    ''' snapshot is cloned and made current, and the preview is rebuilt. Example: redo [C] with
    ''' current B gives undo ending in B, an empty redo stack, current a copy of C and the Redo
    ''' button turned off.
    ''' </summary>
    Public Sub Redo()

        Logger.DebugStart("MainFormManager.Redo()", False)

        If redoStackCharacter.Count > 0 Then
            CharacterModified = True
            undoStackCharacter.Push(DirectCast(CharacterHandler.CurrentCharacter().Clone(), RMXGEN_Character))
            Dim tempCharacter As RMXGEN_Character = DirectCast(redoStackCharacter.Pop().Clone(), RMXGEN_Character)
            CharacterHandler.SetCurrentCharacter(tempCharacter)
            characterPreview.Dispose()
            characterPreview = New RMXGEN_CharacterPreview(tempCharacter)
            Logger.Debug(CharacterHandler.CurrentCharacter().ToString())
            RefreshMainFormTitle()
            RefreshCharacterPanel(keepSelection:=True)
            RefreshGradientMaskColorList()
            RefreshPreview()
        End If
        MainForm.SetUndoEnabled(True)
        MainForm.SetRedoEnabled(redoStackCharacter.Count > 0)

        Logger.DebugEnd("MainFormManager.Redo()", False)

    End Sub

#End Region

#Region "Refresh screens"

    ''' <summary>
    ''' Builds the window title from the current character: its file name when SavePath is set, New
    ''' character when it is empty, and the bare program name when there is no character. The suffix
    ''' after a space is an asterisk when CharacterModified, otherwise ChrW(0); a modified character
    ''' whose file name is hero gives a title ending in hero *.
    ''' </summary>
    Public Sub RefreshMainFormTitle()

        Logger.DebugStart("MainFormManager.RefreshMainFormTitle()", False)

        Dim character As RMXGEN_Character = CharacterHandler.CurrentCharacter()
        Dim modificationPrefix As Char = If(CharacterModified, "*"c, ChrW(0))

        If character IsNot Nothing Then

            ' In VB a Nothing string also equals "", so a character with no SavePath gets the New
            ' character title too.
            If character.SavePath <> "" Then

                MainForm.Text = $"RPG Maker Extended Generator - {Path.GetFileName(character.SavePath)} {modificationPrefix}"

            Else

                MainForm.Text = $"RPG Maker Extended Generator - New character {modificationPrefix}"

            End If

        Else

            MainForm.Text = "RPG Maker Extended Generator"

        End If

        Logger.DebugEnd("MainFormManager.RefreshMainFormTitle()", False)

    End Sub

    ''' <summary>
    ''' Stores the key used by the offset display; pass refreshOffsets False to set several values
    ''' and refresh once afterwards.
    ''' </summary>
    Public Sub SetSelectedTemplateKey(key As String, Optional refreshOffsets As Boolean = True)

        Logger.DebugStart($"MainFormManager.SetSelectedTemplateKey({key})", False)

        SelectedTemplateKey = key
        If refreshOffsets Then
            RefreshOffsetDisplay()
        End If

        Logger.DebugEnd($"MainFormManager.SetSelectedTemplateKey({key})", False)

    End Sub

    ''' <summary>
    ''' Replaces SelectedTile with a new RMXGEN_XY; as with SetSelectedTemplateKey, refreshOffsets
    ''' False leaves RefreshOffsetDisplay to the caller.
    ''' </summary>
    Public Sub SetSelectedTile(x As Integer, y As Integer, Optional refreshOffsets As Boolean = True)

        Logger.DebugStart($"MainFormManager.SetSelectedTile(x={x},y={y})", False)

        SelectedTile = New RMXGEN_XY(x, y)
        If refreshOffsets Then
            RefreshOffsetDisplay()
        End If

        Logger.DebugEnd($"MainFormManager.SetSelectedTile(x={x},y={y})", False)

    End Sub

    Public Sub SetupCategories()

        Logger.DebugStart("MainFormManager.SetupCategories()", False)

        CategoryPartFilterForm.SetupCategories()

        Logger.DebugEnd("MainFormManager.SetupCategories()", False)

    End Sub

    Public Sub SetupGradients()

        Logger.DebugStart("MainFormManager.SetupGradients()", False)

        ColorForm.RefreshPanel()

        Logger.DebugEnd("MainFormManager.SetupGradients()", False)

    End Sub

    Public Sub RefreshParts()

        Logger.DebugStart("MainFormManager.RefreshParts()", False)

        CategoryPartFilterForm.RefreshParts()

        Logger.DebugEnd("MainFormManager.RefreshParts()", False)

    End Sub

    ''' <summary>
    ''' Rebuilds the tag list, then calls TagsCheckedListBox_PostCheck so the step that follows a
    ''' tag check also runs after the rebuild.
    ''' </summary>
    Public Sub SetupTags()

        Logger.DebugStart("MainFormManager.SetupTags()", False)

        CategoryPartFilterForm.SetupTags()
        CategoryPartFilterForm.TagsCheckedListBox_PostCheck()

        Logger.DebugEnd("MainFormManager.SetupTags()", False)

    End Sub

    Public Sub RefreshElements()

        Logger.DebugStart("MainFormManager.RefreshElements()", False)

        ElementsForm.RefreshElements()

        Logger.DebugEnd("MainFormManager.RefreshElements()", False)

    End Sub

    ''' <summary>
    ''' keepSelection is passed through: the open paths pass False, Undo and Redo pass True.
    ''' </summary>
    Public Sub RefreshCharacterPanel(Optional keepSelection As Boolean = False)

        Logger.DebugStart($"MainFormManager.RefreshCharacterPanel(keepSelection={keepSelection})", False)

        CharacterForm.RefreshCharacter(keepSelection)

        Logger.DebugEnd($"MainFormManager.RefreshCharacterPanel(keepSelection={keepSelection})", False)

    End Sub

    Public Sub RefreshColorPanel()

        Logger.DebugStart("MainFormManager.RefreshColorPanel()", False)

        ColorForm.RefreshPanel()

        Logger.DebugEnd("MainFormManager.RefreshColorPanel()", False)

    End Sub

    Public Sub RefreshMaskColorList()

        Logger.DebugStart("MainFormManager.RefreshMaskColorList()", False)

        ColorForm.RefreshMaskColorList()

        Logger.DebugEnd("MainFormManager.RefreshMaskColorList()", False)

    End Sub

    Public Sub DeselectColorList()

        Logger.DebugStart("MainFormManager.DeselectColorList()", False)

        ColorForm.DeselectColorList()

        Logger.DebugEnd("MainFormManager.DeselectColorList()", False)

    End Sub

    ''' <summary>
    ''' Does nothing when no character element is selected; otherwise the category and part form is
    ''' asked to select the category and part matching that element.
    ''' </summary>
    Public Sub SelectElementRelatedCategoryPart()

        Logger.DebugStart("MainFormManager.SelectElementRelatedCategoryPart()", False)

        If CharacterForm.SelectedElement IsNot Nothing Then
            CategoryPartFilterForm.SelectElementRelatedCategoryPart(CharacterForm.SelectedElement)
        End If

        Logger.DebugEnd("MainFormManager.SelectElementRelatedCategoryPart()", False)

    End Sub

    Public Sub SelectLastCharacterElement()

        Logger.DebugStart("MainFormManager.SelectLastCharacterElement()", False)

        CharacterForm.SelectLastElement()

        Logger.DebugEnd("MainFormManager.SelectLastCharacterElement()", False)

    End Sub

    Public Sub SelectCharacterElement(index As Integer)

        Logger.DebugStart($"MainFormManager.SelectCharacterElement({index})", False)

        CharacterForm.SelectCharacterElement(index)

        Logger.DebugEnd($"MainFormManager.SelectCharacterElement({index})", False)

    End Sub

    Public Sub RefreshOffsetDisplay()

        Logger.DebugStart("MainFormManager.RefreshOffsetDisplay()", False)

        CharacterForm.RefreshOffsetDisplay()

        Logger.DebugEnd("MainFormManager.RefreshOffsetDisplay()", False)

    End Sub

    ''' <summary>
    ''' Passes the TileEdition flag on to the character form, which decides the rotate button's
    ''' visibility from it.
    ''' </summary>
    Public Sub UpdateRotateButtonVisibility()

        Logger.DebugStart("MainFormManager.UpdateRotateButtonVisibility()", False)

        CharacterForm.UpdateRotateButtonVisibility(TileEdition)

        Logger.DebugEnd("MainFormManager.UpdateRotateButtonVisibility()", False)

    End Sub

#End Region

#Region "Gets"

    ''' <summary>
    ''' Reads the selection from the category and part form at each call, not from
    ''' SelectedCategoryIndex.
    ''' </summary>
    Public Function SelectedCategory() As RMXGEN_Category

        Logger.DebugStart("MainFormManager.SelectedCategory()", False)

        Dim cat As RMXGEN_Category = CategoryPartFilterForm.SelectedCategory

        Logger.DebugEnd("MainFormManager.SelectedCategory()", False)

        Return CategoryPartFilterForm.SelectedCategory
    End Function

    Public Function SelectedPart() As String

        Logger.DebugStart("MainFormManager.SelectedPart()", False)

        Logger.DebugEnd("MainFormManager.SelectedPart()", False)

        Return CategoryPartFilterForm.SelectedPart
    End Function

    Public Function SelectedResource() As RMXGEN_OrganizedResource

        Logger.DebugStart("MainFormManager.SelectedResource()", False)

        Dim res As RMXGEN_OrganizedResource = ElementsForm.SelectedResource

        Logger.DebugEnd("MainFormManager.SelectedResource()", False)

        Return res

    End Function

    ''' <summary>
    ''' SelectedTemplateConfigurationIndex must be a valid index into the preview form's key list;
    ''' it is -1 after Initialize and Reinitialize until set.
    ''' </summary>
    Public Function SelectedConfigurationKey() As String

        Logger.DebugStart("MainFormManager.SelectedConfigurationKey()", False)

        Dim key As String = PreviewForm.templateConfigurationKeyList(SelectedTemplateConfigurationIndex)

        Logger.DebugEnd("MainFormManager.SelectedConfigurationKey()", False)

        Return key

    End Function

    Public Function SelectedCharacterElement() As RMXGEN_CharacterElement

        Logger.DebugStart("MainFormManager.SelectedCharacterElement()", False)

        Dim element As RMXGEN_CharacterElement = CharacterForm.SelectedElement

        Logger.DebugEnd("MainFormManager.SelectedCharacterElement()", False)

        Return element

    End Function

#End Region

#Region "Tools related"

    ''' <summary>
    ''' Calls the same ColorForm method as RefreshMaskColorList; Undo and Redo use this name.
    ''' </summary>
    Public Sub RefreshGradientMaskColorList()

        Logger.DebugStart("MainFormManager.RefreshGradientMaskColorList()", False)

        ColorForm.RefreshMaskColorList()

        Logger.DebugEnd("MainFormManager.RefreshGradientMaskColorList()", False)

    End Sub

    Public Sub SetupTemplateConfigurations()

        Logger.DebugStart("MainFormManager.SetupTemplateConfigurations()", False)

        PreviewForm.SetupTemplateConfigurations()

        Logger.DebugEnd("MainFormManager.SetupTemplateConfigurations()", False)

    End Sub

    Public Sub RefreshPreview()

        Logger.DebugStart("MainFormManager.RefreshPreview()", False)

        PreviewForm.RefreshPreview(False)

        Logger.DebugEnd("MainFormManager.RefreshPreview()", False)

    End Sub

#End Region

#Region "Recent Files Menu"

    ''' <summary>
    ''' Copies the persisted StringCollection into a new RecentFiles list, or starts empty when the
    ''' setting is Nothing, then rebuilds the menu.
    ''' </summary>
    Private Sub LoadRecentFiles()

        Logger.DebugStart("MainFormManager.LoadRecentFiles()", False)

        If My.Settings.RecentFiles IsNot Nothing Then
            RecentFiles = My.Settings.RecentFiles.Cast(Of String).ToList()
        Else
            RecentFiles = New List(Of String)
        End If

        UpdateRecentFilesMenu()

        Logger.DebugEnd("MainFormManager.LoadRecentFiles()", False)

    End Sub

    ''' <summary>
    ''' Creates the collection when the setting is still Nothing, replaces its contents with
    ''' RecentFiles in the same order and writes the user settings through My.Settings.Save.
    ''' </summary>
    Public Sub SaveRecentFiles()

        Logger.DebugStart("MainFormManager.SaveRecentFiles()", False)

        If My.Settings.RecentFiles Is Nothing Then
            My.Settings.RecentFiles = New Specialized.StringCollection()
        End If
        My.Settings.RecentFiles.Clear()
        My.Settings.RecentFiles.AddRange(RecentFiles.ToArray())
        My.Settings.Save()
        Logger.DebugEnd("MainFormManager.SaveRecentFiles()", False)

    End Sub

    ''' <summary>
    ''' Moves or inserts the path at index 0 and trims to maxRecentFiles. Example: with ten entries
    ''' and the path already at index 4, it is removed and reinserted at 0, leaving ten; with ten
    ''' entries and a new path, the list grows to eleven and Take(10) drops the last, oldest one.
    ''' Matching uses exact string equality, so paths differing only in case count as separate
    ''' entries.
    ''' </summary>
    Public Sub AddRecentFile(filePath As String)

        Logger.DebugStart("MainFormManager.AddRecentFile()", False)

        If RecentFiles.Contains(filePath) Then
            RecentFiles.Remove(filePath)
        End If
        RecentFiles.Insert(0, filePath)
        If RecentFiles.Count > maxRecentFiles Then
            RecentFiles = RecentFiles.Take(maxRecentFiles).ToList()
        End If
        ' Saved at once, since Reinitialize reloads the list from My.Settings.
        SaveRecentFiles()
        UpdateRecentFilesMenu()
        Logger.DebugEnd("MainFormManager.AddRecentFile()", False)

    End Sub

    ''' <summary>
    ''' Any exception from the main form's menu rebuild is logged and swallowed, so loading or
    ''' adding a recent file does not fail because of the menu.
    ''' </summary>
    Private Sub UpdateRecentFilesMenu()

        Logger.DebugStart("MainFormManager.UpdateRecentFilesMenu()", False)
        Try
            MainForm.UpdateRecentFilesMenu()
        Catch ex As Exception
            Logger.Err(ex.Message)
        End Try
        Logger.DebugEnd("MainFormManager.UpdateRecentFilesMenu()", False)

    End Sub

#End Region

End Module
