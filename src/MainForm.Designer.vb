<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        MainMenu = New MenuStrip()
        FileToolStripMenuItem = New ToolStripMenuItem()
        NewToolStripMenuItem = New ToolStripMenuItem()
        OpenToolStripMenuItem = New ToolStripMenuItem()
        AddSetToolStripMenuItem = New ToolStripMenuItem()
        RecentFilesToolStripMenuItem = New ToolStripMenuItem()
        SaveToolStripMenuItem = New ToolStripMenuItem()
        SaveAsCharacterToolStripMenuItem = New ToolStripMenuItem()
        SaveAsSetToolStripMenuItem = New ToolStripMenuItem()
        ImportToolStripMenuItem = New ToolStripMenuItem()
        ExportDatabaseToolStripMenuItem = New ToolStripMenuItem()
        ExportPicturesToolStripMenuItem = New ToolStripMenuItem()
        ExitToolStripMenuItem = New ToolStripMenuItem()
        EditToolStripMenuItem = New ToolStripMenuItem()
        UndoToolStripMenuItem = New ToolStripMenuItem()
        RedoToolStripMenuItem = New ToolStripMenuItem()
        CharacterToolStripMenuItem = New ToolStripMenuItem()
        RandomCharacterToolStripMenuItem = New ToolStripMenuItem()
        RandomizationRulesToolStripMenuItem = New ToolStripMenuItem()
        DatabaseToolStripMenuItem = New ToolStripMenuItem()
        CategoriesToolStripMenuItem = New ToolStripMenuItem()
        ResourcesToolStripMenuItem = New ToolStripMenuItem()
        TemplatesToolStripMenuItem = New ToolStripMenuItem()
        GradientsToolStripMenuItem = New ToolStripMenuItem()
        MaskColorsToolStripMenuItem = New ToolStripMenuItem()
        ImportMakerToolStripMenuItem = New ToolStripMenuItem()
        HelpToolStripMenuItem = New ToolStripMenuItem()
        ChangelogToolStripMenuItem = New ToolStripMenuItem()
        AboutToolStripMenuItem = New ToolStripMenuItem()
        ImportRXGC1ToolStripMenuItem = New ToolStripMenuItem()
        ImportRXGC2ToolStripMenuItem = New ToolStripMenuItem()
        ImportRMMVToolStripMenuItem = New ToolStripMenuItem()
        ImportRMMZToolStripMenuItem = New ToolStripMenuItem()
        ImportRXGEToolStripMenuItem = New ToolStripMenuItem()
        ImportDatabaseToolStripMenuItem = New ToolStripMenuItem()
        ToolStripSeparator1 = New ToolStripSeparator()
        ToolStripSeparator2 = New ToolStripSeparator()
        ToolStripSeparator3 = New ToolStripSeparator()
        ToolStripSeparator4 = New ToolStripSeparator()
        FilterPanel = New Panel()
        PreviewPanel = New Panel()
        ElementsPanel = New Panel()
        CharacterPanel = New Panel()
        ColorPanel = New Panel()
        CenterPanel = New Panel()
        RightPanel = New Panel()
        MainMenu.SuspendLayout()
        SuspendLayout()
        ' 
        ' MainMenu
        ' 
        MainMenu.Items.AddRange(New ToolStripItem() {FileToolStripMenuItem, EditToolStripMenuItem, CharacterToolStripMenuItem, DatabaseToolStripMenuItem, HelpToolStripMenuItem})
        MainMenu.Location = New Point(0, 0)
        MainMenu.Name = "MainMenu"
        MainMenu.Size = New Size(1284, 24)
        MainMenu.TabIndex = 0
        FileToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {NewToolStripMenuItem, OpenToolStripMenuItem, AddSetToolStripMenuItem, RecentFilesToolStripMenuItem, ToolStripSeparator1, SaveToolStripMenuItem, SaveAsCharacterToolStripMenuItem, SaveAsSetToolStripMenuItem, ToolStripSeparator2, ImportToolStripMenuItem, ExportDatabaseToolStripMenuItem, ExportPicturesToolStripMenuItem, ToolStripSeparator3, ExitToolStripMenuItem})
        EditToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {UndoToolStripMenuItem, RedoToolStripMenuItem})
        CharacterToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {RandomCharacterToolStripMenuItem, RandomizationRulesToolStripMenuItem})
        DatabaseToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {CategoriesToolStripMenuItem, ResourcesToolStripMenuItem, TemplatesToolStripMenuItem, GradientsToolStripMenuItem, MaskColorsToolStripMenuItem, ToolStripSeparator4, ImportMakerToolStripMenuItem})
        HelpToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {ChangelogToolStripMenuItem, AboutToolStripMenuItem})
        ImportToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {ImportRXGC1ToolStripMenuItem, ImportRXGC2ToolStripMenuItem, ImportRMMVToolStripMenuItem, ImportRMMZToolStripMenuItem, ImportRXGEToolStripMenuItem, ImportDatabaseToolStripMenuItem})
        ' 
        ' FileToolStripMenuItem
        ' 
        FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        FileToolStripMenuItem.Text = "&File"
        ' 
        ' NewToolStripMenuItem
        ' 
        NewToolStripMenuItem.Image = My.Resources.Resources.iconNew
        NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        NewToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.N
        NewToolStripMenuItem.Text = "&New character"
        ' 
        ' OpenToolStripMenuItem
        ' 
        OpenToolStripMenuItem.Image = My.Resources.Resources.iconOpen
        OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        OpenToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.O
        OpenToolStripMenuItem.Text = "&Open character or set..."
        ' 
        ' AddSetToolStripMenuItem
        ' 
        AddSetToolStripMenuItem.Image = My.Resources.Resources.iconAdd
        AddSetToolStripMenuItem.Name = "AddSetToolStripMenuItem"
        AddSetToolStripMenuItem.Text = "&Add a set to the character..."
        ' 
        ' RecentFilesToolStripMenuItem
        ' 
        RecentFilesToolStripMenuItem.Name = "RecentFilesToolStripMenuItem"
        RecentFilesToolStripMenuItem.Text = "&Recent files"
        ' 
        ' SaveToolStripMenuItem
        ' 
        SaveToolStripMenuItem.Image = My.Resources.Resources.iconSave
        SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        SaveToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.S
        SaveToolStripMenuItem.Text = "&Save"
        ' 
        ' SaveAsCharacterToolStripMenuItem
        ' 
        SaveAsCharacterToolStripMenuItem.Name = "SaveAsCharacterToolStripMenuItem"
        SaveAsCharacterToolStripMenuItem.Text = "Save as &character..."
        ' 
        ' SaveAsSetToolStripMenuItem
        ' 
        SaveAsSetToolStripMenuItem.Name = "SaveAsSetToolStripMenuItem"
        SaveAsSetToolStripMenuItem.Text = "Save as s&et..."
        ' 
        ' ImportToolStripMenuItem
        ' 
        ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        ImportToolStripMenuItem.Text = "&Import"
        ' 
        ' ExportDatabaseToolStripMenuItem
        ' 
        ExportDatabaseToolStripMenuItem.Name = "ExportDatabaseToolStripMenuItem"
        ExportDatabaseToolStripMenuItem.Text = "Export the &database..."
        ' 
        ' ExportPicturesToolStripMenuItem
        ' 
        ExportPicturesToolStripMenuItem.Image = My.Resources.Resources.iconPicture
        ExportPicturesToolStripMenuItem.Name = "ExportPicturesToolStripMenuItem"
        ExportPicturesToolStripMenuItem.Text = "Export &pictures..."
        ' 
        ' ExitToolStripMenuItem
        ' 
        ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        ExitToolStripMenuItem.Text = "E&xit"
        ' 
        ' EditToolStripMenuItem
        ' 
        EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        EditToolStripMenuItem.Text = "&Edit"
        ' 
        ' UndoToolStripMenuItem
        ' 
        UndoToolStripMenuItem.Image = My.Resources.Resources.iconUndo
        UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        UndoToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.Z
        UndoToolStripMenuItem.Text = "&Undo"
        ' 
        ' RedoToolStripMenuItem
        ' 
        RedoToolStripMenuItem.Image = My.Resources.Resources.iconRedo
        RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        RedoToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.Y
        RedoToolStripMenuItem.Text = "&Redo"
        ' 
        ' CharacterToolStripMenuItem
        ' 
        CharacterToolStripMenuItem.Name = "CharacterToolStripMenuItem"
        CharacterToolStripMenuItem.Text = "&Character"
        ' 
        ' RandomCharacterToolStripMenuItem
        ' 
        RandomCharacterToolStripMenuItem.Image = My.Resources.Resources.iconRandom
        RandomCharacterToolStripMenuItem.Name = "RandomCharacterToolStripMenuItem"
        RandomCharacterToolStripMenuItem.ShortcutKeys = Keys.F5
        RandomCharacterToolStripMenuItem.Text = "&Random character"
        ' 
        ' RandomizationRulesToolStripMenuItem
        ' 
        RandomizationRulesToolStripMenuItem.Image = My.Resources.Resources.iconRandomRules
        RandomizationRulesToolStripMenuItem.Name = "RandomizationRulesToolStripMenuItem"
        RandomizationRulesToolStripMenuItem.Text = "Randomization &rules..."
        ' 
        ' DatabaseToolStripMenuItem
        ' 
        DatabaseToolStripMenuItem.Name = "DatabaseToolStripMenuItem"
        DatabaseToolStripMenuItem.Text = "&Database"
        ' 
        ' CategoriesToolStripMenuItem
        ' 
        CategoriesToolStripMenuItem.Image = My.Resources.Resources.iconCategory
        CategoriesToolStripMenuItem.Name = "CategoriesToolStripMenuItem"
        CategoriesToolStripMenuItem.Text = "&Categories and parts..."
        ' 
        ' ResourcesToolStripMenuItem
        ' 
        ResourcesToolStripMenuItem.Image = My.Resources.Resources.iconResource
        ResourcesToolStripMenuItem.Name = "ResourcesToolStripMenuItem"
        ResourcesToolStripMenuItem.Text = "&Resources..."
        ' 
        ' TemplatesToolStripMenuItem
        ' 
        TemplatesToolStripMenuItem.Image = My.Resources.Resources.iconTemplate
        TemplatesToolStripMenuItem.Name = "TemplatesToolStripMenuItem"
        TemplatesToolStripMenuItem.Text = "&Templates..."
        ' 
        ' GradientsToolStripMenuItem
        ' 
        GradientsToolStripMenuItem.Image = My.Resources.Resources.iconGradient
        GradientsToolStripMenuItem.Name = "GradientsToolStripMenuItem"
        GradientsToolStripMenuItem.Text = "&Gradients..."
        ' 
        ' MaskColorsToolStripMenuItem
        ' 
        MaskColorsToolStripMenuItem.Image = My.Resources.Resources.iconMask
        MaskColorsToolStripMenuItem.Name = "MaskColorsToolStripMenuItem"
        MaskColorsToolStripMenuItem.Text = "&Mask colors..."
        ' 
        ' ImportMakerToolStripMenuItem
        ' 
        ImportMakerToolStripMenuItem.Name = "ImportMakerToolStripMenuItem"
        ImportMakerToolStripMenuItem.Text = "&Import resources from a folder..."
        ' 
        ' HelpToolStripMenuItem
        ' 
        HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        HelpToolStripMenuItem.Text = "&Help"
        ' 
        ' ChangelogToolStripMenuItem
        ' 
        ChangelogToolStripMenuItem.Name = "ChangelogToolStripMenuItem"
        ChangelogToolStripMenuItem.Text = "&Change log..."
        ' 
        ' AboutToolStripMenuItem
        ' 
        AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        AboutToolStripMenuItem.Text = "&About..."
        ' 
        ' ImportRXGC1ToolStripMenuItem
        ' 
        ImportRXGC1ToolStripMenuItem.Name = "ImportRXGC1ToolStripMenuItem"
        ImportRXGC1ToolStripMenuItem.Text = "RXGC1 character..."
        ' 
        ' ImportRXGC2ToolStripMenuItem
        ' 
        ImportRXGC2ToolStripMenuItem.Name = "ImportRXGC2ToolStripMenuItem"
        ImportRXGC2ToolStripMenuItem.Text = "RXGC2 character..."
        ' 
        ' ImportRMMVToolStripMenuItem
        ' 
        ImportRMMVToolStripMenuItem.Name = "ImportRMMVToolStripMenuItem"
        ImportRMMVToolStripMenuItem.Text = "RPG Maker MV character..."
        ' 
        ' ImportRMMZToolStripMenuItem
        ' 
        ImportRMMZToolStripMenuItem.Name = "ImportRMMZToolStripMenuItem"
        ImportRMMZToolStripMenuItem.Text = "RPG Maker MZ character..."
        ' 
        ' ImportRXGEToolStripMenuItem
        ' 
        ImportRXGEToolStripMenuItem.Name = "ImportRXGEToolStripMenuItem"
        ImportRXGEToolStripMenuItem.Text = "Resource package..."
        ' 
        ' ImportDatabaseToolStripMenuItem
        ' 
        ImportDatabaseToolStripMenuItem.Name = "ImportDatabaseToolStripMenuItem"
        ImportDatabaseToolStripMenuItem.Text = "Database..."
        UndoToolStripMenuItem.Enabled = False
        RedoToolStripMenuItem.Enabled = False
        ' 
        ' CenterPanel
        ' 
        CenterPanel.Dock = DockStyle.Fill
        CenterPanel.Name = "CenterPanel"
        CenterPanel.Size = New Size(794, 796)
        Controls.Add(CenterPanel)
        ' 
        ' RightPanel
        ' 
        RightPanel.Dock = DockStyle.Right
        RightPanel.Name = "RightPanel"
        RightPanel.Size = New Size(290, 796)
        Controls.Add(RightPanel)
        ' 
        ' FilterPanel
        ' 
        FilterPanel.Dock = DockStyle.Left
        FilterPanel.Name = "FilterPanel"
        FilterPanel.Size = New Size(200, 796)
        Controls.Add(FilterPanel)
        ' 
        ' PreviewPanel
        ' 
        PreviewPanel.Dock = DockStyle.Fill
        PreviewPanel.Name = "PreviewPanel"
        PreviewPanel.Size = New Size(794, 616)
        CenterPanel.Controls.Add(PreviewPanel)
        ' 
        ' ElementsPanel
        ' 
        ElementsPanel.Dock = DockStyle.Bottom
        ElementsPanel.Name = "ElementsPanel"
        ElementsPanel.Size = New Size(794, 180)
        CenterPanel.Controls.Add(ElementsPanel)
        ' 
        ' ColorPanel
        ' 
        ColorPanel.Dock = DockStyle.Fill
        ColorPanel.Name = "ColorPanel"
        ColorPanel.Size = New Size(290, 341)
        RightPanel.Controls.Add(ColorPanel)
        ' 
        ' CharacterPanel
        ' 
        CharacterPanel.Dock = DockStyle.Top
        CharacterPanel.Name = "CharacterPanel"
        CharacterPanel.Size = New Size(290, 455)
        RightPanel.Controls.Add(CharacterPanel)
        ' 
        ' MainForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1284, 820)
        Controls.Add(MainMenu)
        MainMenuStrip = MainMenu
        Name = "MainForm"
        StartPosition = FormStartPosition.CenterScreen
        Text = "RPG Maker Extended Generator"
        MainMenu.ResumeLayout(False)
        MainMenu.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents MainMenu As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddSetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RecentFilesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveAsCharacterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveAsSetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportDatabaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportPicturesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CharacterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RandomCharacterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RandomizationRulesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DatabaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CategoriesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ResourcesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TemplatesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GradientsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MaskColorsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportMakerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChangelogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportRXGC1ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportRXGC2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportRMMVToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportRMMZToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportRXGEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportDatabaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents FilterPanel As Panel
    Friend WithEvents PreviewPanel As Panel
    Friend WithEvents ElementsPanel As Panel
    Friend WithEvents CharacterPanel As Panel
    Friend WithEvents ColorPanel As Panel
    Friend WithEvents CenterPanel As Panel
    Friend WithEvents RightPanel As Panel
End Class
