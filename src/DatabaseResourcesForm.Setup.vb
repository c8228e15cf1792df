' Holds the setup half of a resource-editing form. On each load it clones the program database's
' resources, resets its change and closing flags, fills the category, filter, part and resource
' lists, and updates warnings. On close it asks for confirmation before discarding changes. Edits
' are recorded per resource key in editedResources, with file edits nested inside their resource's
' entry, so AddEditedFileResourceIfRequired creates the parent entry first. Folder, icon and
' picture paths all start from the database's resource directory.
Partial Public Class DatabaseResourcesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keyed by the resource's original key, and an entry is added only when that resource is first
    ''' edited.
    ''' </summary>
    Private editedResources As New Dictionary(Of String, ResourceEdit)
    Private hasAnythingChanged As Boolean = False
    ''' <summary>
    ''' Public so other code can mark a close as intended, which skips the discard prompt in
    ''' FormClosing.
    ''' </summary>
    Public closingOk As Boolean = False
    Private warnings As New List(Of RMXGEN_Warning)
    Private categoryKeyList As New List(Of String)
    Private partKeyList As New List(Of String)
    Private completeResourceKeyList As New List(Of String)
    Private filteredResourceKeyList As New List(Of String)
    Private newResourceKeyList As New List(Of String)
    Private fileKeyList As New List(Of String)
    Private fileEditComboBoxKeyList As New List(Of String)

    ''' <summary>
    ''' Minimum widths, one per column: six for the resource list and seven for the file list.
    ''' </summary>
    Private minimumResourceColumnSizes As New List(Of Integer) From {35, 70, 35, 35, 55, 45}
    Private minimumFilesColumnSizes As New List(Of Integer) From {35, 60, 40, 40, 20, 75, 45}

    Public Sub New(Optional ByVal forceSelectKey As String = Nothing)
        InitializeComponent()
        ' The constructor only stores this key; nothing here applies it.
        forcedKey = forceSelectKey
    End Sub

    Private Sub DatabaseResourcesForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Logger.DebugStartHandler("DatabaseResourcesForm.DatabaseResourcesForm_Load()", False)
        Me.DoubleBuffered = True
        ColorScheme.ApplyFormColorScheme(Me, Program.chosenColorScheme)
        ' These are reset on every load, so reopening the form starts with no pending changes and
        ' a resource key list that must be rebuilt.
        hasAnythingChanged = False
        closingOk = False
        completeResourceKeyListNeedsRefresh = True
        InitiateClones()
        SetupUI()
        UpdateWarnings()
        Logger.DebugEndHandler("DatabaseResourcesForm.DatabaseResourcesForm_Load()", False)
    End Sub

    Private Sub DatabaseResourcesForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Logger.DebugStartHandler(String.Format("DatabaseResourcesForm_FormClosing.DatabaseResourcesForm_FormClosing(closingOk={0},hasAnythingChanged={1})", closingOk, hasAnythingChanged), True)
        ' The prompt appears only when the close was not marked as intended and something changed,
        ' and answering No keeps the form open.
        If Not closingOk AndAlso hasAnythingChanged Then
            If MessageBox.Show("Are you sure you want to cancel any change you've made?", "Cancel all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                e.Cancel = True
            End If
        End If
        Logger.DebugEndHandler(String.Format("DatabaseResourcesForm_FormClosing.DatabaseResourcesForm_FormClosing(closingOk={0},hasAnythingChanged={1})", closingOk, hasAnythingChanged), True)
        ' Cleared after every closing attempt, so a later close must be marked again before it
        ' skips the prompt.
        closingOk = False
    End Sub

    Private Sub InitiateClones()
        Logger.DebugStart("DatabaseResourcesForm.InitiateClones()", False)

        ' A fresh clone is taken on each load, and editedResources is emptied with it so recorded
        ' edits always refer to this copy.
        myResources = Program.database.CloneResources

        editedResources = New Dictionary(Of String, ResourceEdit)

        Logger.DebugEnd("DatabaseResourcesForm.InitiateClones()", False)
    End Sub

    ''' <summary>
    ''' Calling this twice for the same key does nothing more. A new entry has NewKey equal to
    ''' OriginalKey and no icon change, so a rename shows up as the two keys differing.
    ''' </summary>
    Private Sub AddEditedResourceIfRequired(ByVal resourceKey As String)
        If Not editedResources.ContainsKey(resourceKey) Then
            Dim newResourceEdit As New ResourceEdit
            newResourceEdit.IconChanged = False
            newResourceEdit.NewIcon = Nothing
            newResourceEdit.EditedFiles = New Dictionary(Of String, FileEdit)
            newResourceEdit.OriginalKey = resourceKey
            newResourceEdit.NewKey = resourceKey
            editedResources.Add(resourceKey, newResourceEdit)
        End If
    End Sub

    Private Sub AddEditedFileResourceIfRequired(ByVal resourceKey As String, ByVal fileKey As String)
        AddEditedResourceIfRequired(resourceKey)
        If Not editedResources(resourceKey).EditedFiles.ContainsKey(fileKey) Then
            Dim newFileEdit As New FileEdit
            newFileEdit.OriginalKey = fileKey
            newFileEdit.NewKey = fileKey
            ' The current picture is read from disk when the entry is created, so later edits
            ' start from the existing image.
            newFileEdit.NewPicture = LoadFilePictureFromFile(resourceKey, fileKey)
            editedResources(resourceKey).EditedFiles.Add(fileKey, newFileEdit)
        End If
    End Sub

    Private Function GetEditedResourcePath(ByVal resourceKey As String) As String
        Return System.IO.Path.Combine(Program.database.ResourceDirectory, resourceKey)
    End Function

    Private Function GetEditedResourceIconPath(ByVal resourceKey As String) As String
        If editedResources.ContainsKey(resourceKey) Then
            Return System.IO.Path.Combine(GetEditedResourcePath(resourceKey), editedResources(resourceKey).IconFileName)
        Else
            ' An empty string is returned for a resource with no edit entry, so callers should
            ' check it before treating it as a path.
            Return ""
        End If
    End Function

    Private Function GetEditedResourceFilePath(ByVal resourceKey As String, ByVal fileKey As String) As String
        ' For example, resource "r1" and file "f2" give ResourceDirectory\r1\f2.png.
        Return System.IO.Path.Combine(GetEditedResourcePath(resourceKey), String.Format("{0}.png", fileKey))
    End Function

    Private Sub SetupUI()
        Logger.DebugStart("DatabaseResourcesForm.SetupUI()", False)

        RefreshCategoryList()
        RefreshFilterList()
        RefreshPartList()
        RefreshResourceList()

        Logger.DebugEnd("DatabaseResourcesForm.SetupUI()", False)
    End Sub

End Class
