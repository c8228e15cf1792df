' Queues file and folder changes (create, overwrite, rename, delete) and applies them to disk once
' the form is shown, with a progress bar and a status label. Callers fill the queues through the
' AddOperation methods before showing the form. The Shown handler then runs StartOperations, which
' drains the lists in a fixed order and closes the form. ProcessOperation sends each
' RMXGEN_Operation to a handler chosen by its type and element. Each handler checks the disk
' first, makes the change, and logs a warning instead of throwing when a check or the IO call
' fails.
Imports System.IO

Public Class DatabaseResourcesApplyForm

	''' <summary>
	''' Holds both file and folder deletes. StartOperations runs them before anything else, so names
	''' they free are available to later renames and creates.
	''' </summary>
	Private deleteOperations As New List(Of RMXGEN_Operation)
	''' <summary>
	''' Filled in step with fileRenameEndOperations by AddOperationFileRename, so the entry at each
	''' index has a matching entry at the same index in the end list.
	''' </summary>
	Private fileRenameStartOperations As New List(Of RMXGEN_Operation)
	Private fileRenameEndOperations As New List(Of RMXGEN_Operation)
	Private folderRenameStartOperations As New List(Of RMXGEN_Operation)
	Private folderRenameEndOperations As New List(Of RMXGEN_Operation)
	''' <summary>
	''' Mixes file and folder creates in the order they were added. A file create only succeeds if
	''' its folder already exists, so a folder create for the same batch has to be queued before the
	''' files that go into it.
	''' </summary>
	Private createOperations As New List(Of RMXGEN_Operation)
	Private overwriteOperations As New List(Of RMXGEN_Operation)
	''' <summary>
	''' Counter shared by file and folder renames. It gives every queued rename its own temporary
	''' suffix, so no two temporary names within one form collide.
	''' </summary>
	Private tmpCount As Integer = 0

	Sub New()
		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		deleteOperations = New List(Of RMXGEN_Operation)
		fileRenameStartOperations = New List(Of RMXGEN_Operation)
		fileRenameEndOperations = New List(Of RMXGEN_Operation)
		folderRenameStartOperations = New List(Of RMXGEN_Operation)
		folderRenameEndOperations = New List(Of RMXGEN_Operation)
		createOperations = New List(Of RMXGEN_Operation)
		overwriteOperations = New List(Of RMXGEN_Operation)
		tmpCount = 0
	End Sub

	''' <summary>
	''' Only a reference to the bitmap is stored, and it is saved when the form runs, so the caller
	''' must keep it usable until then. This path never replaces an existing file; use
	''' AddOperationFileOverwrite for that.
	''' </summary>
	Public Sub AddOperationFileCreate(ByVal destinationPath As String, bmp As Bitmap)
		Me.createOperations.Add(New RMXGEN_Operation() With {
			.DestinationPath = destinationPath,
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.File,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Create,
			.Bitmap = bmp
		})
	End Sub

	''' <summary>
	''' Splits one rename into two moves through a temporary name. For example, as the third rename
	''' queued, ("a.png", "b.png") sets tmpCount to 3. The start phase moves a.png to b.png_tmp3 and
	''' the end phase moves b.png_tmp3 to b.png. Because every start move finishes before any end
	''' move, a swap such as a-&gt;b plus b-&gt;a works.
	''' </summary>
	Public Sub AddOperationFileRename(ByVal sourcePath As String, ByVal destinationPath As String)
		tmpCount += 1
		fileRenameStartOperations.Add(New RMXGEN_Operation() With {
			.SourcePath = sourcePath,
			.DestinationPath = String.Format("{0}_tmp{1}", destinationPath, tmpCount),
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.File,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Rename
		})
		fileRenameEndOperations.Add(New RMXGEN_Operation() With {
			.SourcePath = String.Format("{0}_tmp{1}", destinationPath, tmpCount),
			.DestinationPath = destinationPath,
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.File,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Rename
		})
	End Sub

	Public Sub AddOperationFileDelete(ByVal sourcePath As String)
		Me.deleteOperations.Add(New RMXGEN_Operation() With {
			.SourcePath = sourcePath,
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.File,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Delete
		})
	End Sub

	Public Sub AddOperationFolderCreate(ByVal destinationPath As String)
		Me.createOperations.Add(New RMXGEN_Operation() With {
			.DestinationPath = destinationPath,
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.Folder,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Create
		})
	End Sub

	''' <summary>
	''' Same two-phase scheme as AddOperationFileRename. It uses the same counter, so a file rename
	''' and a folder rename never get the same suffix.
	''' </summary>
	Public Sub AddOperationFolderRename(ByVal sourcePath As String, ByVal destinationPath As String)
		tmpCount += 1
		folderRenameStartOperations.Add(New RMXGEN_Operation() With {
			.SourcePath = sourcePath,
			.DestinationPath = String.Format("{0}_tmp{1}", destinationPath, tmpCount),
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.Folder,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Rename
		})
		folderRenameEndOperations.Add(New RMXGEN_Operation() With {
			.SourcePath = String.Format("{0}_tmp{1}", destinationPath, tmpCount),
			.DestinationPath = destinationPath,
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.Folder,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Rename
		})
	End Sub

	Public Sub AddOperationFolderDelete(ByVal sourcePath As String)
		Me.deleteOperations.Add(New RMXGEN_Operation() With {
			.SourcePath = sourcePath,
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.Folder,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Delete
		})
	End Sub

	''' <summary>
	''' Unlike a create, this replaces a file that already exists at the destination.
	''' </summary>
	Public Sub AddOperationFileOverwrite(ByVal destinationPath As String, bmp As Bitmap)
		overwriteOperations.Add(New RMXGEN_Operation() With {
			.DestinationPath = destinationPath,
			.Element = RMXGEN_Operation.RMXGEN_OperationElement.File,
			.Operation = RMXGEN_Operation.RMXGEN_OperationType.Overwrite,
			.Bitmap = bmp
		})
	End Sub

	''' <summary>
	''' Each rename counts twice, once per phase. The total matches the number of ProcessOperation
	''' calls that StartOperations makes, so it can serve as the progress bar maximum.
	''' </summary>
	Public Function OperationsCount() As Integer
		Return createOperations.Count + deleteOperations.Count + fileRenameStartOperations.Count + fileRenameEndOperations.Count + folderRenameStartOperations.Count + folderRenameEndOperations.Count + overwriteOperations.Count
	End Function

	''' <summary>
	''' The order matters. Deletes go first to free names. All file start moves finish before any
	''' end move. File renames run before folder renames, so file paths still refer to the old
	''' folder names. Creates run after renames, so a new file can land in a freshly renamed folder.
	''' Overwrites run last.
	''' </summary>
	Private Sub StartOperations()
		' ProcessOperation adds exactly 1 per operation, so the bar ends exactly at Maximum.
		Me.OperationsProgressBar.Maximum = OperationsCount()
		Me.OperationsProgressBar.Value = 0
		For Each op As RMXGEN_Operation In deleteOperations
			ProcessOperation(op)
		Next
		For Each op As RMXGEN_Operation In fileRenameStartOperations
			ProcessOperation(op)
		Next
		For Each op As RMXGEN_Operation In fileRenameEndOperations
			ProcessOperation(op)
		Next
		For Each op As RMXGEN_Operation In folderRenameStartOperations
			ProcessOperation(op)
		Next
		For Each op As RMXGEN_Operation In folderRenameEndOperations
			ProcessOperation(op)
		Next
		For Each op As RMXGEN_Operation In createOperations
			ProcessOperation(op)
		Next
		For Each op As RMXGEN_Operation In overwriteOperations
			ProcessOperation(op)
		Next
		' Closes the form by itself. Failures are only written to the log and are not reported
		' back to the caller.
		Me.Close()
	End Sub

	Private Sub ProcessOperation(ByVal operation As RMXGEN_Operation)
		' All work runs on the UI thread inside the Shown handler. DoEvents lets the progress bar
		' and label repaint between operations.
		Me.OperationsProgressBar.Value += 1
		Application.DoEvents()

		' The progress value is advanced before dispatch, so skipped or failed operations still
		' count toward completion.
		Select Case operation.Operation
			Case RMXGEN_Operation.RMXGEN_OperationType.Create
				If (operation.Element = RMXGEN_Operation.RMXGEN_OperationElement.File) Then
					ProcessFileCreateOperation(operation)
				ElseIf (operation.Element = RMXGEN_Operation.RMXGEN_OperationElement.Folder) Then
					ProcessFolderCreateOperation(operation)
				Else
					Logger.Warn(String.Format("Unexpected element {0} for operation {1}. Skipped.", operation.Element, operation.Operation))
					Logger.Debug(operation.ToString())
				End If
			Case RMXGEN_Operation.RMXGEN_OperationType.Overwrite
				If (operation.Element = RMXGEN_Operation.RMXGEN_OperationElement.File) Then
					ProcessFileOverwriteOperation(operation)
				Else
					' Folder overwrites have no handler, so they are logged and skipped.
					Logger.Warn(String.Format("Unexpected element {0} for operation {1}. Skipped.", operation.Element, operation.Operation))
					Logger.Debug(operation.ToString())
				End If
			Case RMXGEN_Operation.RMXGEN_OperationType.Rename
				If (operation.Element = RMXGEN_Operation.RMXGEN_OperationElement.File) Then
					ProcessFileRenameOperation(operation)
				ElseIf (operation.Element = RMXGEN_Operation.RMXGEN_OperationElement.Folder) Then
					ProcessFolderRenameOperation(operation)
				Else
					Logger.Warn(String.Format("Unexpected element {0} for operation {1}. Skipped.", operation.Element, operation.Operation))
					Logger.Debug(operation.ToString())
				End If
			Case RMXGEN_Operation.RMXGEN_OperationType.Delete
				If (operation.Element = RMXGEN_Operation.RMXGEN_OperationElement.File) Then
					ProcessFileDeleteOperation(operation)
				ElseIf (operation.Element = RMXGEN_Operation.RMXGEN_OperationElement.Folder) Then
					ProcessFolderDeleteOperation(operation)
				Else
					Logger.Warn(String.Format("Unexpected element {0} for operation {1}. Skipped.", operation.Element, operation.Operation))
					Logger.Debug(operation.ToString())
				End If
		End Select
	End Sub

	Private Sub ProcessFileCreateOperation(ByVal operation As RMXGEN_Operation)
		Logger.DebugStart(String.Format("DatabaseResourcesApplyForm.ProcessFileCreateOperation(file={0})", operation.DestinationPath), False)
		Me.OperationsLabel.Text = String.Format("Saving file {0}...", operation.DestinationPath)
		' The folder must already exist; this handler never creates one.
		Dim folder As String = System.IO.Path.GetDirectoryName(operation.DestinationPath)
		If (System.IO.Directory.Exists(folder)) Then
			' An existing file at the destination blocks the create and is left unchanged.
			If (Not System.IO.File.Exists(operation.DestinationPath)) Then
				If (Not operation.Bitmap Is Nothing) Then
					Try
						' Always written as PNG, whatever extension DestinationPath has.
						operation.Bitmap.Save(operation.DestinationPath, System.Drawing.Imaging.ImageFormat.Png)
					Catch ex As Exception
						' Any save error is logged, and processing moves on to the next operation.
						Logger.Warn(String.Format("Cannot create file {0} : {1}", operation.DestinationPath, ex.Message))
					End Try
				Else
					Logger.Warn(String.Format("Cannot create file {0}, as the picture is empty.", operation.DestinationPath))
				End If
			Else
				Logger.Warn(String.Format("Cannot create file {0}, as a file with the new name already exists.", operation.DestinationPath))
			End If
		Else
			Logger.Warn(String.Format("Cannot create file {0}, as the destination folder doesn't exist.", operation.DestinationPath))
		End If
		Logger.DebugEnd(String.Format("DatabaseResourcesApplyForm.ProcessFileCreateOperation(file={0})", operation.DestinationPath), False)
	End Sub

	Private Sub ProcessFileOverwriteOperation(ByVal operation As RMXGEN_Operation)
		Logger.DebugStart(String.Format("DatabaseResourcesApplyForm.ProcessFileOverwriteOperation(file={0})", operation.DestinationPath), False)
		Me.OperationsLabel.Text = String.Format("Saving file {0}...", operation.DestinationPath)
		Dim folder As String = System.IO.Path.GetDirectoryName(operation.DestinationPath)
		If (System.IO.Directory.Exists(folder)) Then
			If (Not operation.Bitmap Is Nothing) Then
				Try
					' The old file is removed before saving. If the save then fails, the
					' destination is left without a file and only a warning is logged.
					If (System.IO.File.Exists(operation.DestinationPath)) Then
						System.IO.File.Delete(operation.DestinationPath)
					End If
					operation.Bitmap.Save(operation.DestinationPath, System.Drawing.Imaging.ImageFormat.Png)
				Catch ex As Exception
					Logger.Warn(String.Format("Cannot create file {0} : {1}", operation.DestinationPath, ex.Message))
				End Try
			Else
				Logger.Warn(String.Format("Cannot create file {0}, as the picture is empty.", operation.DestinationPath))
			End If
		Else
			Logger.Warn(String.Format("Cannot create file {0}, as the destination folder doesn't exist.", operation.DestinationPath))
		End If
		Logger.DebugEnd(String.Format("DatabaseResourcesApplyForm.ProcessFileOverwriteOperation(file={0})", operation.DestinationPath), False)
	End Sub

	Private Sub ProcessFileRenameOperation(ByVal operation As RMXGEN_Operation)
		Logger.DebugStart(String.Format("DatabaseResourcesApplyForm.ProcessFileRenameOperation(source={0}, destination={1})", operation.SourcePath, operation.DestinationPath), False)
		Me.OperationsLabel.Text = String.Format("Renaming file {0} to  {1}...", operation.SourcePath, operation.DestinationPath)
		' The destination is checked before the source. In the start phase the destination is the
		' temporary name, and in the end phase it is the final name. If a start move fails, the
		' matching end move later finds no source and logs that the file doesn't exist.
		If (Not System.IO.File.Exists(operation.DestinationPath)) Then
			If (System.IO.File.Exists(operation.SourcePath)) Then
				Try
					' File.Move fails if the target folder is missing. That error is caught and
					' logged like any other.
					System.IO.File.Move(operation.SourcePath, operation.DestinationPath)
				Catch ex As Exception
					Logger.Warn(String.Format("Cannot rename file {0} to {1} : {2}", operation.SourcePath, operation.DestinationPath, ex.Message))
				End Try
			Else
				Logger.Warn(String.Format("Cannot rename file {0}, as it doesn't exist.", operation.SourcePath))
			End If
		Else
			Logger.Warn(String.Format("Cannot rename file {0} to {1}, as a file with the new name already exists.", operation.SourcePath, operation.DestinationPath))
		End If
		Logger.DebugEnd(String.Format("DatabaseResourcesApplyForm.ProcessFileRenameOperation(source={0}, destination={1})", operation.SourcePath, operation.DestinationPath), False)
	End Sub

	Private Sub ProcessFileDeleteOperation(ByVal operation As RMXGEN_Operation)
		Logger.DebugStart(String.Format("DatabaseResourcesApplyForm.ProcessFileDeleteOperation(file={0})", operation.SourcePath), False)
		Me.OperationsLabel.Text = String.Format("Deleting file {0}...", operation.SourcePath)
		' A missing file only produces a warning, so a delete queued for a file already gone does
		' not stop the batch.
		If (System.IO.File.Exists(operation.SourcePath)) Then
			Try
				System.IO.File.Delete(operation.SourcePath)
			Catch ex As Exception
				Logger.Warn(String.Format("Cannot delete file {0} : {1}", operation.SourcePath, ex.Message))
			End Try
		Else
			Logger.Warn(String.Format("Cannot delete file {0}, as it doesn't exist.", operation.SourcePath))
		End If
		Logger.DebugEnd(String.Format("DatabaseResourcesApplyForm.ProcessFileDeleteOperation(file={0})", operation.SourcePath), False)
	End Sub

	Private Sub ProcessFolderCreateOperation(ByVal operation As RMXGEN_Operation)
		Logger.DebugStart(String.Format("DatabaseResourcesApplyForm.ProcessFolderCreateOperation(source={0})", operation.DestinationPath), False)
		Me.OperationsLabel.Text = String.Format("Creating folder {0}...", operation.DestinationPath)
		' An existing folder counts as a warning rather than success, though no change is needed.
		If (Not System.IO.Directory.Exists(operation.DestinationPath)) Then
			Try
				' CreateDirectory also creates any missing parent folders.
				System.IO.Directory.CreateDirectory(operation.DestinationPath)
			Catch ex As Exception
				Logger.Warn(String.Format("Cannot create folder {0} : {1}", operation.DestinationPath, ex.Message))
			End Try
		Else
			Logger.Warn(String.Format("Cannot create folder {0}, as a folder with the new name already exists.", operation.DestinationPath))
		End If
		Logger.DebugEnd(String.Format("DatabaseResourcesApplyForm.ProcessFolderCreateOperation(source={0})", operation.DestinationPath), False)
	End Sub

	Private Sub ProcessFolderRenameOperation(ByVal operation As RMXGEN_Operation)
		Logger.DebugStart(String.Format("DatabaseResourcesApplyForm.ProcessFolderRenameOperation(source={0}, destination={1})", operation.SourcePath, operation.DestinationPath), False)
		Me.OperationsLabel.Text = String.Format("Renaming folder {0} to {1}...", operation.SourcePath, operation.DestinationPath)
		' Same guards as the file rename, applied to both phases of a folder rename.
		If (Not System.IO.Directory.Exists(operation.DestinationPath)) Then
			If (System.IO.Directory.Exists(operation.SourcePath)) Then
				Try
					System.IO.Directory.Move(operation.SourcePath, operation.DestinationPath)
				Catch ex As Exception
					Logger.Warn(String.Format("Cannot rename folder {0} to {1} : {2}", operation.SourcePath, operation.DestinationPath, ex.Message))
				End Try
			Else
				Logger.Warn(String.Format("Cannot rename folder {0}, as it doesn't exist.", operation.SourcePath))
			End If
		Else
			Logger.Warn(String.Format("Cannot rename folder {0} to {1}, as a folder with the new name already exists.", operation.SourcePath, operation.DestinationPath))
		End If
		Logger.DebugEnd(String.Format("DatabaseResourcesApplyForm.ProcessFolderRenameOperation(source={0}, destination={1})", operation.SourcePath, operation.DestinationPath), False)
	End Sub

	Private Sub ProcessFolderDeleteOperation(ByVal operation As RMXGEN_Operation)
		Logger.DebugStart(String.Format("DatabaseResourcesApplyForm.ProcessFolderDeleteOperation(folder={0})", operation.SourcePath), False)
		Me.OperationsLabel.Text = String.Format("Deleting folder {0}...", operation.SourcePath)
		If (System.IO.Directory.Exists(operation.SourcePath)) Then
			Try
				' The recursive flag removes the folder together with everything inside it.
				System.IO.Directory.Delete(operation.SourcePath, True)
			Catch ex As Exception
				Logger.Warn(String.Format("Cannot delete folder {0} : {1}", operation.SourcePath, ex.Message))
			End Try
		Else
			Logger.Warn(String.Format("Cannot delete folder {0}, as it doesn't exist.", operation.SourcePath))
		End If
		Logger.DebugEnd(String.Format("DatabaseResourcesApplyForm.ProcessFolderDeleteOperation(folder={0})", operation.SourcePath), False)
	End Sub

	''' <summary>
	''' Starting from Shown rather than Load lets the window appear before the work begins.
	''' </summary>
	Private Sub DatabaseResourcesApplyForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		StartOperations()
	End Sub

