Partial Class DatabaseTemplatesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TemplateListView As ListView
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
    Friend WithEvents ColumnHeader7 As ColumnHeader
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents LayerOrderListView As ListView
    Friend WithEvents TemplateContextMenuStrip As ContextMenuStrip
    Friend WithEvents LayerMenuStrip As ContextMenuStrip
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ColumnHeader8 As ColumnHeader
    Friend WithEvents ColumnHeader9 As ColumnHeader
    Friend WithEvents TemplateEditComboBox As ComboBox
    Friend WithEvents TemplateEditTextBox As TextBox
    Friend WithEvents WarningButton As Button
    Friend WithEvents RemovalConfirmationCheckBox As CheckBox
    Friend WithEvents LayerEditTextBox As TextBox
    Friend WithEvents LayerEditComboBox As ComboBox
    Friend WithEvents ApplyButton As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents MoveLayerUpButton As Button
    Friend WithEvents RemoveLayerButton As Button
    Friend WithEvents EditLayerDescriptionButton As Button
    Friend WithEvents EditLayerPartButton As Button
    Friend WithEvents EditLayerKeyButton As Button
    Friend WithEvents NewLayerButton As Button
    Friend WithEvents MoveLayerDownButton As Button
    Friend WithEvents NewLayerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditLayerKeyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditLayerAssociatedPartToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditLayerDescriptionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents MoveLayerUpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveLayerDownToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents RemoveLayerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditTemplateColorModeButton As Button
End Class
