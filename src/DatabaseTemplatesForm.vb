' Holds the designer-declared buttons, context menus, menu items and preview timer of a form for
' templates and template configurations, plus the private state its code shares. The code keeps
' templates, configurations and resources in string-keyed dictionaries, with separate key lists
' beside them. Preview selection, hover and dragging are tracked through template name strings and
' points.
Imports System.Collections.Concurrent

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DatabaseTemplatesForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in this partial class bind to these controls'
    ''' events without AddHandler calls.
    ''' </summary>
    Friend WithEvents NewConfigurationButton As Button
    Friend WithEvents EditExportTemplatePositionButton As Button
    Friend WithEvents EditAvailableTemplatePositionButton As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents AutomaticTemplatePositionButton As Button
    Friend WithEvents TemplateConfigurationContextMenuStrip As ContextMenuStrip
    Friend WithEvents AvailableTemplateContextMenuStrip As ContextMenuStrip
    Friend WithEvents NewTemplateConfigurationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DuplicateTemplateConfigurationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripSeparator
    Friend WithEvents EditTemplateConfigurationKeyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateConfigurationNameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateConfigurationDescriptionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As ToolStripSeparator
    Friend WithEvents RemoveTemplateConfigurationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ManuallyEditTemplatePositionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AutomaticallyRepositionTemplateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateNumberOfExportedSpritesetsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RemoveFromTemplateConfigurationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddToTemplateConfigurationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As ToolStripSeparator
    ''' <summary>
    ''' Declared WithEvents, so its Tick event can be handled with a Handles clause.
    ''' </summary>
    Friend WithEvents PreviewTimer As Timer

#Region "Fields"

    ''' <summary>
    ''' Plain string lists, kept apart from the dictionaries below, so their order and contents are
    ''' not tied to the dictionaries' keys.
    ''' </summary>
    Private availableTemplateKeyList As List(Of String)
    Private templateKeyList As List(Of String)
    Private templateConfigurationKeyList As List(Of String)


    ''' <summary>
    ''' Dictionary.Add throws on a duplicate key, and the indexer throws on a missing one.
    ''' </summary>
    Private myTemplates As Dictionary(Of String, RMXGEN_Template)
    Private myTemplateConfigurations As Dictionary(Of String, RMXGEN_TemplateConfiguration)
    ''' <summary>
    ''' ConcurrentDictionary lets several threads read and write entries without extra locking.
    ''' </summary>
    Private myResources As ConcurrentDictionary(Of String, RMXGEN_Resource) 'This is a dictionary of the resources used in the various templates.

    ''' <summary>
    ''' Point is a structure, so this stays (0,0) until assigned.
    ''' </summary>
    Private availableTemplateDoubleClickLocation As Point

    ''' <summary>
    ''' These strings hold Nothing until code assigns them.
    ''' </summary>
    Private selectedPreviewTemplate As String
    Private mouseOverPreviewTemplate As String
    Private draggingPreviewTemplate As String
    Private draggingStartCoordinates As Point
    Private draggingSnapCoordinates As Point

#End Region

End Class
