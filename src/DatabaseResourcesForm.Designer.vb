Partial Class DatabaseResourcesForm
    Inherits System.Windows.Forms.Form

    'NOTE: THE FOLLOWING PROCEDURE IS REQUIRED BY THE WINDOWS FORM DESIGNER
    'IT CAN BE MODIFIED USING THE WINDOWS FORM DESIGNER.  
    'DO NOT MODIFY IT USING THE CODE EDITOR.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseResourcesForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.IconPictureBox = New System.Windows.Forms.PictureBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.NotesTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.AuthorsTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TagsTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CategoriesListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ResourcesGroupBox = New System.Windows.Forms.GroupBox()
        Me.ResourceMultilineEditTextBox = New System.Windows.Forms.TextBox()
        Me.ResourceEditComboBox = New System.Windows.Forms.ComboBox()
        Me.ResourceEditTextBox = New System.Windows.Forms.TextBox()
        Me.FilterNewCheckBox = New System.Windows.Forms.CheckBox()
        Me.RemoveResourceButton = New System.Windows.Forms.Button()
        Me.DuplicateResourceButton = New System.Windows.Forms.Button()
        Me.NewResourceButton = New System.Windows.Forms.Button()
        Me.SearchResourceTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FilterTagComboBox = New System.Windows.Forms.ComboBox()
        Me.FilterAuthorComboBox = New System.Windows.Forms.ComboBox()
        Me.FilterPartComboBox = New System.Windows.Forms.ComboBox()
        Me.FilterCategoryComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ResourcesListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ResourcesContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewResourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DuplicateResourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditResourceIconToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditResourceKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditResourcePartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveResourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.FileNotesTextBox = New System.Windows.Forms.TextBox()
        Me.PreviewPanel = New System.Windows.Forms.Panel()
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.RemoveResourceFileButton = New System.Windows.Forms.Button()
        Me.DuplicateResourceFileButton = New System.Windows.Forms.Button()
        Me.NewResourceFileButton = New System.Windows.Forms.Button()
        Me.FileEditComboBox = New System.Windows.Forms.ComboBox()
        Me.FileEditTextBox = New System.Windows.Forms.TextBox()
        Me.FilesListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FilesContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DuplicateFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditFilePictureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditFileKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditFileTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditFileLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditFileTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditFileNumberToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditFileMaskColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.RemovalConfirmationCheckBox = New System.Windows.Forms.CheckBox()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ListViewTimer = New System.Windows.Forms.Timer(Me.components)
        Me.WarningButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ResourcesGroupBox.SuspendLayout()
        Me.ResourcesContextMenuStrip.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.PreviewPanel.SuspendLayout()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.FilesContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(14, 83)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1242, 695)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1234, 667)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Edit resources"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ResourcesGroupBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox8)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox7)
        Me.SplitContainer1.Size = New System.Drawing.Size(1228, 661)
        Me.SplitContainer1.SplitterDistance = 633
        Me.SplitContainer1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 421)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(615, 235)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Resource properties"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.IconPictureBox)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 15)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(102, 113)
        Me.GroupBox6.TabIndex = 5
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Icon"
        '
        'IconPictureBox
        '
        Me.IconPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IconPictureBox.Enabled = False
        Me.IconPictureBox.Location = New System.Drawing.Point(19, 29)
        Me.IconPictureBox.Name = "IconPictureBox"
        Me.IconPictureBox.Size = New System.Drawing.Size(64, 64)
        Me.IconPictureBox.TabIndex = 0
        Me.IconPictureBox.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.NotesTextBox)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 134)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(599, 95)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Notes"
        '
        'NotesTextBox
        '
        Me.NotesTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NotesTextBox.Enabled = False
        Me.NotesTextBox.Location = New System.Drawing.Point(10, 19)
        Me.NotesTextBox.Multiline = True
        Me.NotesTextBox.Name = "NotesTextBox"
        Me.NotesTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.NotesTextBox.Size = New System.Drawing.Size(584, 68)
        Me.NotesTextBox.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.AuthorsTextBox)
        Me.GroupBox4.Location = New System.Drawing.Point(414, 15)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(195, 113)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Authors"
        '
        'AuthorsTextBox
        '
        Me.AuthorsTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AuthorsTextBox.Enabled = False
        Me.AuthorsTextBox.Location = New System.Drawing.Point(7, 25)
        Me.AuthorsTextBox.Multiline = True
        Me.AuthorsTextBox.Name = "AuthorsTextBox"
        Me.AuthorsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.AuthorsTextBox.Size = New System.Drawing.Size(181, 78)
        Me.AuthorsTextBox.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TagsTextBox)
        Me.GroupBox3.Location = New System.Drawing.Point(272, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(136, 113)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Tags"
        '
        'TagsTextBox
        '
        Me.TagsTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TagsTextBox.Enabled = False
        Me.TagsTextBox.Location = New System.Drawing.Point(6, 24)
        Me.TagsTextBox.Multiline = True
        Me.TagsTextBox.Name = "TagsTextBox"
        Me.TagsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TagsTextBox.Size = New System.Drawing.Size(127, 79)
        Me.TagsTextBox.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CategoriesListView)
        Me.GroupBox2.Location = New System.Drawing.Point(116, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(139, 113)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Categories"
        '
        'CategoriesListView
        '
        Me.CategoriesListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CategoriesListView.CheckBoxes = True
        Me.CategoriesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.CategoriesListView.Enabled = False
        Me.CategoriesListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.CategoriesListView.Location = New System.Drawing.Point(6, 22)
        Me.CategoriesListView.Name = "CategoriesListView"
        Me.CategoriesListView.Size = New System.Drawing.Size(123, 85)
        Me.CategoriesListView.TabIndex = 0
        Me.CategoriesListView.UseCompatibleStateImageBehavior = False
        Me.CategoriesListView.View = System.Windows.Forms.View.Details
        '
        'ResourcesGroupBox
        '
        Me.ResourcesGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResourcesGroupBox.Controls.Add(Me.ResourceMultilineEditTextBox)
        Me.ResourcesGroupBox.Controls.Add(Me.ResourceEditComboBox)
        Me.ResourcesGroupBox.Controls.Add(Me.ResourceEditTextBox)
        Me.ResourcesGroupBox.Controls.Add(Me.FilterNewCheckBox)
        Me.ResourcesGroupBox.Controls.Add(Me.RemoveResourceButton)
        Me.ResourcesGroupBox.Controls.Add(Me.DuplicateResourceButton)
        Me.ResourcesGroupBox.Controls.Add(Me.NewResourceButton)
        Me.ResourcesGroupBox.Controls.Add(Me.SearchResourceTextBox)
        Me.ResourcesGroupBox.Controls.Add(Me.Label2)
        Me.ResourcesGroupBox.Controls.Add(Me.FilterTagComboBox)
        Me.ResourcesGroupBox.Controls.Add(Me.FilterAuthorComboBox)
        Me.ResourcesGroupBox.Controls.Add(Me.FilterPartComboBox)
        Me.ResourcesGroupBox.Controls.Add(Me.FilterCategoryComboBox)
        Me.ResourcesGroupBox.Controls.Add(Me.Label1)
        Me.ResourcesGroupBox.Controls.Add(Me.ResourcesListView)
        Me.ResourcesGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.ResourcesGroupBox.Name = "ResourcesGroupBox"
        Me.ResourcesGroupBox.Size = New System.Drawing.Size(615, 407)
        Me.ResourcesGroupBox.TabIndex = 0
        Me.ResourcesGroupBox.TabStop = False
        Me.ResourcesGroupBox.Text = "Resources"
        '
        'ResourceMultilineEditTextBox
        '
        Me.ResourceMultilineEditTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ResourceMultilineEditTextBox.Location = New System.Drawing.Point(475, 90)
        Me.ResourceMultilineEditTextBox.Multiline = True
        Me.ResourceMultilineEditTextBox.Name = "ResourceMultilineEditTextBox"
        Me.ResourceMultilineEditTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ResourceMultilineEditTextBox.Size = New System.Drawing.Size(61, 23)
        Me.ResourceMultilineEditTextBox.TabIndex = 14
        Me.ResourceMultilineEditTextBox.Visible = False
        Me.ResourceMultilineEditTextBox.WordWrap = False
        '
        'ResourceEditComboBox
        '
        Me.ResourceEditComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResourceEditComboBox.FormattingEnabled = True
        Me.ResourceEditComboBox.Location = New System.Drawing.Point(414, 90)
        Me.ResourceEditComboBox.Name = "ResourceEditComboBox"
        Me.ResourceEditComboBox.Size = New System.Drawing.Size(55, 23)
        Me.ResourceEditComboBox.TabIndex = 13
        Me.ResourceEditComboBox.Visible = False
        '
        'ResourceEditTextBox
        '
        Me.ResourceEditTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ResourceEditTextBox.Location = New System.Drawing.Point(313, 90)
        Me.ResourceEditTextBox.Multiline = True
        Me.ResourceEditTextBox.Name = "ResourceEditTextBox"
        Me.ResourceEditTextBox.Size = New System.Drawing.Size(61, 23)
        Me.ResourceEditTextBox.TabIndex = 12
        Me.ResourceEditTextBox.Visible = False
        '
        'FilterNewCheckBox
        '
        Me.FilterNewCheckBox.AutoSize = True
        Me.FilterNewCheckBox.Location = New System.Drawing.Point(452, 24)
        Me.FilterNewCheckBox.Name = "FilterNewCheckBox"
        Me.FilterNewCheckBox.Size = New System.Drawing.Size(76, 19)
        Me.FilterNewCheckBox.TabIndex = 11
        Me.FilterNewCheckBox.Text = "Only new"
        Me.FilterNewCheckBox.UseVisualStyleBackColor = True
        '
        'RemoveResourceButton
        '
        Me.RemoveResourceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveResourceButton.Location = New System.Drawing.Point(517, 373)
        Me.RemoveResourceButton.Name = "RemoveResourceButton"
        Me.RemoveResourceButton.Size = New System.Drawing.Size(90, 25)
        Me.RemoveResourceButton.TabIndex = 10
        Me.RemoveResourceButton.Text = "Remove"
        Me.RemoveResourceButton.UseVisualStyleBackColor = True
        '
        'DuplicateResourceButton
        '
        Me.DuplicateResourceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DuplicateResourceButton.Location = New System.Drawing.Point(101, 373)
        Me.DuplicateResourceButton.Name = "DuplicateResourceButton"
        Me.DuplicateResourceButton.Size = New System.Drawing.Size(90, 25)
        Me.DuplicateResourceButton.TabIndex = 9
        Me.DuplicateResourceButton.Text = "Duplicate"
        Me.DuplicateResourceButton.UseVisualStyleBackColor = True
        '
        'NewResourceButton
        '
        Me.NewResourceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewResourceButton.Location = New System.Drawing.Point(5, 373)
        Me.NewResourceButton.Name = "NewResourceButton"
        Me.NewResourceButton.Size = New System.Drawing.Size(90, 25)
        Me.NewResourceButton.TabIndex = 8
        Me.NewResourceButton.Text = "New"
        Me.NewResourceButton.UseVisualStyleBackColor = True
        '
        'SearchResourceTextBox
        '
        Me.SearchResourceTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchResourceTextBox.Location = New System.Drawing.Point(54, 51)
        Me.SearchResourceTextBox.Name = "SearchResourceTextBox"
        Me.SearchResourceTextBox.Size = New System.Drawing.Size(555, 23)
        Me.SearchResourceTextBox.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Search"
        '
        'FilterTagComboBox
        '
        Me.FilterTagComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FilterTagComboBox.FormattingEnabled = True
        Me.FilterTagComboBox.Location = New System.Drawing.Point(266, 22)
        Me.FilterTagComboBox.Name = "FilterTagComboBox"
        Me.FilterTagComboBox.Size = New System.Drawing.Size(87, 23)
        Me.FilterTagComboBox.TabIndex = 5
        '
        'FilterAuthorComboBox
        '
        Me.FilterAuthorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FilterAuthorComboBox.FormattingEnabled = True
        Me.FilterAuthorComboBox.Location = New System.Drawing.Point(359, 22)
        Me.FilterAuthorComboBox.Name = "FilterAuthorComboBox"
        Me.FilterAuthorComboBox.Size = New System.Drawing.Size(87, 23)
        Me.FilterAuthorComboBox.TabIndex = 4
        '
        'FilterPartComboBox
        '
        Me.FilterPartComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FilterPartComboBox.FormattingEnabled = True
        Me.FilterPartComboBox.Location = New System.Drawing.Point(173, 22)
        Me.FilterPartComboBox.Name = "FilterPartComboBox"
        Me.FilterPartComboBox.Size = New System.Drawing.Size(87, 23)
        Me.FilterPartComboBox.TabIndex = 3
        '
        'FilterCategoryComboBox
        '
        Me.FilterCategoryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FilterCategoryComboBox.FormattingEnabled = True
        Me.FilterCategoryComboBox.Location = New System.Drawing.Point(53, 22)
        Me.FilterCategoryComboBox.Name = "FilterCategoryComboBox"
        Me.FilterCategoryComboBox.Size = New System.Drawing.Size(114, 23)
        Me.FilterCategoryComboBox.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Filters:"
        '
        'ResourcesListView
        '
        Me.ResourcesListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResourcesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.ResourcesListView.ContextMenuStrip = Me.ResourcesContextMenuStrip
        Me.ResourcesListView.FullRowSelect = True
        Me.ResourcesListView.GridLines = True
        Me.ResourcesListView.Location = New System.Drawing.Point(6, 80)
        Me.ResourcesListView.Name = "ResourcesListView"
        Me.ResourcesListView.Size = New System.Drawing.Size(603, 285)
        Me.ResourcesListView.TabIndex = 0
        Me.ResourcesListView.UseCompatibleStateImageBehavior = False
        Me.ResourcesListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Key"
        Me.ColumnHeader1.Width = 35
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Categories"
        Me.ColumnHeader2.Width = 70
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Part"
        Me.ColumnHeader3.Width = 35
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Tags"
        Me.ColumnHeader4.Width = 35
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Authors"
        Me.ColumnHeader5.Width = 55
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Notes"
        Me.ColumnHeader6.Width = 45
        '
        'ResourcesContextMenuStrip
        '
        Me.ResourcesContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewResourceToolStripMenuItem, Me.DuplicateResourceToolStripMenuItem, Me.ToolStripMenuItem3, Me.EditResourceIconToolStripMenuItem, Me.EditResourceKeyToolStripMenuItem, Me.EditResourcePartToolStripMenuItem, Me.ToolStripMenuItem4, Me.RemoveResourceToolStripMenuItem})
        Me.ResourcesContextMenuStrip.Name = "ResourcesContextMenuStrip"
        Me.ResourcesContextMenuStrip.Size = New System.Drawing.Size(221, 148)
        '
        'NewResourceToolStripMenuItem
        '
        Me.NewResourceToolStripMenuItem.Name = "NewResourceToolStripMenuItem"
        Me.NewResourceToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewResourceToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.NewResourceToolStripMenuItem.Text = "New resource"
        '
        'DuplicateResourceToolStripMenuItem
        '
        Me.DuplicateResourceToolStripMenuItem.Enabled = False
        Me.DuplicateResourceToolStripMenuItem.Name = "DuplicateResourceToolStripMenuItem"
        Me.DuplicateResourceToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.DuplicateResourceToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.DuplicateResourceToolStripMenuItem.Text = "Duplicate resource"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(217, 6)
        '
        'EditResourceIconToolStripMenuItem
        '
        Me.EditResourceIconToolStripMenuItem.Enabled = False
        Me.EditResourceIconToolStripMenuItem.Name = "EditResourceIconToolStripMenuItem"
        Me.EditResourceIconToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.EditResourceIconToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.EditResourceIconToolStripMenuItem.Text = "Edit resource icon..."
        '
        'EditResourceKeyToolStripMenuItem
        '
        Me.EditResourceKeyToolStripMenuItem.Enabled = False
        Me.EditResourceKeyToolStripMenuItem.Name = "EditResourceKeyToolStripMenuItem"
        Me.EditResourceKeyToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.EditResourceKeyToolStripMenuItem.Text = "Edit resource key"
        '
        'EditResourcePartToolStripMenuItem
        '
        Me.EditResourcePartToolStripMenuItem.Enabled = False
        Me.EditResourcePartToolStripMenuItem.Name = "EditResourcePartToolStripMenuItem"
        Me.EditResourcePartToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.EditResourcePartToolStripMenuItem.Text = "Edit resource part"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(217, 6)
        '
        'RemoveResourceToolStripMenuItem
        '
        Me.RemoveResourceToolStripMenuItem.Enabled = False
        Me.RemoveResourceToolStripMenuItem.Name = "RemoveResourceToolStripMenuItem"
        Me.RemoveResourceToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.RemoveResourceToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.RemoveResourceToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.RemoveResourceToolStripMenuItem.Text = "Remove resource"
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.Controls.Add(Me.GroupBox9)
        Me.GroupBox8.Controls.Add(Me.PreviewPanel)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 397)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(571, 251)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "File Preview"
        '
        'GroupBox9
        '
        Me.GroupBox9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox9.Controls.Add(Me.FileNotesTextBox)
        Me.GroupBox9.Location = New System.Drawing.Point(387, 18)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(178, 204)
        Me.GroupBox9.TabIndex = 1
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Notes"
        '
        'FileNotesTextBox
        '
        Me.FileNotesTextBox.Location = New System.Drawing.Point(8, 19)
        Me.FileNotesTextBox.Multiline = True
        Me.FileNotesTextBox.Name = "FileNotesTextBox"
        Me.FileNotesTextBox.ReadOnly = True
        Me.FileNotesTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.FileNotesTextBox.Size = New System.Drawing.Size(164, 175)
        Me.FileNotesTextBox.TabIndex = 0
        Me.FileNotesTextBox.WordWrap = False
        '
        'PreviewPanel
        '
        Me.PreviewPanel.AllowDrop = True
        Me.PreviewPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviewPanel.AutoScroll = True
        Me.PreviewPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewPanel.Controls.Add(Me.PreviewPictureBox)
        Me.PreviewPanel.Location = New System.Drawing.Point(9, 22)
        Me.PreviewPanel.Name = "PreviewPanel"
        Me.PreviewPanel.Size = New System.Drawing.Size(372, 223)
        Me.PreviewPanel.TabIndex = 0
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PreviewPictureBox.Name = "PreviewPictureBox"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(147, 125)
        Me.PreviewPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PreviewPictureBox.TabIndex = 0
        Me.PreviewPictureBox.TabStop = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox7.Controls.Add(Me.RemoveResourceFileButton)
        Me.GroupBox7.Controls.Add(Me.DuplicateResourceFileButton)
        Me.GroupBox7.Controls.Add(Me.NewResourceFileButton)
        Me.GroupBox7.Controls.Add(Me.FileEditComboBox)
        Me.GroupBox7.Controls.Add(Me.FileEditTextBox)
        Me.GroupBox7.Controls.Add(Me.FilesListView)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 8)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(571, 386)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Files"
        '
        'RemoveResourceFileButton
        '
        Me.RemoveResourceFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveResourceFileButton.Enabled = False
        Me.RemoveResourceFileButton.Location = New System.Drawing.Point(475, 353)
        Me.RemoveResourceFileButton.Name = "RemoveResourceFileButton"
        Me.RemoveResourceFileButton.Size = New System.Drawing.Size(90, 25)
        Me.RemoveResourceFileButton.TabIndex = 9
        Me.RemoveResourceFileButton.Text = "Remove"
        Me.RemoveResourceFileButton.UseVisualStyleBackColor = True
        '
        'DuplicateResourceFileButton
        '
        Me.DuplicateResourceFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DuplicateResourceFileButton.Enabled = False
        Me.DuplicateResourceFileButton.Location = New System.Drawing.Point(108, 353)
        Me.DuplicateResourceFileButton.Name = "DuplicateResourceFileButton"
        Me.DuplicateResourceFileButton.Size = New System.Drawing.Size(90, 25)
        Me.DuplicateResourceFileButton.TabIndex = 8
        Me.DuplicateResourceFileButton.Text = "Duplicate"
        Me.DuplicateResourceFileButton.UseVisualStyleBackColor = True
        '
        'NewResourceFileButton
        '
        Me.NewResourceFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewResourceFileButton.Enabled = False
        Me.NewResourceFileButton.Location = New System.Drawing.Point(12, 353)
        Me.NewResourceFileButton.Name = "NewResourceFileButton"
        Me.NewResourceFileButton.Size = New System.Drawing.Size(90, 25)
        Me.NewResourceFileButton.TabIndex = 7
        Me.NewResourceFileButton.TabStop = False
        Me.NewResourceFileButton.Text = "New"
        Me.NewResourceFileButton.UseVisualStyleBackColor = True
        '
        'FileEditComboBox
        '
        Me.FileEditComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileEditComboBox.FormattingEnabled = True
        Me.FileEditComboBox.Location = New System.Drawing.Point(308, 101)
        Me.FileEditComboBox.Name = "FileEditComboBox"
        Me.FileEditComboBox.Size = New System.Drawing.Size(55, 23)
        Me.FileEditComboBox.TabIndex = 6
        Me.FileEditComboBox.Visible = False
        '
        'FileEditTextBox
        '
        Me.FileEditTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FileEditTextBox.Location = New System.Drawing.Point(387, 90)
        Me.FileEditTextBox.Multiline = True
        Me.FileEditTextBox.Name = "FileEditTextBox"
        Me.FileEditTextBox.Size = New System.Drawing.Size(61, 23)
        Me.FileEditTextBox.TabIndex = 5
        Me.FileEditTextBox.Visible = False
        '
        'FilesListView
        '
        Me.FilesListView.AllowDrop = True
        Me.FilesListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader13, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader14})
        Me.FilesListView.ContextMenuStrip = Me.FilesContextMenuStrip
        Me.FilesListView.FullRowSelect = True
        Me.FilesListView.GridLines = True
        Me.FilesListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.FilesListView.Location = New System.Drawing.Point(12, 22)
        Me.FilesListView.MultiSelect = False
        Me.FilesListView.Name = "FilesListView"
        Me.FilesListView.Size = New System.Drawing.Size(553, 322)
        Me.FilesListView.TabIndex = 0
        Me.FilesListView.UseCompatibleStateImageBehavior = False
        Me.FilesListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Key"
        Me.ColumnHeader13.Width = 35
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Template"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Layer"
        Me.ColumnHeader9.Width = 40
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Type"
        Me.ColumnHeader10.Width = 40
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "#"
        Me.ColumnHeader11.Width = 20
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Mask Color"
        Me.ColumnHeader12.Width = 75
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Notes"
        '
        'FilesContextMenuStrip
        '
        Me.FilesContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewFileToolStripMenuItem, Me.DuplicateFileToolStripMenuItem, Me.ToolStripMenuItem1, Me.EditFilePictureToolStripMenuItem, Me.EditFileKeyToolStripMenuItem, Me.EditFileTemplateToolStripMenuItem, Me.EditFileLayerToolStripMenuItem, Me.EditFileTypeToolStripMenuItem, Me.EditFileNumberToolStripMenuItem, Me.EditFileMaskColorToolStripMenuItem, Me.ToolStripMenuItem2, Me.RemoveFileToolStripMenuItem})
        Me.FilesContextMenuStrip.Name = "FilesContextMenuStrip"
        Me.FilesContextMenuStrip.Size = New System.Drawing.Size(206, 236)
        '
        'NewFileToolStripMenuItem
        '
        Me.NewFileToolStripMenuItem.Enabled = False
        Me.NewFileToolStripMenuItem.Name = "NewFileToolStripMenuItem"
        Me.NewFileToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewFileToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.NewFileToolStripMenuItem.Text = "New file"
        '
        'DuplicateFileToolStripMenuItem
        '
        Me.DuplicateFileToolStripMenuItem.Enabled = False
        Me.DuplicateFileToolStripMenuItem.Name = "DuplicateFileToolStripMenuItem"
        Me.DuplicateFileToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.DuplicateFileToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.DuplicateFileToolStripMenuItem.Text = "Duplicate file"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(202, 6)
        '
        'EditFilePictureToolStripMenuItem
        '
        Me.EditFilePictureToolStripMenuItem.Enabled = False
        Me.EditFilePictureToolStripMenuItem.Name = "EditFilePictureToolStripMenuItem"
        Me.EditFilePictureToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.EditFilePictureToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditFilePictureToolStripMenuItem.Text = "Edit file picture..."
        '
        'EditFileKeyToolStripMenuItem
        '
        Me.EditFileKeyToolStripMenuItem.Enabled = False
        Me.EditFileKeyToolStripMenuItem.Name = "EditFileKeyToolStripMenuItem"
        Me.EditFileKeyToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditFileKeyToolStripMenuItem.Text = "Edit file key"
        '
        'EditFileTemplateToolStripMenuItem
        '
        Me.EditFileTemplateToolStripMenuItem.Enabled = False
        Me.EditFileTemplateToolStripMenuItem.Name = "EditFileTemplateToolStripMenuItem"
        Me.EditFileTemplateToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditFileTemplateToolStripMenuItem.Text = "Edit file template"
        '
        'EditFileLayerToolStripMenuItem
        '
        Me.EditFileLayerToolStripMenuItem.Enabled = False
        Me.EditFileLayerToolStripMenuItem.Name = "EditFileLayerToolStripMenuItem"
        Me.EditFileLayerToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditFileLayerToolStripMenuItem.Text = "Edit file layer"
        '
        'EditFileTypeToolStripMenuItem
        '
        Me.EditFileTypeToolStripMenuItem.Enabled = False
        Me.EditFileTypeToolStripMenuItem.Name = "EditFileTypeToolStripMenuItem"
        Me.EditFileTypeToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditFileTypeToolStripMenuItem.Text = "Edit file type"
        '
        'EditFileNumberToolStripMenuItem
        '
        Me.EditFileNumberToolStripMenuItem.Enabled = False
        Me.EditFileNumberToolStripMenuItem.Name = "EditFileNumberToolStripMenuItem"
        Me.EditFileNumberToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditFileNumberToolStripMenuItem.Text = "Edit file number"
        '
        'EditFileMaskColorToolStripMenuItem
        '
        Me.EditFileMaskColorToolStripMenuItem.Enabled = False
        Me.EditFileMaskColorToolStripMenuItem.Name = "EditFileMaskColorToolStripMenuItem"
        Me.EditFileMaskColorToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditFileMaskColorToolStripMenuItem.Text = "Edit file mask color"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(202, 6)
        '
        'RemoveFileToolStripMenuItem
        '
        Me.RemoveFileToolStripMenuItem.Enabled = False
        Me.RemoveFileToolStripMenuItem.Name = "RemoveFileToolStripMenuItem"
        Me.RemoveFileToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.RemoveFileToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.RemoveFileToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.RemoveFileToolStripMenuItem.Text = "Remove file"
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1234, 667)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tools"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'RemovalConfirmationCheckBox
        '
        Me.RemovalConfirmationCheckBox.AutoSize = True
        Me.RemovalConfirmationCheckBox.Checked = True
        Me.RemovalConfirmationCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RemovalConfirmationCheckBox.Location = New System.Drawing.Point(18, 58)
        Me.RemovalConfirmationCheckBox.Name = "RemovalConfirmationCheckBox"
        Me.RemovalConfirmationCheckBox.Size = New System.Drawing.Size(218, 19)
        Me.RemovalConfirmationCheckBox.TabIndex = 11
        Me.RemovalConfirmationCheckBox.Text = "Ask for confirmation before deletion"
        Me.RemovalConfirmationCheckBox.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.Location = New System.Drawing.Point(1126, 786)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(126, 27)
        Me.ApplyButton.TabIndex = 15
        Me.ApplyButton.Text = "Apply and Close"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Location = New System.Drawing.Point(994, 786)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(126, 27)
        Me.ButtonCancel.TabIndex = 14
        Me.ButtonCancel.Text = "Cancel and Close"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ListViewTimer
        '
        '
        'WarningButton
        '
        Me.WarningButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WarningButton.Enabled = False
        Me.WarningButton.Location = New System.Drawing.Point(1137, 58)
        Me.WarningButton.Name = "WarningButton"
        Me.WarningButton.Size = New System.Drawing.Size(112, 26)
        Me.WarningButton.TabIndex = 16
        Me.WarningButton.Text = "Warnings (0)"
        Me.WarningButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(18, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1231, 49)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'DatabaseResourcesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1268, 825)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.WarningButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.RemovalConfirmationCheckBox)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "DatabaseResourcesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RPG Maker Extended Generator - Resources"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResourcesGroupBox.ResumeLayout(False)
        Me.ResourcesGroupBox.PerformLayout()
        Me.ResourcesContextMenuStrip.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.PreviewPanel.ResumeLayout(False)
        Me.PreviewPanel.PerformLayout()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.FilesContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