End Class

''' <summary>
''' Describes a single queued change. Create and Overwrite use DestinationPath, Delete uses
''' SourcePath, and Rename uses both. Bitmap is only set for file creates and overwrites.
''' </summary>
Public Class RMXGEN_Operation
	Public Enum RMXGEN_OperationElement
		Folder = 0
		File = 1
	End Enum

	Public Enum RMXGEN_OperationType
		Create = 0
		Rename = 1
		Delete = 2
		Overwrite = 3
	End Enum

	Public Property Operation As RMXGEN_OperationType
	Public Property Element As RMXGEN_OperationElement
	Public Property Bitmap As Drawing.Bitmap
	Public Property SourcePath As String
	Public Property DestinationPath As String

	''' <summary>
	''' Used in debug logging when an operation is skipped. It prints only the paths that matter for
	''' the operation type.
	''' </summary>
	Public Overrides Function ToString() As String
		Select Case (Me.Operation)
			Case RMXGEN_OperationType.Create
				Return String.Format("Create {0} : {1}", Me.Element, Me.DestinationPath)
			Case RMXGEN_OperationType.Overwrite
				Return String.Format("Overwrite {0} : {1}", Me.Element, Me.DestinationPath)
			Case RMXGEN_OperationType.Rename
				Return String.Format("Rename {0} : {1} -> {2}", Me.Element, Me.SourcePath, Me.DestinationPath)
			Case RMXGEN_OperationType.Delete
				Return String.Format("Delete {0} : {1}", Me.Element, Me.SourcePath)
			Case Else
				Return "UNKNOWN"
		End Select
	End Function
End Class
