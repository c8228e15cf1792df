Partial Class DatabaseTemplatesForm
    Inherits Form

    Friend WithEvents EditTemplateTileSizeButton As Button
    Friend WithEvents EditTemplateTileCountButton As Button
    Friend WithEvents EditTemplateDimensionButton As Button
    Friend WithEvents EditTemplateNameButton As Button
    Friend WithEvents EditTemplateKeyButton As Button
    Friend WithEvents RemoveTemplateButton As Button
    Friend WithEvents DuplicateTemplateButton As Button
    Friend WithEvents NewTemplateButton As Button
    Friend WithEvents NewTemplateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DuplicateTemplateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents EditTemplateKeyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateNameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateDimensionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateTileCountToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateTileSizeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateColorModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents RemoveTemplateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AvailableTemplatesListView As ListView
    Friend WithEvents TemplateConfigurationListView As ListView
    Friend WithEvents PreviewPanel As Panel
    Friend WithEvents PreviewPictureBox As PictureBox
    Friend WithEvents ColumnHeader10 As ColumnHeader
    Friend WithEvents ColumnHeader11 As ColumnHeader
    Friend WithEvents ColumnHeader12 As ColumnHeader
    Friend WithEvents ColumnHeader13 As ColumnHeader
    Friend WithEvents ColumnHeader14 As ColumnHeader
    Friend WithEvents ColumnHeader15 As ColumnHeader
    Friend WithEvents AvailableTemplateEditTextBox As TextBox
    Friend WithEvents TemplateConfigurationEditTextBox As TextBox
    Friend WithEvents ListViewTimer As Timer
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RemoveConfigurationButton As Button
    Friend WithEvents EditConfigurationDescriptionButton As Button
    Friend WithEvents EditConfigurationNameButton As Button
    Friend WithEvents EditConfigurationKeyButton As Button
    Friend WithEvents DuplicateConfigurationButton As Button
End Class
