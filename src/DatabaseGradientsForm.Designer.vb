<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseGradientsForm
    Inherits Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseGradientsForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.EditGradientCategoryButton = New System.Windows.Forms.Button()
        Me.MoveGradientDownButton = New System.Windows.Forms.Button()
        Me.MoveGradientUpButton = New System.Windows.Forms.Button()
        Me.ExportGradientsButton = New System.Windows.Forms.Button()
        Me.ImportGradientsButton = New System.Windows.Forms.Button()
        Me.DuplicateGradientButton = New System.Windows.Forms.Button()
        Me.RemoveGradientButton = New System.Windows.Forms.Button()
        Me.RenameGradientButton = New System.Windows.Forms.Button()
        Me.NewGradientButton = New System.Windows.Forms.Button()
        Me.EditGradientLabelComboBox = New System.Windows.Forms.ComboBox()
        Me.EditGradientLabelTextBox = New System.Windows.Forms.TextBox()
        Me.FilterGradientsComboBox = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GradientListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.GradientContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewGradientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameGradientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditGradientCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DuplicateGradientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveGradientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GradientImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.GradientOptionsPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PartComboBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PreviewPanel = New System.Windows.Forms.Panel()
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox()
        Me.FileOrMaskComboBox = New System.Windows.Forms.ComboBox()
        Me.FileOrMaskLabel = New System.Windows.Forms.Label()
        Me.ResourceComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TemplateComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RenameCategoryButton = New System.Windows.Forms.Button()
        Me.CategoryListView = New System.Windows.Forms.ListView()
        Me.CategoryContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameCateogryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveCategoryButton = New System.Windows.Forms.Button()
        Me.NewCategoryButton = New System.Windows.Forms.Button()
        Me.RemovalConfirmationCheckBox = New System.Windows.Forms.CheckBox()
        Me.WarningButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GradientContextMenuStrip.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PreviewPanel.SuspendLayout()
        CType(Me.PreviewPictureBox,System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.CategoryContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(1099, 55)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.EditGradientCategoryButton)
        Me.GroupBox1.Controls.Add(Me.MoveGradientDownButton)
        Me.GroupBox1.Controls.Add(Me.MoveGradientUpButton)
        Me.GroupBox1.Controls.Add(Me.ExportGradientsButton)
        Me.GroupBox1.Controls.Add(Me.ImportGradientsButton)
        Me.GroupBox1.Controls.Add(Me.DuplicateGradientButton)
        Me.GroupBox1.Controls.Add(Me.RemoveGradientButton)
        Me.GroupBox1.Controls.Add(Me.RenameGradientButton)
        Me.GroupBox1.Controls.Add(Me.NewGradientButton)
        Me.GroupBox1.Controls.Add(Me.EditGradientLabelComboBox)
        Me.GroupBox1.Controls.Add(Me.EditGradientLabelTextBox)
        Me.GroupBox1.Controls.Add(Me.FilterGradientsComboBox)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.GradientListView)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(355, 301)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Gradient list"
        '
        'EditGradientCategoryButton
        '
        Me.EditGradientCategoryButton.Location = New System.Drawing.Point(282, 117)
        Me.EditGradientCategoryButton.Name = "EditGradientCategoryButton"
        Me.EditGradientCategoryButton.Size = New System.Drawing.Size(69, 25)
        Me.EditGradientCategoryButton.TabIndex = 15
        Me.EditGradientCategoryButton.Text = "Category"
        Me.EditGradientCategoryButton.UseVisualStyleBackColor = true
        '
        'MoveGradientDownButton
        '
        Me.MoveGradientDownButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.MoveGradientDownButton.Enabled = false
        Me.MoveGradientDownButton.Location = New System.Drawing.Point(282, 216)
        Me.MoveGradientDownButton.Name = "MoveGradientDownButton"
        Me.MoveGradientDownButton.Size = New System.Drawing.Size(25, 25)
        Me.MoveGradientDownButton.TabIndex = 14
        Me.MoveGradientDownButton.Text = "↓"
        Me.MoveGradientDownButton.UseVisualStyleBackColor = true
        '
        'MoveGradientUpButton
        '
        Me.MoveGradientUpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.MoveGradientUpButton.Enabled = false
        Me.MoveGradientUpButton.Location = New System.Drawing.Point(282, 185)
        Me.MoveGradientUpButton.Name = "MoveGradientUpButton"
        Me.MoveGradientUpButton.Size = New System.Drawing.Size(25, 25)
        Me.MoveGradientUpButton.TabIndex = 13
        Me.MoveGradientUpButton.Text = "↑"
        Me.MoveGradientUpButton.UseVisualStyleBackColor = true
        '
        'ExportGradientsButton
        '
        Me.ExportGradientsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ExportGradientsButton.Location = New System.Drawing.Point(207, 16)
        Me.ExportGradientsButton.Name = "ExportGradientsButton"
        Me.ExportGradientsButton.Size = New System.Drawing.Size(69, 28)
        Me.ExportGradientsButton.TabIndex = 8
        Me.ExportGradientsButton.Text = "Export..."
        Me.ExportGradientsButton.UseVisualStyleBackColor = true
        '
        'ImportGradientsButton
        '
        Me.ImportGradientsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ImportGradientsButton.Location = New System.Drawing.Point(282, 16)
        Me.ImportGradientsButton.Name = "ImportGradientsButton"
        Me.ImportGradientsButton.Size = New System.Drawing.Size(69, 28)
        Me.ImportGradientsButton.TabIndex = 7
        Me.ImportGradientsButton.Text = "Import..."
        Me.ImportGradientsButton.UseVisualStyleBackColor = true
        '
        'DuplicateGradientButton
        '
        Me.DuplicateGradientButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.DuplicateGradientButton.Enabled = false
        Me.DuplicateGradientButton.Location = New System.Drawing.Point(282, 148)
        Me.DuplicateGradientButton.Name = "DuplicateGradientButton"
        Me.DuplicateGradientButton.Size = New System.Drawing.Size(69, 25)
        Me.DuplicateGradientButton.TabIndex = 6
        Me.DuplicateGradientButton.Text = "Duplicate"
        Me.DuplicateGradientButton.UseVisualStyleBackColor = true
        '
        'RemoveGradientButton
        '
        Me.RemoveGradientButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.RemoveGradientButton.Enabled = false
        Me.RemoveGradientButton.Location = New System.Drawing.Point(282, 258)
        Me.RemoveGradientButton.Name = "RemoveGradientButton"
        Me.RemoveGradientButton.Size = New System.Drawing.Size(69, 25)
        Me.RemoveGradientButton.TabIndex = 5
        Me.RemoveGradientButton.Text = "Remove"
        Me.RemoveGradientButton.UseVisualStyleBackColor = true
        '
        'RenameGradientButton
        '
        Me.RenameGradientButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.RenameGradientButton.Enabled = false
        Me.RenameGradientButton.Location = New System.Drawing.Point(282, 86)
        Me.RenameGradientButton.Name = "RenameGradientButton"
        Me.RenameGradientButton.Size = New System.Drawing.Size(69, 25)
        Me.RenameGradientButton.TabIndex = 4
        Me.RenameGradientButton.Text = "Rename"
        Me.RenameGradientButton.UseVisualStyleBackColor = true
        '
        'NewGradientButton
        '
        Me.NewGradientButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.NewGradientButton.Location = New System.Drawing.Point(282, 55)
        Me.NewGradientButton.Name = "NewGradientButton"
        Me.NewGradientButton.Size = New System.Drawing.Size(69, 25)
        Me.NewGradientButton.TabIndex = 3
        Me.NewGradientButton.Text = "New"
        Me.NewGradientButton.UseVisualStyleBackColor = true
        '
        'EditGradientLabelComboBox
        '
        Me.EditGradientLabelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EditGradientLabelComboBox.FormattingEnabled = true
        Me.EditGradientLabelComboBox.Location = New System.Drawing.Point(217, 62)
        Me.EditGradientLabelComboBox.Name = "EditGradientLabelComboBox"
        Me.EditGradientLabelComboBox.Size = New System.Drawing.Size(30, 23)
        Me.EditGradientLabelComboBox.TabIndex = 2
        Me.EditGradientLabelComboBox.Visible = false
        '
        'EditGradientLabelTextBox
        '
        Me.EditGradientLabelTextBox.Location = New System.Drawing.Point(162, 65)
        Me.EditGradientLabelTextBox.Multiline = true
        Me.EditGradientLabelTextBox.Name = "EditGradientLabelTextBox"
        Me.EditGradientLabelTextBox.Size = New System.Drawing.Size(37, 20)
        Me.EditGradientLabelTextBox.TabIndex = 2
        Me.EditGradientLabelTextBox.Visible = false
        '
        'FilterGradientsComboBox
        '
        Me.FilterGradientsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FilterGradientsComboBox.FormattingEnabled = true
        Me.FilterGradientsComboBox.Location = New System.Drawing.Point(61, 21)
        Me.FilterGradientsComboBox.Name = "FilterGradientsComboBox"
        Me.FilterGradientsComboBox.Size = New System.Drawing.Size(114, 23)
        Me.FilterGradientsComboBox.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(13, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Filter : "
        '
        'GradientListView
        '
        Me.GradientListView.AllowDrop = true
        Me.GradientListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GradientListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.GradientListView.ContextMenuStrip = Me.GradientContextMenuStrip
        Me.GradientListView.FullRowSelect = true
        Me.GradientListView.GridLines = true
        Me.GradientListView.Location = New System.Drawing.Point(8, 55)
        Me.GradientListView.MultiSelect = false
        Me.GradientListView.Name = "GradientListView"
        Me.GradientListView.Size = New System.Drawing.Size(268, 228)
        Me.GradientListView.SmallImageList = Me.GradientImageList
        Me.GradientListView.TabIndex = 0
        Me.GradientListView.UseCompatibleStateImageBehavior = false
        Me.GradientListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Category"
        '
        'GradientContextMenuStrip
        '
        Me.GradientContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewGradientToolStripMenuItem, Me.RenameGradientToolStripMenuItem, Me.EditGradientCategoryToolStripMenuItem, Me.DuplicateGradientToolStripMenuItem, Me.ToolStripMenuItem2, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem, Me.ToolStripMenuItem3, Me.RemoveGradientToolStripMenuItem})
        Me.GradientContextMenuStrip.Name = "GradientContextMenuStrip"
        Me.GradientContextMenuStrip.Size = New System.Drawing.Size(214, 170)
        '
        'NewGradientToolStripMenuItem
        '
        Me.NewGradientToolStripMenuItem.Name = "NewGradientToolStripMenuItem"
        Me.NewGradientToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N),System.Windows.Forms.Keys)
        Me.NewGradientToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.NewGradientToolStripMenuItem.Text = "New gradient"
        '
        'RenameGradientToolStripMenuItem
        '
        Me.RenameGradientToolStripMenuItem.Enabled = false
        Me.RenameGradientToolStripMenuItem.Name = "RenameGradientToolStripMenuItem"
        Me.RenameGradientToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.RenameGradientToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.RenameGradientToolStripMenuItem.Text = "Rename gradient"
        '
        'EditGradientCategoryToolStripMenuItem
        '
        Me.EditGradientCategoryToolStripMenuItem.Enabled = false
        Me.EditGradientCategoryToolStripMenuItem.Name = "EditGradientCategoryToolStripMenuItem"
        Me.EditGradientCategoryToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EditGradientCategoryToolStripMenuItem.Text = "Edit gradient category"
        '
        'DuplicateGradientToolStripMenuItem
        '
        Me.DuplicateGradientToolStripMenuItem.Enabled = false
        Me.DuplicateGradientToolStripMenuItem.Name = "DuplicateGradientToolStripMenuItem"
        Me.DuplicateGradientToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D),System.Windows.Forms.Keys)
        Me.DuplicateGradientToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.DuplicateGradientToolStripMenuItem.Text = "Duplicate gradient"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(210, 6)
        '
        'MoveUpToolStripMenuItem
        '
        Me.MoveUpToolStripMenuItem.Enabled = false
        Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
        Me.MoveUpToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.MoveUpToolStripMenuItem.Text = "Move Up"
        '
        'MoveDownToolStripMenuItem
        '
        Me.MoveDownToolStripMenuItem.Enabled = false
        Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
        Me.MoveDownToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.MoveDownToolStripMenuItem.Text = "Move Down"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(210, 6)
        '
        'RemoveGradientToolStripMenuItem
        '
        Me.RemoveGradientToolStripMenuItem.Enabled = false
        Me.RemoveGradientToolStripMenuItem.Name = "RemoveGradientToolStripMenuItem"
        Me.RemoveGradientToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.RemoveGradientToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.RemoveGradientToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.RemoveGradientToolStripMenuItem.Text = "Remove gradient"
        '
        'GradientImageList
        '
        Me.GradientImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.GradientImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.GradientImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'GradientOptionsPanel
        '
        Me.GradientOptionsPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.GradientOptionsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GradientOptionsPanel.Location = New System.Drawing.Point(388, 93)
        Me.GradientOptionsPanel.Name = "GradientOptionsPanel"
        Me.GradientOptionsPanel.Size = New System.Drawing.Size(500, 431)
        Me.GradientOptionsPanel.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.PartComboBox)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.PreviewPanel)
        Me.GroupBox2.Controls.Add(Me.FileOrMaskComboBox)
        Me.GroupBox2.Controls.Add(Me.FileOrMaskLabel)
        Me.GroupBox2.Controls.Add(Me.ResourceComboBox)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.TemplateComboBox)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(894, 93)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(215, 436)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = false
        Me.GroupBox2.Text = "Preview"
        '
        'PartComboBox
        '
        Me.PartComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.PartComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PartComboBox.FormattingEnabled = true
        Me.PartComboBox.Location = New System.Drawing.Point(10, 88)
        Me.PartComboBox.Name = "PartComboBox"
        Me.PartComboBox.Size = New System.Drawing.Size(199, 23)
        Me.PartComboBox.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(10, 70)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(28, 15)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Part"
        '
        'PreviewPanel
        '
        Me.PreviewPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.PreviewPanel.AutoScroll = true
        Me.PreviewPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewPanel.Controls.Add(Me.PreviewPictureBox)
        Me.PreviewPanel.Location = New System.Drawing.Point(10, 235)
        Me.PreviewPanel.Name = "PreviewPanel"
        Me.PreviewPanel.Size = New System.Drawing.Size(199, 195)
        Me.PreviewPanel.TabIndex = 7
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PreviewPictureBox.Name = "PreviewPictureBox"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(149, 146)
        Me.PreviewPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PreviewPictureBox.TabIndex = 0
        Me.PreviewPictureBox.TabStop = false
        '
        'FileOrMaskComboBox
        '
        Me.FileOrMaskComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.FileOrMaskComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileOrMaskComboBox.FormattingEnabled = true
        Me.FileOrMaskComboBox.Location = New System.Drawing.Point(10, 194)
        Me.FileOrMaskComboBox.Name = "FileOrMaskComboBox"
        Me.FileOrMaskComboBox.Size = New System.Drawing.Size(199, 23)
        Me.FileOrMaskComboBox.TabIndex = 6
        '
        'FileOrMaskLabel
        '
        Me.FileOrMaskLabel.AutoSize = true
        Me.FileOrMaskLabel.Location = New System.Drawing.Point(10, 176)
        Me.FileOrMaskLabel.Name = "FileOrMaskLabel"
        Me.FileOrMaskLabel.Size = New System.Drawing.Size(110, 15)
        Me.FileOrMaskLabel.TabIndex = 5
        Me.FileOrMaskLabel.Text = "Fichier / MaskColor"
        '
        'ResourceComboBox
        '
        Me.ResourceComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ResourceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResourceComboBox.FormattingEnabled = true
        Me.ResourceComboBox.Location = New System.Drawing.Point(10, 141)
        Me.ResourceComboBox.Name = "ResourceComboBox"
        Me.ResourceComboBox.Size = New System.Drawing.Size(199, 23)
        Me.ResourceComboBox.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(10, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Resource"
        '
        'TemplateComboBox
        '
        Me.TemplateComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TemplateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TemplateComboBox.FormattingEnabled = true
        Me.TemplateComboBox.Location = New System.Drawing.Point(10, 37)
        Me.TemplateComboBox.Name = "TemplateComboBox"
        Me.TemplateComboBox.Size = New System.Drawing.Size(199, 23)
        Me.TemplateComboBox.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(10, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 15)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Template"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.RenameCategoryButton)
        Me.GroupBox3.Controls.Add(Me.CategoryListView)
        Me.GroupBox3.Controls.Add(Me.RemoveCategoryButton)
        Me.GroupBox3.Controls.Add(Me.NewCategoryButton)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 400)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(353, 129)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = false
        Me.GroupBox3.Text = "Gradient categories"
        '
        'RenameCategoryButton
        '
        Me.RenameCategoryButton.Enabled = false
        Me.RenameCategoryButton.Location = New System.Drawing.Point(278, 50)
        Me.RenameCategoryButton.Name = "RenameCategoryButton"
        Me.RenameCategoryButton.Size = New System.Drawing.Size(69, 25)
        Me.RenameCategoryButton.TabIndex = 3
        Me.RenameCategoryButton.Text = "Rename"
        Me.RenameCategoryButton.UseVisualStyleBackColor = true
        '
        'CategoryListView
        '
        Me.CategoryListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.CategoryListView.ContextMenuStrip = Me.CategoryContextMenuStrip
        Me.CategoryListView.FullRowSelect = true
        Me.CategoryListView.LabelEdit = true
        Me.CategoryListView.Location = New System.Drawing.Point(6, 19)
        Me.CategoryListView.MultiSelect = false
        Me.CategoryListView.Name = "CategoryListView"
        Me.CategoryListView.Size = New System.Drawing.Size(266, 104)
        Me.CategoryListView.TabIndex = 2
        Me.CategoryListView.UseCompatibleStateImageBehavior = false
        Me.CategoryListView.View = System.Windows.Forms.View.[List]
        '
        'CategoryContextMenuStrip
        '
        Me.CategoryContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewCategoryToolStripMenuItem, Me.RenameCateogryToolStripMenuItem, Me.ToolStripMenuItem1, Me.RemoveCategoryToolStripMenuItem})
        Me.CategoryContextMenuStrip.Name = "CategoryContextMenuStrip"
        Me.CategoryContextMenuStrip.Size = New System.Drawing.Size(191, 76)
        '
        'NewCategoryToolStripMenuItem
        '
        Me.NewCategoryToolStripMenuItem.Name = "NewCategoryToolStripMenuItem"
        Me.NewCategoryToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N),System.Windows.Forms.Keys)
        Me.NewCategoryToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.NewCategoryToolStripMenuItem.Text = "New category"
        '
        'RenameCateogryToolStripMenuItem
        '
        Me.RenameCateogryToolStripMenuItem.Enabled = false
        Me.RenameCateogryToolStripMenuItem.Name = "RenameCateogryToolStripMenuItem"
        Me.RenameCateogryToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.RenameCateogryToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.RenameCateogryToolStripMenuItem.Text = "Rename category"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(187, 6)
        '
        'RemoveCategoryToolStripMenuItem
        '
        Me.RemoveCategoryToolStripMenuItem.Enabled = false
        Me.RemoveCategoryToolStripMenuItem.Name = "RemoveCategoryToolStripMenuItem"
        Me.RemoveCategoryToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.RemoveCategoryToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.RemoveCategoryToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.RemoveCategoryToolStripMenuItem.Text = "Remove category"
        '
        'RemoveCategoryButton
        '
        Me.RemoveCategoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.RemoveCategoryButton.Enabled = false
        Me.RemoveCategoryButton.Location = New System.Drawing.Point(278, 98)
        Me.RemoveCategoryButton.Name = "RemoveCategoryButton"
        Me.RemoveCategoryButton.Size = New System.Drawing.Size(69, 25)
        Me.RemoveCategoryButton.TabIndex = 1
        Me.RemoveCategoryButton.Text = "Remove"
        Me.RemoveCategoryButton.UseVisualStyleBackColor = true
        '
        'NewCategoryButton
        '
        Me.NewCategoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.NewCategoryButton.Location = New System.Drawing.Point(278, 22)
        Me.NewCategoryButton.Name = "NewCategoryButton"
        Me.NewCategoryButton.Size = New System.Drawing.Size(69, 25)
        Me.NewCategoryButton.TabIndex = 0
        Me.NewCategoryButton.Text = "New"
        Me.NewCategoryButton.UseVisualStyleBackColor = true
        '
        'RemovalConfirmationCheckBox
        '
        Me.RemovalConfirmationCheckBox.AutoSize = true
        Me.RemovalConfirmationCheckBox.Checked = true
        Me.RemovalConfirmationCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RemovalConfirmationCheckBox.Location = New System.Drawing.Point(10, 68)
        Me.RemovalConfirmationCheckBox.Name = "RemovalConfirmationCheckBox"
        Me.RemovalConfirmationCheckBox.Size = New System.Drawing.Size(218, 19)
        Me.RemovalConfirmationCheckBox.TabIndex = 6
        Me.RemovalConfirmationCheckBox.Text = "Ask for confirmation before deletion"
        Me.RemovalConfirmationCheckBox.UseVisualStyleBackColor = true
        '
        'WarningButton
        '
        Me.WarningButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.WarningButton.Enabled = false
        Me.WarningButton.Location = New System.Drawing.Point(997, 61)
        Me.WarningButton.Name = "WarningButton"
        Me.WarningButton.Size = New System.Drawing.Size(112, 26)
        Me.WarningButton.TabIndex = 10
        Me.WarningButton.Text = "Warnings (0)"
        Me.WarningButton.UseVisualStyleBackColor = true
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.Location = New System.Drawing.Point(984, 535)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(126, 27)
        Me.ApplyButton.TabIndex = 13
        Me.ApplyButton.Text = "Apply and Close"
        Me.ApplyButton.UseVisualStyleBackColor = true
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Location = New System.Drawing.Point(852, 535)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(126, 27)
        Me.ButtonCancel.TabIndex = 12
        Me.ButtonCancel.Text = "Cancel and Close"
        Me.ButtonCancel.UseVisualStyleBackColor = true
        '
        'DatabaseGradientsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 15!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1121, 573)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.WarningButton)
        Me.Controls.Add(Me.RemovalConfirmationCheckBox)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GradientOptionsPanel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.MinimizeBox = false
        Me.Name = "DatabaseGradientsForm"
        Me.Text = "RPG Maker Extended Generator - Gradients colors"
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.GradientContextMenuStrip.ResumeLayout(false)
        Me.GroupBox2.ResumeLayout(false)
        Me.GroupBox2.PerformLayout
        Me.PreviewPanel.ResumeLayout(false)
        Me.PreviewPanel.PerformLayout
        CType(Me.PreviewPictureBox,System.ComponentModel.ISupportInitialize).EndInit
        Me.GroupBox3.ResumeLayout(false)
        Me.CategoryContextMenuStrip.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GradientListView As ListView
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents FilterGradientsComboBox As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents GradientImageList As ImageList
    Friend WithEvents EditGradientLabelComboBox As ComboBox
    Friend WithEvents EditGradientLabelTextBox As TextBox
    Friend WithEvents GradientOptionsPanel As Panel
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TemplateComboBox As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents PreviewPanel As Panel
    Friend WithEvents PreviewPictureBox As PictureBox
    Friend WithEvents FileOrMaskComboBox As ComboBox
    Friend WithEvents FileOrMaskLabel As Label
    Friend WithEvents ResourceComboBox As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents PartComboBox As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents GradientContextMenuStrip As ContextMenuStrip
    Friend WithEvents ImportGradientsButton As Button
    Friend WithEvents DuplicateGradientButton As Button
    Friend WithEvents RemoveGradientButton As Button
    Friend WithEvents RenameGradientButton As Button
    Friend WithEvents NewGradientButton As Button
    Friend WithEvents ExportGradientsButton As Button
    Friend WithEvents RemovalConfirmationCheckBox As CheckBox
    Friend WithEvents WarningButton As Button
    Friend WithEvents CategoryListView As ListView
    Friend WithEvents RemoveCategoryButton As Button
    Friend WithEvents NewCategoryButton As Button
    Friend WithEvents ApplyButton As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents RenameCategoryButton As Button
    Friend WithEvents CategoryContextMenuStrip As ContextMenuStrip
    Friend WithEvents NewCategoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenameCateogryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents RemoveCategoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveGradientDownButton As Button
    Friend WithEvents MoveGradientUpButton As Button
    Friend WithEvents NewGradientToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenameGradientToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DuplicateGradientToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents MoveUpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents RemoveGradientToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditGradientCategoryButton As Button
    Friend WithEvents EditGradientCategoryToolStripMenuItem As ToolStripMenuItem
End Class
