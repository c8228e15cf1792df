Partial Class DatabaseTemplatesForm
    Inherits Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(DatabaseTemplatesForm))
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        GroupBox2 = New GroupBox()
        EditTemplateColorModeButton = New Button()
        EditTemplateTileSizeButton = New Button()
        EditTemplateTileCountButton = New Button()
        EditTemplateDimensionButton = New Button()
        EditTemplateNameButton = New Button()
        EditTemplateKeyButton = New Button()
        RemoveTemplateButton = New Button()
        DuplicateTemplateButton = New Button()
        NewTemplateButton = New Button()
        TemplateEditComboBox = New ComboBox()
        TemplateEditTextBox = New TextBox()
        TemplateListView = New ListView()
        ColumnHeader1 = New ColumnHeader()
        ColumnHeader2 = New ColumnHeader()
        ColumnHeader3 = New ColumnHeader()
        ColumnHeader5 = New ColumnHeader()
        ColumnHeader6 = New ColumnHeader()
        ColumnHeader7 = New ColumnHeader()
        TemplateContextMenuStrip = New ContextMenuStrip(components)
        NewTemplateToolStripMenuItem = New ToolStripMenuItem()
        DuplicateTemplateToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem3 = New ToolStripSeparator()
        EditTemplateKeyToolStripMenuItem = New ToolStripMenuItem()
        EditTemplateNameToolStripMenuItem = New ToolStripMenuItem()
        EditTemplateDimensionToolStripMenuItem = New ToolStripMenuItem()
        EditTemplateTileCountToolStripMenuItem = New ToolStripMenuItem()
        EditTemplateTileSizeToolStripMenuItem = New ToolStripMenuItem()
        EditTemplateColorModeToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem4 = New ToolStripSeparator()
        RemoveTemplateToolStripMenuItem = New ToolStripMenuItem()
        GroupBox1 = New GroupBox()
        MoveLayerDownButton = New Button()
        MoveLayerUpButton = New Button()
        RemoveLayerButton = New Button()
        EditLayerDescriptionButton = New Button()
        EditLayerPartButton = New Button()
        EditLayerKeyButton = New Button()
        NewLayerButton = New Button()
        LayerEditComboBox = New ComboBox()
        LayerEditTextBox = New TextBox()
        LayerOrderListView = New ListView()
        ColumnHeader4 = New ColumnHeader()
        ColumnHeader8 = New ColumnHeader()
        ColumnHeader9 = New ColumnHeader()
        LayerMenuStrip = New ContextMenuStrip(components)
        NewLayerToolStripMenuItem = New ToolStripMenuItem()
        EditLayerKeyToolStripMenuItem = New ToolStripMenuItem()
        EditLayerAssociatedPartToolStripMenuItem = New ToolStripMenuItem()
        EditLayerDescriptionToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem1 = New ToolStripSeparator()
        MoveLayerUpToolStripMenuItem = New ToolStripMenuItem()
        MoveLayerDownToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem2 = New ToolStripSeparator()
        RemoveLayerToolStripMenuItem = New ToolStripMenuItem()
        TabPage2 = New TabPage()
        GroupBox4 = New GroupBox()
        AutomaticTemplatePositionButton = New Button()
        EditExportTemplatePositionButton = New Button()
        EditAvailableTemplatePositionButton = New Button()
        AvailableTemplateEditTextBox = New TextBox()
        AvailableTemplatesListView = New ListView()
        ColumnHeader13 = New ColumnHeader()
        ColumnHeader14 = New ColumnHeader()
        ColumnHeader15 = New ColumnHeader()
        AvailableTemplateContextMenuStrip = New ContextMenuStrip(components)
        AddToTemplateConfigurationToolStripMenuItem = New ToolStripMenuItem()
        RemoveFromTemplateConfigurationToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem7 = New ToolStripSeparator()
        ManuallyEditTemplatePositionToolStripMenuItem = New ToolStripMenuItem()
        AutomaticallyRepositionTemplateToolStripMenuItem = New ToolStripMenuItem()
        EditTemplateNumberOfExportedSpritesetsToolStripMenuItem = New ToolStripMenuItem()
        PreviewPanel = New Panel()
        PreviewPictureBox = New PictureBox()
        GroupBox3 = New GroupBox()
        RemoveConfigurationButton = New Button()
        EditConfigurationDescriptionButton = New Button()
        EditConfigurationNameButton = New Button()
        EditConfigurationKeyButton = New Button()
        DuplicateConfigurationButton = New Button()
        NewConfigurationButton = New Button()
        TemplateConfigurationEditTextBox = New TextBox()
        TemplateConfigurationListView = New ListView()
        ColumnHeader10 = New ColumnHeader()
        ColumnHeader11 = New ColumnHeader()
        ColumnHeader12 = New ColumnHeader()
        TemplateConfigurationContextMenuStrip = New ContextMenuStrip(components)
        NewTemplateConfigurationToolStripMenuItem = New ToolStripMenuItem()
        DuplicateTemplateConfigurationToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem5 = New ToolStripSeparator()
        EditTemplateConfigurationKeyToolStripMenuItem = New ToolStripMenuItem()
        EditTemplateConfigurationNameToolStripMenuItem = New ToolStripMenuItem()
        EditTemplateConfigurationDescriptionToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem6 = New ToolStripSeparator()
        RemoveTemplateConfigurationToolStripMenuItem = New ToolStripMenuItem()
        WarningButton = New Button()
        RemovalConfirmationCheckBox = New CheckBox()
        ApplyButton = New Button()
        ButtonCancel = New Button()
        Label1 = New Label()
        ListViewTimer = New Timer(components)
        PreviewTimer = New Timer(components)
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        GroupBox2.SuspendLayout()
        TemplateContextMenuStrip.SuspendLayout()
        GroupBox1.SuspendLayout()
        LayerMenuStrip.SuspendLayout()
        TabPage2.SuspendLayout()
        GroupBox4.SuspendLayout()
        AvailableTemplateContextMenuStrip.SuspendLayout()
        PreviewPanel.SuspendLayout()
        CType(PreviewPictureBox, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox3.SuspendLayout()
        TemplateConfigurationContextMenuStrip.SuspendLayout()
        SuspendLayout()
        ' 
        ' TabControl1
        ' 
        TabControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Location = New Point(13, 110)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(1459, 556)
        TabControl1.TabIndex = 0
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(GroupBox2)
        TabPage1.Controls.Add(GroupBox1)
        TabPage1.Location = New Point(4, 24)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(1451, 528)
        TabPage1.TabIndex = 0
        TabPage1.Text = "Templates"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        GroupBox2.Controls.Add(EditTemplateColorModeButton)
        GroupBox2.Controls.Add(EditTemplateTileSizeButton)
        GroupBox2.Controls.Add(EditTemplateTileCountButton)
        GroupBox2.Controls.Add(EditTemplateDimensionButton)
        GroupBox2.Controls.Add(EditTemplateNameButton)
        GroupBox2.Controls.Add(EditTemplateKeyButton)
        GroupBox2.Controls.Add(RemoveTemplateButton)
        GroupBox2.Controls.Add(DuplicateTemplateButton)
        GroupBox2.Controls.Add(NewTemplateButton)
        GroupBox2.Controls.Add(TemplateEditComboBox)
        GroupBox2.Controls.Add(TemplateEditTextBox)
        GroupBox2.Controls.Add(TemplateListView)
        GroupBox2.Location = New Point(6, 6)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(603, 516)
        GroupBox2.TabIndex = 2
        GroupBox2.TabStop = False
        GroupBox2.Text = "Template data"
        ' 
        ' EditTemplateColorModeButton
        ' 
        EditTemplateColorModeButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditTemplateColorModeButton.Enabled = False
        EditTemplateColorModeButton.Location = New Point(305, 452)
        EditTemplateColorModeButton.Name = "EditTemplateColorModeButton"
        EditTemplateColorModeButton.Size = New Size(85, 25)
        EditTemplateColorModeButton.TabIndex = 13
        EditTemplateColorModeButton.Text = "Color Mode"
        EditTemplateColorModeButton.UseVisualStyleBackColor = True
        ' 
        ' EditTemplateTileSizeButton
        ' 
        EditTemplateTileSizeButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditTemplateTileSizeButton.Enabled = False
        EditTemplateTileSizeButton.Location = New Point(305, 483)
        EditTemplateTileSizeButton.Name = "EditTemplateTileSizeButton"
        EditTemplateTileSizeButton.Size = New Size(85, 25)
        EditTemplateTileSizeButton.TabIndex = 12
        EditTemplateTileSizeButton.Text = "Tile Size"
        EditTemplateTileSizeButton.UseVisualStyleBackColor = True
        ' 
        ' EditTemplateTileCountButton
        ' 
        EditTemplateTileCountButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditTemplateTileCountButton.Enabled = False
        EditTemplateTileCountButton.Location = New Point(214, 483)
        EditTemplateTileCountButton.Name = "EditTemplateTileCountButton"
        EditTemplateTileCountButton.Size = New Size(85, 25)
        EditTemplateTileCountButton.TabIndex = 11
        EditTemplateTileCountButton.Text = "Tile Count"
        EditTemplateTileCountButton.UseVisualStyleBackColor = True
        ' 
        ' EditTemplateDimensionButton
        ' 
        EditTemplateDimensionButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditTemplateDimensionButton.Enabled = False
        EditTemplateDimensionButton.Location = New Point(123, 483)
        EditTemplateDimensionButton.Name = "EditTemplateDimensionButton"
        EditTemplateDimensionButton.Size = New Size(85, 25)
        EditTemplateDimensionButton.TabIndex = 10
        EditTemplateDimensionButton.Text = "Dimension"
        EditTemplateDimensionButton.UseVisualStyleBackColor = True
        ' 
        ' EditTemplateNameButton
        ' 
        EditTemplateNameButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditTemplateNameButton.Enabled = False
        EditTemplateNameButton.Location = New Point(214, 452)
        EditTemplateNameButton.Name = "EditTemplateNameButton"
        EditTemplateNameButton.Size = New Size(85, 25)
        EditTemplateNameButton.TabIndex = 9
        EditTemplateNameButton.Text = "Name"
        EditTemplateNameButton.UseVisualStyleBackColor = True
        ' 
        ' EditTemplateKeyButton
        ' 
        EditTemplateKeyButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditTemplateKeyButton.Enabled = False
        EditTemplateKeyButton.Location = New Point(123, 452)
        EditTemplateKeyButton.Name = "EditTemplateKeyButton"
        EditTemplateKeyButton.Size = New Size(85, 25)
        EditTemplateKeyButton.TabIndex = 8
        EditTemplateKeyButton.Text = "Key"
        EditTemplateKeyButton.UseVisualStyleBackColor = True
        ' 
        ' RemoveTemplateButton
        ' 
        RemoveTemplateButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        RemoveTemplateButton.Enabled = False
        RemoveTemplateButton.Location = New Point(512, 452)
        RemoveTemplateButton.Name = "RemoveTemplateButton"
        RemoveTemplateButton.Size = New Size(85, 25)
        RemoveTemplateButton.TabIndex = 7
        RemoveTemplateButton.Text = "Remove"
        RemoveTemplateButton.UseVisualStyleBackColor = True
        ' 
        ' DuplicateTemplateButton
        ' 
        DuplicateTemplateButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        DuplicateTemplateButton.Enabled = False
        DuplicateTemplateButton.Location = New Point(6, 483)
        DuplicateTemplateButton.Name = "DuplicateTemplateButton"
        DuplicateTemplateButton.Size = New Size(85, 25)
        DuplicateTemplateButton.TabIndex = 6
        DuplicateTemplateButton.Text = "Duplicate"
        DuplicateTemplateButton.UseVisualStyleBackColor = True
        ' 
        ' NewTemplateButton
        ' 
        NewTemplateButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        NewTemplateButton.Location = New Point(6, 452)
        NewTemplateButton.Name = "NewTemplateButton"
        NewTemplateButton.Size = New Size(85, 25)
        NewTemplateButton.TabIndex = 5
        NewTemplateButton.Text = "New"
        NewTemplateButton.UseVisualStyleBackColor = True
        ' 
        ' TemplateEditComboBox
        ' 
        TemplateEditComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        TemplateEditComboBox.FormattingEnabled = True
        TemplateEditComboBox.Items.AddRange(New Object() {"Files", "Mask"})
        TemplateEditComboBox.Location = New Point(187, 66)
        TemplateEditComboBox.Name = "TemplateEditComboBox"
        TemplateEditComboBox.Size = New Size(55, 23)
        TemplateEditComboBox.TabIndex = 4
        TemplateEditComboBox.Visible = False
        ' 
        ' TemplateEditTextBox
        ' 
        TemplateEditTextBox.BorderStyle = BorderStyle.FixedSingle
        TemplateEditTextBox.Location = New Point(44, 66)
        TemplateEditTextBox.Multiline = True
        TemplateEditTextBox.Name = "TemplateEditTextBox"
        TemplateEditTextBox.Size = New Size(61, 23)
        TemplateEditTextBox.TabIndex = 3
        TemplateEditTextBox.Visible = False
        ' 
        ' TemplateListView
        ' 
        TemplateListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TemplateListView.Columns.AddRange(New ColumnHeader() {ColumnHeader1, ColumnHeader2, ColumnHeader3, ColumnHeader5, ColumnHeader6, ColumnHeader7})
        TemplateListView.ContextMenuStrip = TemplateContextMenuStrip
        TemplateListView.FullRowSelect = True
        TemplateListView.GridLines = True
        TemplateListView.Location = New Point(6, 22)
        TemplateListView.MultiSelect = False
        TemplateListView.Name = "TemplateListView"
        TemplateListView.Size = New Size(591, 424)
        TemplateListView.TabIndex = 0
        TemplateListView.UseCompatibleStateImageBehavior = False
        TemplateListView.View = View.Details
        ' 
        ' ColumnHeader1
        ' 
        ColumnHeader1.Text = "Key"
        ColumnHeader1.Width = 35
        ' 
        ' ColumnHeader2
        ' 
        ColumnHeader2.Text = "Name"
        ColumnHeader2.Width = 50
        ' 
        ' ColumnHeader3
        ' 
        ColumnHeader3.Text = "Dimension"
        ColumnHeader3.Width = 70
        ' 
        ' ColumnHeader5
        ' 
        ColumnHeader5.Text = "Tile Count"
        ColumnHeader5.Width = 70
        ' 
        ' ColumnHeader6
        ' 
        ColumnHeader6.Text = "Tile Size"
        ' 
        ' ColumnHeader7
        ' 
        ColumnHeader7.Text = "Color Mode"
        ColumnHeader7.Width = 75
        ' 
        ' TemplateContextMenuStrip
        ' 
        TemplateContextMenuStrip.Items.AddRange(New ToolStripItem() {NewTemplateToolStripMenuItem, DuplicateTemplateToolStripMenuItem, ToolStripMenuItem3, EditTemplateKeyToolStripMenuItem, EditTemplateNameToolStripMenuItem, EditTemplateDimensionToolStripMenuItem, EditTemplateTileCountToolStripMenuItem, EditTemplateTileSizeToolStripMenuItem, EditTemplateColorModeToolStripMenuItem, ToolStripMenuItem4, RemoveTemplateToolStripMenuItem})
        TemplateContextMenuStrip.Name = "TemplateContextMenuStrip"
        TemplateContextMenuStrip.Size = New Size(217, 214)
        ' 
        ' NewTemplateToolStripMenuItem
        ' 
        NewTemplateToolStripMenuItem.Name = "NewTemplateToolStripMenuItem"
        NewTemplateToolStripMenuItem.ShortcutKeys = CType((Keys.Control Or Keys.N), Keys)
        NewTemplateToolStripMenuItem.Size = New Size(216, 22)
        NewTemplateToolStripMenuItem.Text = "New template"
        ' 
        ' DuplicateTemplateToolStripMenuItem
        ' 
        DuplicateTemplateToolStripMenuItem.Enabled = False
        DuplicateTemplateToolStripMenuItem.Name = "DuplicateTemplateToolStripMenuItem"
        DuplicateTemplateToolStripMenuItem.ShortcutKeys = CType((Keys.Control Or Keys.D), Keys)
        DuplicateTemplateToolStripMenuItem.Size = New Size(216, 22)
        DuplicateTemplateToolStripMenuItem.Text = "Duplicate template"
        ' 
        ' ToolStripMenuItem3
        ' 
        ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        ToolStripMenuItem3.Size = New Size(213, 6)
        ' 
        ' EditTemplateKeyToolStripMenuItem
        ' 
        EditTemplateKeyToolStripMenuItem.Enabled = False
        EditTemplateKeyToolStripMenuItem.Name = "EditTemplateKeyToolStripMenuItem"
        EditTemplateKeyToolStripMenuItem.Size = New Size(216, 22)
        EditTemplateKeyToolStripMenuItem.Text = "Edit template key"
        ' 
        ' EditTemplateNameToolStripMenuItem
        ' 
        EditTemplateNameToolStripMenuItem.Enabled = False
        EditTemplateNameToolStripMenuItem.Name = "EditTemplateNameToolStripMenuItem"
        EditTemplateNameToolStripMenuItem.Size = New Size(216, 22)
        EditTemplateNameToolStripMenuItem.Text = "Edit template name"
        ' 
        ' EditTemplateDimensionToolStripMenuItem
        ' 
        EditTemplateDimensionToolStripMenuItem.Enabled = False
        EditTemplateDimensionToolStripMenuItem.Name = "EditTemplateDimensionToolStripMenuItem"
        EditTemplateDimensionToolStripMenuItem.Size = New Size(216, 22)
        EditTemplateDimensionToolStripMenuItem.Text = "Edit template dimension"
        ' 
        ' EditTemplateTileCountToolStripMenuItem
        ' 
        EditTemplateTileCountToolStripMenuItem.Enabled = False
        EditTemplateTileCountToolStripMenuItem.Name = "EditTemplateTileCountToolStripMenuItem"
        EditTemplateTileCountToolStripMenuItem.Size = New Size(216, 22)
        EditTemplateTileCountToolStripMenuItem.Text = "Edit template tile count"
        ' 
        ' EditTemplateTileSizeToolStripMenuItem
        ' 
        EditTemplateTileSizeToolStripMenuItem.Enabled = False
        EditTemplateTileSizeToolStripMenuItem.Name = "EditTemplateTileSizeToolStripMenuItem"
        EditTemplateTileSizeToolStripMenuItem.Size = New Size(216, 22)
        EditTemplateTileSizeToolStripMenuItem.Text = "Edit template tile size"
        ' 
        ' EditTemplateColorModeToolStripMenuItem
        ' 
        EditTemplateColorModeToolStripMenuItem.Enabled = False
        EditTemplateColorModeToolStripMenuItem.Name = "EditTemplateColorModeToolStripMenuItem"
        EditTemplateColorModeToolStripMenuItem.Size = New Size(216, 22)
        EditTemplateColorModeToolStripMenuItem.Text = "Edit template color mode"
        ' 
        ' ToolStripMenuItem4
        ' 
        ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        ToolStripMenuItem4.Size = New Size(213, 6)
        ' 
        ' RemoveTemplateToolStripMenuItem
        ' 
        RemoveTemplateToolStripMenuItem.Enabled = False
        RemoveTemplateToolStripMenuItem.Name = "RemoveTemplateToolStripMenuItem"
        RemoveTemplateToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        RemoveTemplateToolStripMenuItem.ShortcutKeys = Keys.Delete
        RemoveTemplateToolStripMenuItem.Size = New Size(216, 22)
        RemoveTemplateToolStripMenuItem.Text = "Remove template"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(MoveLayerDownButton)
        GroupBox1.Controls.Add(MoveLayerUpButton)
        GroupBox1.Controls.Add(RemoveLayerButton)
        GroupBox1.Controls.Add(EditLayerDescriptionButton)
        GroupBox1.Controls.Add(EditLayerPartButton)
        GroupBox1.Controls.Add(EditLayerKeyButton)
        GroupBox1.Controls.Add(NewLayerButton)
        GroupBox1.Controls.Add(LayerEditComboBox)
        GroupBox1.Controls.Add(LayerEditTextBox)
        GroupBox1.Controls.Add(LayerOrderListView)
        GroupBox1.Location = New Point(615, 6)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(830, 516)
        GroupBox1.TabIndex = 1
        GroupBox1.TabStop = False
        GroupBox1.Text = "Layer Order"
        ' 
        ' MoveLayerDownButton
        ' 
        MoveLayerDownButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        MoveLayerDownButton.Enabled = False
        MoveLayerDownButton.Location = New Point(749, 206)
        MoveLayerDownButton.Name = "MoveLayerDownButton"
        MoveLayerDownButton.Size = New Size(28, 24)
        MoveLayerDownButton.TabIndex = 12
        MoveLayerDownButton.Text = "↓"
        MoveLayerDownButton.UseVisualStyleBackColor = True
        ' 
        ' MoveLayerUpButton
        ' 
        MoveLayerUpButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        MoveLayerUpButton.Enabled = False
        MoveLayerUpButton.Location = New Point(749, 175)
        MoveLayerUpButton.Name = "MoveLayerUpButton"
        MoveLayerUpButton.Size = New Size(28, 25)
        MoveLayerUpButton.TabIndex = 11
        MoveLayerUpButton.Text = "↑"
        MoveLayerUpButton.UseVisualStyleBackColor = True
        ' 
        ' RemoveLayerButton
        ' 
        RemoveLayerButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        RemoveLayerButton.Enabled = False
        RemoveLayerButton.Location = New Point(749, 485)
        RemoveLayerButton.Name = "RemoveLayerButton"
        RemoveLayerButton.Size = New Size(75, 25)
        RemoveLayerButton.TabIndex = 10
        RemoveLayerButton.Text = "Remove"
        RemoveLayerButton.UseVisualStyleBackColor = True
        ' 
        ' EditLayerDescriptionButton
        ' 
        EditLayerDescriptionButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        EditLayerDescriptionButton.Enabled = False
        EditLayerDescriptionButton.Location = New Point(749, 116)
        EditLayerDescriptionButton.Name = "EditLayerDescriptionButton"
        EditLayerDescriptionButton.Size = New Size(75, 25)
        EditLayerDescriptionButton.TabIndex = 9
        EditLayerDescriptionButton.Text = "Description"
        EditLayerDescriptionButton.UseVisualStyleBackColor = True
        ' 
        ' EditLayerPartButton
        ' 
        EditLayerPartButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        EditLayerPartButton.Enabled = False
        EditLayerPartButton.Location = New Point(749, 84)
        EditLayerPartButton.Name = "EditLayerPartButton"
        EditLayerPartButton.Size = New Size(75, 25)
        EditLayerPartButton.TabIndex = 8
        EditLayerPartButton.Text = "Part"
        EditLayerPartButton.UseVisualStyleBackColor = True
        ' 
        ' EditLayerKeyButton
        ' 
        EditLayerKeyButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        EditLayerKeyButton.Enabled = False
        EditLayerKeyButton.Location = New Point(749, 53)
        EditLayerKeyButton.Name = "EditLayerKeyButton"
        EditLayerKeyButton.Size = New Size(75, 25)
        EditLayerKeyButton.TabIndex = 7
        EditLayerKeyButton.Text = "Key"
        EditLayerKeyButton.UseVisualStyleBackColor = True
        ' 
        ' NewLayerButton
        ' 
        NewLayerButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        NewLayerButton.Location = New Point(749, 22)
        NewLayerButton.Name = "NewLayerButton"
        NewLayerButton.Size = New Size(75, 25)
        NewLayerButton.TabIndex = 6
        NewLayerButton.Text = "New"
        NewLayerButton.UseVisualStyleBackColor = True
        ' 
        ' LayerEditComboBox
        ' 
        LayerEditComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        LayerEditComboBox.FormattingEnabled = True
        LayerEditComboBox.Location = New Point(270, 37)
        LayerEditComboBox.Name = "LayerEditComboBox"
        LayerEditComboBox.Size = New Size(55, 23)
        LayerEditComboBox.TabIndex = 5
        LayerEditComboBox.Visible = False
        ' 
        ' LayerEditTextBox
        ' 
        LayerEditTextBox.BorderStyle = BorderStyle.FixedSingle
        LayerEditTextBox.Location = New Point(194, 37)
        LayerEditTextBox.Multiline = True
        LayerEditTextBox.Name = "LayerEditTextBox"
        LayerEditTextBox.Size = New Size(61, 23)
        LayerEditTextBox.TabIndex = 4
        LayerEditTextBox.Visible = False
        ' 
        ' LayerOrderListView
        ' 
        LayerOrderListView.AllowDrop = True
        LayerOrderListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        LayerOrderListView.Columns.AddRange(New ColumnHeader() {ColumnHeader4, ColumnHeader8, ColumnHeader9})
        LayerOrderListView.ContextMenuStrip = LayerMenuStrip
        LayerOrderListView.FullRowSelect = True
        LayerOrderListView.GridLines = True
        LayerOrderListView.Location = New Point(6, 22)
        LayerOrderListView.MultiSelect = False
        LayerOrderListView.Name = "LayerOrderListView"
        LayerOrderListView.Size = New Size(737, 488)
        LayerOrderListView.TabIndex = 0
        LayerOrderListView.UseCompatibleStateImageBehavior = False
        LayerOrderListView.View = View.Details
        ' 
        ' ColumnHeader4
        ' 
        ColumnHeader4.Text = "Layer"
        ColumnHeader4.Width = 40
        ' 
        ' ColumnHeader8
        ' 
        ColumnHeader8.Text = "Part"
        ColumnHeader8.Width = 40
        ' 
        ' ColumnHeader9
        ' 
        ColumnHeader9.Text = "Description"
        ColumnHeader9.Width = 75
        ' 
        ' LayerMenuStrip
        ' 
        LayerMenuStrip.Items.AddRange(New ToolStripItem() {NewLayerToolStripMenuItem, EditLayerKeyToolStripMenuItem, EditLayerAssociatedPartToolStripMenuItem, EditLayerDescriptionToolStripMenuItem, ToolStripMenuItem1, MoveLayerUpToolStripMenuItem, MoveLayerDownToolStripMenuItem, ToolStripMenuItem2, RemoveLayerToolStripMenuItem})
        LayerMenuStrip.Name = "LayerMenuStrip"
        LayerMenuStrip.Size = New Size(208, 170)
        LayerMenuStrip.Text = "Edit Layer description"
        ' 
        ' NewLayerToolStripMenuItem
        ' 
        NewLayerToolStripMenuItem.Name = "NewLayerToolStripMenuItem"
        NewLayerToolStripMenuItem.ShortcutKeys = CType((Keys.Control Or Keys.N), Keys)
        NewLayerToolStripMenuItem.Size = New Size(207, 22)
        NewLayerToolStripMenuItem.Text = "&New Layer"
        ' 
        ' EditLayerKeyToolStripMenuItem
        ' 
        EditLayerKeyToolStripMenuItem.Enabled = False
        EditLayerKeyToolStripMenuItem.Name = "EditLayerKeyToolStripMenuItem"
        EditLayerKeyToolStripMenuItem.Size = New Size(207, 22)
        EditLayerKeyToolStripMenuItem.Text = "Edit Layer key"
        ' 
        ' EditLayerAssociatedPartToolStripMenuItem
        ' 
        EditLayerAssociatedPartToolStripMenuItem.Enabled = False
        EditLayerAssociatedPartToolStripMenuItem.Name = "EditLayerAssociatedPartToolStripMenuItem"
        EditLayerAssociatedPartToolStripMenuItem.Size = New Size(207, 22)
        EditLayerAssociatedPartToolStripMenuItem.Text = "Edit Layer associated part"
        ' 
        ' EditLayerDescriptionToolStripMenuItem
        ' 
        EditLayerDescriptionToolStripMenuItem.Enabled = False
        EditLayerDescriptionToolStripMenuItem.Name = "EditLayerDescriptionToolStripMenuItem"
        EditLayerDescriptionToolStripMenuItem.Size = New Size(207, 22)
        EditLayerDescriptionToolStripMenuItem.Text = "Edit layer description"
        ' 
        ' ToolStripMenuItem1
        ' 
        ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        ToolStripMenuItem1.Size = New Size(204, 6)
        ' 
        ' MoveLayerUpToolStripMenuItem
        ' 
        MoveLayerUpToolStripMenuItem.Enabled = False
        MoveLayerUpToolStripMenuItem.Name = "MoveLayerUpToolStripMenuItem"
        MoveLayerUpToolStripMenuItem.Size = New Size(207, 22)
        MoveLayerUpToolStripMenuItem.Text = "Move Layer up"
        ' 
        ' MoveLayerDownToolStripMenuItem
        ' 
        MoveLayerDownToolStripMenuItem.Enabled = False
        MoveLayerDownToolStripMenuItem.Name = "MoveLayerDownToolStripMenuItem"
        MoveLayerDownToolStripMenuItem.Size = New Size(207, 22)
        MoveLayerDownToolStripMenuItem.Text = "Move Layer down"
        ' 
        ' ToolStripMenuItem2
        ' 
        ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        ToolStripMenuItem2.Size = New Size(204, 6)
        ' 
        ' RemoveLayerToolStripMenuItem
        ' 
        RemoveLayerToolStripMenuItem.Enabled = False
        RemoveLayerToolStripMenuItem.Name = "RemoveLayerToolStripMenuItem"
        RemoveLayerToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        RemoveLayerToolStripMenuItem.ShortcutKeys = Keys.Delete
        RemoveLayerToolStripMenuItem.Size = New Size(207, 22)
        RemoveLayerToolStripMenuItem.Text = "Remove Layer"
        ' 
        ' TabPage2
        ' 
        TabPage2.Controls.Add(GroupBox4)
        TabPage2.Controls.Add(PreviewPanel)
        TabPage2.Controls.Add(GroupBox3)
        TabPage2.Location = New Point(4, 24)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(1451, 528)
        TabPage2.TabIndex = 1
        TabPage2.Text = "Template configurations"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' GroupBox4
        ' 
        GroupBox4.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        GroupBox4.Controls.Add(AutomaticTemplatePositionButton)
        GroupBox4.Controls.Add(EditExportTemplatePositionButton)
        GroupBox4.Controls.Add(EditAvailableTemplatePositionButton)
        GroupBox4.Controls.Add(AvailableTemplateEditTextBox)
        GroupBox4.Controls.Add(AvailableTemplatesListView)
        GroupBox4.Location = New Point(6, 249)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New Size(626, 270)
        GroupBox4.TabIndex = 10
        GroupBox4.TabStop = False
        GroupBox4.Text = "Associated templates"
        ' 
        ' AutomaticTemplatePositionButton
        ' 
        AutomaticTemplatePositionButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        AutomaticTemplatePositionButton.Enabled = False
        AutomaticTemplatePositionButton.Location = New Point(121, 236)
        AutomaticTemplatePositionButton.Name = "AutomaticTemplatePositionButton"
        AutomaticTemplatePositionButton.Size = New Size(190, 25)
        AutomaticTemplatePositionButton.TabIndex = 9
        AutomaticTemplatePositionButton.Text = "Automatically adjust position"
        AutomaticTemplatePositionButton.UseVisualStyleBackColor = True
        ' 
        ' EditExportTemplatePositionButton
        ' 
        EditExportTemplatePositionButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditExportTemplatePositionButton.Enabled = False
        EditExportTemplatePositionButton.Location = New Point(317, 236)
        EditExportTemplatePositionButton.Name = "EditExportTemplatePositionButton"
        EditExportTemplatePositionButton.Size = New Size(140, 25)
        EditExportTemplatePositionButton.TabIndex = 8
        EditExportTemplatePositionButton.Text = "Edit exports per file"
        EditExportTemplatePositionButton.UseVisualStyleBackColor = True
        ' 
        ' EditAvailableTemplatePositionButton
        ' 
        EditAvailableTemplatePositionButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditAvailableTemplatePositionButton.Enabled = False
        EditAvailableTemplatePositionButton.Location = New Point(8, 236)
        EditAvailableTemplatePositionButton.Name = "EditAvailableTemplatePositionButton"
        EditAvailableTemplatePositionButton.Size = New Size(107, 25)
        EditAvailableTemplatePositionButton.TabIndex = 7
        EditAvailableTemplatePositionButton.Text = "Edit position"
        EditAvailableTemplatePositionButton.UseVisualStyleBackColor = True
        ' 
        ' AvailableTemplateEditTextBox
        ' 
        AvailableTemplateEditTextBox.BorderStyle = BorderStyle.FixedSingle
        AvailableTemplateEditTextBox.Location = New Point(250, 31)
        AvailableTemplateEditTextBox.MaxLength = 255
        AvailableTemplateEditTextBox.Multiline = True
        AvailableTemplateEditTextBox.Name = "AvailableTemplateEditTextBox"
        AvailableTemplateEditTextBox.Size = New Size(61, 23)
        AvailableTemplateEditTextBox.TabIndex = 5
        AvailableTemplateEditTextBox.Visible = False
        ' 
        ' AvailableTemplatesListView
        ' 
        AvailableTemplatesListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        AvailableTemplatesListView.CheckBoxes = True
        AvailableTemplatesListView.Columns.AddRange(New ColumnHeader() {ColumnHeader13, ColumnHeader14, ColumnHeader15})
        AvailableTemplatesListView.ContextMenuStrip = AvailableTemplateContextMenuStrip
        AvailableTemplatesListView.FullRowSelect = True
        AvailableTemplatesListView.GridLines = True
        AvailableTemplatesListView.Location = New Point(8, 22)
        AvailableTemplatesListView.MultiSelect = False
        AvailableTemplatesListView.Name = "AvailableTemplatesListView"
        AvailableTemplatesListView.Size = New Size(612, 208)
        AvailableTemplatesListView.TabIndex = 2
        AvailableTemplatesListView.UseCompatibleStateImageBehavior = False
        AvailableTemplatesListView.View = View.Details
        ' 
        ' ColumnHeader13
        ' 
        ColumnHeader13.Text = "Template"
        ' 
        ' ColumnHeader14
        ' 
        ColumnHeader14.Text = "Position"
        ' 
        ' ColumnHeader15
        ' 
        ColumnHeader15.Text = "Export per file"
        ColumnHeader15.Width = 90
        ' 
        ' AvailableTemplateContextMenuStrip
        ' 
        AvailableTemplateContextMenuStrip.Items.AddRange(New ToolStripItem() {AddToTemplateConfigurationToolStripMenuItem, RemoveFromTemplateConfigurationToolStripMenuItem, ToolStripMenuItem7, ManuallyEditTemplatePositionToolStripMenuItem, AutomaticallyRepositionTemplateToolStripMenuItem, EditTemplateNumberOfExportedSpritesetsToolStripMenuItem})
        AvailableTemplateContextMenuStrip.Name = "AvailableTemplateContextMenuStrip"
        AvailableTemplateContextMenuStrip.Size = New Size(306, 120)
        ' 
        ' AddToTemplateConfigurationToolStripMenuItem
        ' 
        AddToTemplateConfigurationToolStripMenuItem.Name = "AddToTemplateConfigurationToolStripMenuItem"
        AddToTemplateConfigurationToolStripMenuItem.Size = New Size(305, 22)
        AddToTemplateConfigurationToolStripMenuItem.Text = "Add to template configuration"
        ' 
        ' RemoveFromTemplateConfigurationToolStripMenuItem
        ' 
        RemoveFromTemplateConfigurationToolStripMenuItem.Name = "RemoveFromTemplateConfigurationToolStripMenuItem"
        RemoveFromTemplateConfigurationToolStripMenuItem.Size = New Size(305, 22)
        RemoveFromTemplateConfigurationToolStripMenuItem.Text = "Remove from template configuration"
        ' 
        ' ToolStripMenuItem7
        ' 
        ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        ToolStripMenuItem7.Size = New Size(302, 6)
        ' 
        ' ManuallyEditTemplatePositionToolStripMenuItem
        ' 
        ManuallyEditTemplatePositionToolStripMenuItem.Enabled = False
        ManuallyEditTemplatePositionToolStripMenuItem.Name = "ManuallyEditTemplatePositionToolStripMenuItem"
        ManuallyEditTemplatePositionToolStripMenuItem.Size = New Size(305, 22)
        ManuallyEditTemplatePositionToolStripMenuItem.Text = "Manually edit template position"
        ' 
        ' AutomaticallyRepositionTemplateToolStripMenuItem
        ' 
        AutomaticallyRepositionTemplateToolStripMenuItem.Enabled = False
        AutomaticallyRepositionTemplateToolStripMenuItem.Name = "AutomaticallyRepositionTemplateToolStripMenuItem"
        AutomaticallyRepositionTemplateToolStripMenuItem.Size = New Size(305, 22)
        AutomaticallyRepositionTemplateToolStripMenuItem.Text = "Automatically reposition template"
        ' 
        ' EditTemplateNumberOfExportedSpritesetsToolStripMenuItem
        ' 
        EditTemplateNumberOfExportedSpritesetsToolStripMenuItem.Enabled = False
        EditTemplateNumberOfExportedSpritesetsToolStripMenuItem.Name = "EditTemplateNumberOfExportedSpritesetsToolStripMenuItem"
        EditTemplateNumberOfExportedSpritesetsToolStripMenuItem.Size = New Size(305, 22)
        EditTemplateNumberOfExportedSpritesetsToolStripMenuItem.Text = "Edit template number of exported spritesets"
        ' 
        ' PreviewPanel
        ' 
        PreviewPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        PreviewPanel.AutoScroll = True
        PreviewPanel.BorderStyle = BorderStyle.FixedSingle
        PreviewPanel.Controls.Add(PreviewPictureBox)
        PreviewPanel.Location = New Point(638, 6)
        PreviewPanel.Name = "PreviewPanel"
        PreviewPanel.Size = New Size(807, 505)
        PreviewPanel.TabIndex = 3
        ' 
        ' PreviewPictureBox
        ' 
        PreviewPictureBox.Location = New Point(2, 2)
        PreviewPictureBox.Name = "PreviewPictureBox"
        PreviewPictureBox.Size = New Size(406, 278)
        PreviewPictureBox.TabIndex = 0
        PreviewPictureBox.TabStop = False
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(RemoveConfigurationButton)
        GroupBox3.Controls.Add(EditConfigurationDescriptionButton)
        GroupBox3.Controls.Add(EditConfigurationNameButton)
        GroupBox3.Controls.Add(EditConfigurationKeyButton)
        GroupBox3.Controls.Add(DuplicateConfigurationButton)
        GroupBox3.Controls.Add(NewConfigurationButton)
        GroupBox3.Controls.Add(TemplateConfigurationEditTextBox)
        GroupBox3.Controls.Add(TemplateConfigurationListView)
        GroupBox3.Location = New Point(8, 6)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(624, 238)
        GroupBox3.TabIndex = 6
        GroupBox3.TabStop = False
        GroupBox3.Text = "Configuration"
        ' 
        ' RemoveConfigurationButton
        ' 
        RemoveConfigurationButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        RemoveConfigurationButton.Enabled = False
        RemoveConfigurationButton.Location = New Point(533, 202)
        RemoveConfigurationButton.Name = "RemoveConfigurationButton"
        RemoveConfigurationButton.Size = New Size(85, 25)
        RemoveConfigurationButton.TabIndex = 10
        RemoveConfigurationButton.Text = "Remove"
        RemoveConfigurationButton.UseVisualStyleBackColor = True
        ' 
        ' EditConfigurationDescriptionButton
        ' 
        EditConfigurationDescriptionButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditConfigurationDescriptionButton.Enabled = False
        EditConfigurationDescriptionButton.Location = New Point(406, 202)
        EditConfigurationDescriptionButton.Name = "EditConfigurationDescriptionButton"
        EditConfigurationDescriptionButton.Size = New Size(85, 25)
        EditConfigurationDescriptionButton.TabIndex = 9
        EditConfigurationDescriptionButton.Text = "Description"
        EditConfigurationDescriptionButton.UseVisualStyleBackColor = True
        ' 
        ' EditConfigurationNameButton
        ' 
        EditConfigurationNameButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditConfigurationNameButton.Enabled = False
        EditConfigurationNameButton.Location = New Point(315, 202)
        EditConfigurationNameButton.Name = "EditConfigurationNameButton"
        EditConfigurationNameButton.Size = New Size(85, 25)
        EditConfigurationNameButton.TabIndex = 8
        EditConfigurationNameButton.Text = "Name"
        EditConfigurationNameButton.UseVisualStyleBackColor = True
        ' 
        ' EditConfigurationKeyButton
        ' 
        EditConfigurationKeyButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        EditConfigurationKeyButton.Enabled = False
        EditConfigurationKeyButton.Location = New Point(224, 202)
        EditConfigurationKeyButton.Name = "EditConfigurationKeyButton"
        EditConfigurationKeyButton.Size = New Size(85, 25)
        EditConfigurationKeyButton.TabIndex = 7
        EditConfigurationKeyButton.Text = "Key"
        EditConfigurationKeyButton.UseVisualStyleBackColor = True
        ' 
        ' DuplicateConfigurationButton
        ' 
        DuplicateConfigurationButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        DuplicateConfigurationButton.Enabled = False
        DuplicateConfigurationButton.Location = New Point(97, 202)
        DuplicateConfigurationButton.Name = "DuplicateConfigurationButton"
        DuplicateConfigurationButton.Size = New Size(85, 25)
        DuplicateConfigurationButton.TabIndex = 6
        DuplicateConfigurationButton.Text = "Duplicate"
        DuplicateConfigurationButton.UseVisualStyleBackColor = True
        ' 
        ' NewConfigurationButton
        ' 
        NewConfigurationButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        NewConfigurationButton.Location = New Point(6, 202)
        NewConfigurationButton.Name = "NewConfigurationButton"
        NewConfigurationButton.Size = New Size(85, 25)
        NewConfigurationButton.TabIndex = 5
        NewConfigurationButton.Text = "New"
        NewConfigurationButton.UseVisualStyleBackColor = True
        ' 
        ' TemplateConfigurationEditTextBox
        ' 
        TemplateConfigurationEditTextBox.BorderStyle = BorderStyle.FixedSingle
        TemplateConfigurationEditTextBox.Location = New Point(381, 34)
        TemplateConfigurationEditTextBox.MaxLength = 255
        TemplateConfigurationEditTextBox.Multiline = True
        TemplateConfigurationEditTextBox.Name = "TemplateConfigurationEditTextBox"
        TemplateConfigurationEditTextBox.Size = New Size(61, 23)
        TemplateConfigurationEditTextBox.TabIndex = 4
        TemplateConfigurationEditTextBox.Visible = False
        ' 
        ' TemplateConfigurationListView
        ' 
        TemplateConfigurationListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TemplateConfigurationListView.Columns.AddRange(New ColumnHeader() {ColumnHeader10, ColumnHeader11, ColumnHeader12})
        TemplateConfigurationListView.ContextMenuStrip = TemplateConfigurationContextMenuStrip
        TemplateConfigurationListView.FullRowSelect = True
        TemplateConfigurationListView.GridLines = True
        TemplateConfigurationListView.Location = New Point(6, 22)
        TemplateConfigurationListView.MultiSelect = False
        TemplateConfigurationListView.Name = "TemplateConfigurationListView"
        TemplateConfigurationListView.Size = New Size(612, 174)
        TemplateConfigurationListView.TabIndex = 1
        TemplateConfigurationListView.UseCompatibleStateImageBehavior = False
        TemplateConfigurationListView.View = View.Details
        ' 
        ' ColumnHeader10
        ' 
        ColumnHeader10.Text = "Key"
        ' 
        ' ColumnHeader11
        ' 
        ColumnHeader11.Text = "Name"
        ' 
        ' ColumnHeader12
        ' 
        ColumnHeader12.Text = "Description"
        ' 
        ' TemplateConfigurationContextMenuStrip
        ' 
        TemplateConfigurationContextMenuStrip.Items.AddRange(New ToolStripItem() {NewTemplateConfigurationToolStripMenuItem, DuplicateTemplateConfigurationToolStripMenuItem, ToolStripMenuItem5, EditTemplateConfigurationKeyToolStripMenuItem, EditTemplateConfigurationNameToolStripMenuItem, EditTemplateConfigurationDescriptionToolStripMenuItem, ToolStripMenuItem6, RemoveTemplateConfigurationToolStripMenuItem})
        TemplateConfigurationContextMenuStrip.Name = "TemplateConfigurationContextMenuStrip"
        TemplateConfigurationContextMenuStrip.Size = New Size(292, 148)
        ' 
        ' NewTemplateConfigurationToolStripMenuItem
        ' 
        NewTemplateConfigurationToolStripMenuItem.Name = "NewTemplateConfigurationToolStripMenuItem"
        NewTemplateConfigurationToolStripMenuItem.ShortcutKeys = CType((Keys.Control Or Keys.N), Keys)
        NewTemplateConfigurationToolStripMenuItem.Size = New Size(291, 22)
        NewTemplateConfigurationToolStripMenuItem.Text = "New template configuration"
        ' 
        ' DuplicateTemplateConfigurationToolStripMenuItem
        ' 
        DuplicateTemplateConfigurationToolStripMenuItem.Enabled = False
        DuplicateTemplateConfigurationToolStripMenuItem.Name = "DuplicateTemplateConfigurationToolStripMenuItem"
        DuplicateTemplateConfigurationToolStripMenuItem.ShortcutKeys = CType((Keys.Control Or Keys.D), Keys)
        DuplicateTemplateConfigurationToolStripMenuItem.Size = New Size(291, 22)
        DuplicateTemplateConfigurationToolStripMenuItem.Text = "Duplicate template configuration"
        ' 
        ' ToolStripMenuItem5
        ' 
        ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        ToolStripMenuItem5.Size = New Size(288, 6)
        ' 
        ' EditTemplateConfigurationKeyToolStripMenuItem
        ' 
        EditTemplateConfigurationKeyToolStripMenuItem.Enabled = False
        EditTemplateConfigurationKeyToolStripMenuItem.Name = "EditTemplateConfigurationKeyToolStripMenuItem"
        EditTemplateConfigurationKeyToolStripMenuItem.Size = New Size(291, 22)
        EditTemplateConfigurationKeyToolStripMenuItem.Text = "Edit template configuration key"
        ' 
        ' EditTemplateConfigurationNameToolStripMenuItem
        ' 
        EditTemplateConfigurationNameToolStripMenuItem.Enabled = False
        EditTemplateConfigurationNameToolStripMenuItem.Name = "EditTemplateConfigurationNameToolStripMenuItem"
        EditTemplateConfigurationNameToolStripMenuItem.Size = New Size(291, 22)
        EditTemplateConfigurationNameToolStripMenuItem.Text = "Edit template configuration name"
        ' 
        ' EditTemplateConfigurationDescriptionToolStripMenuItem
        ' 
        EditTemplateConfigurationDescriptionToolStripMenuItem.Enabled = False
        EditTemplateConfigurationDescriptionToolStripMenuItem.Name = "EditTemplateConfigurationDescriptionToolStripMenuItem"
        EditTemplateConfigurationDescriptionToolStripMenuItem.Size = New Size(291, 22)
        EditTemplateConfigurationDescriptionToolStripMenuItem.Text = "Edit template configuration description"
        ' 
        ' ToolStripMenuItem6
        ' 
        ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        ToolStripMenuItem6.Size = New Size(288, 6)
        ' 
        ' RemoveTemplateConfigurationToolStripMenuItem
        ' 
        RemoveTemplateConfigurationToolStripMenuItem.Enabled = False
        RemoveTemplateConfigurationToolStripMenuItem.Name = "RemoveTemplateConfigurationToolStripMenuItem"
        RemoveTemplateConfigurationToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        RemoveTemplateConfigurationToolStripMenuItem.ShortcutKeys = Keys.Delete
        RemoveTemplateConfigurationToolStripMenuItem.Size = New Size(291, 22)
        RemoveTemplateConfigurationToolStripMenuItem.Text = "Remove template configuration"
        ' 
        ' WarningButton
        ' 
        WarningButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        WarningButton.Enabled = False
        WarningButton.Location = New Point(1356, 80)
        WarningButton.Name = "WarningButton"
        WarningButton.Size = New Size(112, 26)
        WarningButton.TabIndex = 11
        WarningButton.Text = "Warnings (0)"
        WarningButton.UseVisualStyleBackColor = True
        ' 
        ' RemovalConfirmationCheckBox
        ' 
        RemovalConfirmationCheckBox.AutoSize = True
        RemovalConfirmationCheckBox.Checked = True
        RemovalConfirmationCheckBox.CheckState = CheckState.Checked
        RemovalConfirmationCheckBox.Location = New Point(13, 85)
        RemovalConfirmationCheckBox.Name = "RemovalConfirmationCheckBox"
        RemovalConfirmationCheckBox.Size = New Size(218, 19)
        RemovalConfirmationCheckBox.TabIndex = 10
        RemovalConfirmationCheckBox.Text = "Ask for confirmation before deletion"
        RemovalConfirmationCheckBox.UseVisualStyleBackColor = True
        ' 
        ' ApplyButton
        ' 
        ApplyButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ApplyButton.Location = New Point(1346, 672)
        ApplyButton.Name = "ApplyButton"
        ApplyButton.Size = New Size(126, 27)
        ApplyButton.TabIndex = 13
        ApplyButton.Text = "Apply and Close"
        ApplyButton.UseVisualStyleBackColor = True
        ' 
        ' ButtonCancel
        ' 
        ButtonCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ButtonCancel.Location = New Point(1214, 672)
        ButtonCancel.Name = "ButtonCancel"
        ButtonCancel.Size = New Size(126, 27)
        ButtonCancel.TabIndex = 12
        ButtonCancel.Text = "Cancel and Close"
        ButtonCancel.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Label1.Location = New Point(13, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(1459, 73)
        Label1.TabIndex = 3
        Label1.Text = resources.GetString("Label1.Text")
        ' 
        ' DatabaseTemplatesForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1484, 711)
        Controls.Add(ApplyButton)
        Controls.Add(ButtonCancel)
        Controls.Add(WarningButton)
        Controls.Add(RemovalConfirmationCheckBox)
        Controls.Add(TabControl1)
        Controls.Add(Label1)
        Name = "DatabaseTemplatesForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "RPG Maker Extended Generator - Templates"
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        TemplateContextMenuStrip.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        LayerMenuStrip.ResumeLayout(False)
        TabPage2.ResumeLayout(False)
        GroupBox4.ResumeLayout(False)
        GroupBox4.PerformLayout()
        AvailableTemplateContextMenuStrip.ResumeLayout(False)
        PreviewPanel.ResumeLayout(False)
        CType(PreviewPictureBox, ComponentModel.ISupportInitialize).EndInit()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        TemplateConfigurationContextMenuStrip.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
