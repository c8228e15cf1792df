' Designer half of a Windows Forms window: its disposal routine, its controls declared as
' WithEvents fields, and three private state fields. Dispose releases the designer's component
' container before the base form runs its own cleanup. A concurrent dictionary maps string keys to
' RMXGEN_Resource objects, a Boolean flags whether a full key list must be rebuilt, and a string
' holds a key.
Imports System.Collections.Concurrent
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DatabaseResourcesForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal, when disposing is True. On the
            ' finalizer path they may already be collected, so they are left alone. The Nothing
            ' check covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is disposed even if releasing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods subscribe to these controls' events through Handles clauses.
    ''' Assigning a new control to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents PreviewPanel As Panel
    Friend WithEvents PreviewPictureBox As PictureBox
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents FileNotesTextBox As TextBox
    Friend WithEvents FileEditTextBox As TextBox
    Friend WithEvents FileEditComboBox As ComboBox
    Friend WithEvents NewResourceFileButton As Button
    Friend WithEvents ColumnHeader14 As ColumnHeader
    Friend WithEvents DuplicateResourceFileButton As Button
    Friend WithEvents RemoveResourceFileButton As Button
    Friend WithEvents ResourcesContextMenuStrip As ContextMenuStrip
    Friend WithEvents FilesContextMenuStrip As ContextMenuStrip
    Friend WithEvents NewFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DuplicateFileToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' Separator items only divide menu groups and carry no command.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents EditFileKeyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditFileTemplateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditFileLayerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditFileTypeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditFileNumberToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditFileMaskColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents RemoveFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewResourceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DuplicateResourceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents EditResourceIconToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditResourceKeyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditResourcePartToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents RemoveResourceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditFilePictureToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label3 As Label

    ' All your Resources
    Private myResources As ConcurrentDictionary(Of String, RMXGEN_Resource)

    ''' <summary>
    ''' As a Boolean field it starts False.
    ''' </summary>
    Private completeResourceKeyListNeedsRefresh As Boolean

    ' Force the Key only for the first Resource
    Private forcedKey As String

End Class
