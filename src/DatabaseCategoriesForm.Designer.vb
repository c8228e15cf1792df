<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DatabaseCategoriesForm
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseCategoriesForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RenameCategoryButton = New System.Windows.Forms.Button()
        Me.DuplicateCategoryButton = New System.Windows.Forms.Button()
        Me.RemoveCategoryButton = New System.Windows.Forms.Button()
        Me.NewCategoryButton = New System.Windows.Forms.Button()
        Me.CategoryListView = New System.Windows.Forms.ListView()
        Me.CategoryContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloneCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FolderImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.MovePartDownButton = New System.Windows.Forms.Button()
        Me.MovePartUpButton = New System.Windows.Forms.Button()
        Me.RenamePartDescriptionButton = New System.Windows.Forms.Button()
        Me.PartsListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PartContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectNoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewPartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenamePartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenamePartDescriptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeletePartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenamePartButton = New System.Windows.Forms.Button()
        Me.EditTextBox = New System.Windows.Forms.TextBox()
        Me.RemovePartButton = New System.Windows.Forms.Button()
        Me.NewPartButton = New System.Windows.Forms.Button()
        Me.SelectNoPartsButton = New System.Windows.Forms.Button()
        Me.SelectAllPartsButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RemovalConfirmationCheckBox = New System.Windows.Forms.CheckBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.WarningButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.CategoryContextMenuStrip.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PartContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RenameCategoryButton)
        Me.GroupBox1.Controls.Add(Me.DuplicateCategoryButton)
        Me.GroupBox1.Controls.Add(Me.RemoveCategoryButton)
        Me.GroupBox1.Controls.Add(Me.NewCategoryButton)
        Me.GroupBox1.Controls.Add(Me.CategoryListView)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 91)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(504, 315)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Categories"
        '
        'RenameCategoryButton
        '
        Me.RenameCategoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RenameCategoryButton.Enabled = False
        Me.RenameCategoryButton.Location = New System.Drawing.Point(82, 254)
        Me.RenameCategoryButton.Name = "RenameCategoryButton"
        Me.RenameCategoryButton.Size = New System.Drawing.Size(70, 50)
        Me.RenameCategoryButton.TabIndex = 4
        Me.RenameCategoryButton.Text = "Rename"
        Me.RenameCategoryButton.UseVisualStyleBackColor = True
        '
        'DuplicateCategoryButton
        '
        Me.DuplicateCategoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DuplicateCategoryButton.Enabled = False
        Me.DuplicateCategoryButton.Location = New System.Drawing.Point(158, 254)
        Me.DuplicateCategoryButton.Name = "DuplicateCategoryButton"
        Me.DuplicateCategoryButton.Size = New System.Drawing.Size(70, 50)
        Me.DuplicateCategoryButton.TabIndex = 3
        Me.DuplicateCategoryButton.Text = "Duplicate"
        Me.DuplicateCategoryButton.UseVisualStyleBackColor = True
        '
        'RemoveCategoryButton
        '
        Me.RemoveCategoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveCategoryButton.Enabled = False
        Me.RemoveCategoryButton.Location = New System.Drawing.Point(428, 254)
        Me.RemoveCategoryButton.Name = "RemoveCategoryButton"
        Me.RemoveCategoryButton.Size = New System.Drawing.Size(70, 50)
        Me.RemoveCategoryButton.TabIndex = 2
        Me.RemoveCategoryButton.Text = "Remove"
        Me.RemoveCategoryButton.UseVisualStyleBackColor = True
        '
        'NewCategoryButton
        '
        Me.NewCategoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewCategoryButton.Location = New System.Drawing.Point(6, 254)
        Me.NewCategoryButton.Name = "NewCategoryButton"
        Me.NewCategoryButton.Size = New System.Drawing.Size(70, 50)
        Me.NewCategoryButton.TabIndex = 1
        Me.NewCategoryButton.Text = "New"
        Me.NewCategoryButton.UseVisualStyleBackColor = True
        '
        'CategoryListView
        '
        Me.CategoryListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CategoryListView.ContextMenuStrip = Me.CategoryContextMenuStrip
        Me.CategoryListView.LabelEdit = True
        Me.CategoryListView.LargeImageList = Me.FolderImageList
        Me.CategoryListView.Location = New System.Drawing.Point(6, 31)
        Me.CategoryListView.MultiSelect = False
        Me.CategoryListView.Name = "CategoryListView"
        Me.CategoryListView.Size = New System.Drawing.Size(492, 216)
        Me.CategoryListView.TabIndex = 0
        Me.CategoryListView.UseCompatibleStateImageBehavior = False
        '
        'CategoryContextMenuStrip
        '
        Me.CategoryContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewCategoryToolStripMenuItem, Me.EditCategoryToolStripMenuItem, Me.CloneCategoryToolStripMenuItem, Me.ToolStripMenuItem1, Me.DeleteCategoryToolStripMenuItem})
        Me.CategoryContextMenuStrip.Name = "CategoryContextMenuStrip"
        Me.CategoryContextMenuStrip.Size = New System.Drawing.Size(216, 98)
        '
        'NewCategoryToolStripMenuItem
        '
        Me.NewCategoryToolStripMenuItem.Name = "NewCategoryToolStripMenuItem"
        Me.NewCategoryToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewCategoryToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.NewCategoryToolStripMenuItem.Text = "New category"
        '
        'EditCategoryToolStripMenuItem
        '
        Me.EditCategoryToolStripMenuItem.Enabled = False
        Me.EditCategoryToolStripMenuItem.Name = "EditCategoryToolStripMenuItem"
        Me.EditCategoryToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.EditCategoryToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.EditCategoryToolStripMenuItem.Text = "Rename category"
        '
        'CloneCategoryToolStripMenuItem
        '
        Me.CloneCategoryToolStripMenuItem.Enabled = False
        Me.CloneCategoryToolStripMenuItem.Name = "CloneCategoryToolStripMenuItem"
        Me.CloneCategoryToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.CloneCategoryToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.CloneCategoryToolStripMenuItem.Text = "Duplicate category"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(212, 6)
        '
        'DeleteCategoryToolStripMenuItem
        '
        Me.DeleteCategoryToolStripMenuItem.Enabled = False
        Me.DeleteCategoryToolStripMenuItem.Name = "DeleteCategoryToolStripMenuItem"
        Me.DeleteCategoryToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.DeleteCategoryToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteCategoryToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.DeleteCategoryToolStripMenuItem.Text = "Remove category"
        '
        'FolderImageList
        '
        Me.FolderImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.FolderImageList.ImageSize = New System.Drawing.Size(48, 48)
        Me.FolderImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.MovePartDownButton)
        Me.GroupBox2.Controls.Add(Me.MovePartUpButton)
        Me.GroupBox2.Controls.Add(Me.RenamePartDescriptionButton)
        Me.GroupBox2.Controls.Add(Me.PartsListView)
        Me.GroupBox2.Controls.Add(Me.RenamePartButton)
        Me.GroupBox2.Controls.Add(Me.EditTextBox)
        Me.GroupBox2.Controls.Add(Me.RemovePartButton)
        Me.GroupBox2.Controls.Add(Me.NewPartButton)
        Me.GroupBox2.Controls.Add(Me.SelectNoPartsButton)
        Me.GroupBox2.Controls.Add(Me.SelectAllPartsButton)
        Me.GroupBox2.Location = New System.Drawing.Point(522, 91)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(353, 315)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Parts"
        '
        'MovePartDownButton
        '
        Me.MovePartDownButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MovePartDownButton.Enabled = False
        Me.MovePartDownButton.Location = New System.Drawing.Point(295, 118)
        Me.MovePartDownButton.Name = "MovePartDownButton"
        Me.MovePartDownButton.Size = New System.Drawing.Size(25, 25)
        Me.MovePartDownButton.TabIndex = 12
        Me.MovePartDownButton.Text = "↓"
        Me.MovePartDownButton.UseVisualStyleBackColor = True
        '
        'MovePartUpButton
        '
        Me.MovePartUpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MovePartUpButton.Enabled = False
        Me.MovePartUpButton.Location = New System.Drawing.Point(295, 87)
        Me.MovePartUpButton.Name = "MovePartUpButton"
        Me.MovePartUpButton.Size = New System.Drawing.Size(25, 25)
        Me.MovePartUpButton.TabIndex = 11
        Me.MovePartUpButton.Text = "↑"
        Me.MovePartUpButton.UseVisualStyleBackColor = True
        '
        'RenamePartDescriptionButton
        '
        Me.RenamePartDescriptionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RenamePartDescriptionButton.Enabled = False
        Me.RenamePartDescriptionButton.Location = New System.Drawing.Point(163, 254)
        Me.RenamePartDescriptionButton.Name = "RenamePartDescriptionButton"
        Me.RenamePartDescriptionButton.Size = New System.Drawing.Size(75, 50)
        Me.RenamePartDescriptionButton.TabIndex = 10
        Me.RenamePartDescriptionButton.Text = "Rename description"
        Me.RenamePartDescriptionButton.UseVisualStyleBackColor = True
        '
        'PartsListView
        '
        Me.PartsListView.AllowDrop = True
        Me.PartsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PartsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.PartsListView.ContextMenuStrip = Me.PartContextMenuStrip
        Me.PartsListView.FullRowSelect = True
        Me.PartsListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.PartsListView.LabelEdit = True
        Me.PartsListView.Location = New System.Drawing.Point(11, 32)
        Me.PartsListView.MultiSelect = False
        Me.PartsListView.Name = "PartsListView"
        Me.PartsListView.Size = New System.Drawing.Size(278, 215)
        Me.PartsListView.TabIndex = 8
        Me.PartsListView.UseCompatibleStateImageBehavior = False
        Me.PartsListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Key"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        '
        'PartContextMenuStrip
        '
        Me.PartContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewPartToolStripMenuItem, Me.RenamePartToolStripMenuItem, Me.RenamePartDescriptionToolStripMenuItem, Me.ToolStripMenuItem2, Me.SelectAllToolStripMenuItem, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem, Me.SelectNoneToolStripMenuItem, Me.ToolStripMenuItem4, Me.DeletePartToolStripMenuItem})
        Me.PartContextMenuStrip.Name = "PartContextMenuStrip"
        Me.PartContextMenuStrip.Size = New System.Drawing.Size(246, 214)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Enabled = False
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select All"
        '
        'SelectNoneToolStripMenuItem
        '
        Me.SelectNoneToolStripMenuItem.Enabled = False
        Me.SelectNoneToolStripMenuItem.Name = "SelectNoneToolStripMenuItem"
        Me.SelectNoneToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.SelectNoneToolStripMenuItem.Text = "Select None"
        '
        'NewPartToolStripMenuItem
        '
        Me.NewPartToolStripMenuItem.Name = "NewPartToolStripMenuItem"
        Me.NewPartToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewPartToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.NewPartToolStripMenuItem.Text = "New part"
        '
        'RenamePartToolStripMenuItem
        '
        Me.RenamePartToolStripMenuItem.Enabled = False
        Me.RenamePartToolStripMenuItem.Name = "RenamePartToolStripMenuItem"
        Me.RenamePartToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.RenamePartToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.RenamePartToolStripMenuItem.Text = "Rename part key"
        '
        'RenamePartDescriptionToolStripMenuItem
        '
        Me.RenamePartDescriptionToolStripMenuItem.Enabled = False
        Me.RenamePartDescriptionToolStripMenuItem.Name = "RenamePartDescriptionToolStripMenuItem"
        Me.RenamePartDescriptionToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        Me.RenamePartDescriptionToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.RenamePartDescriptionToolStripMenuItem.Text = "Rename part description"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(242, 6)
        '
        'MoveUpToolStripMenuItem
        '
        Me.MoveUpToolStripMenuItem.Enabled = False
        Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
        Me.MoveUpToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.MoveUpToolStripMenuItem.Text = "Move Up"
        '
        'MoveDownToolStripMenuItem
        '
        Me.MoveDownToolStripMenuItem.Enabled = False
        Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
        Me.MoveDownToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.MoveDownToolStripMenuItem.Text = "Move Down"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(242, 6)
        '
        'DeletePartToolStripMenuItem
        '
        Me.DeletePartToolStripMenuItem.Enabled = False
        Me.DeletePartToolStripMenuItem.Name = "DeletePartToolStripMenuItem"
        Me.DeletePartToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.DeletePartToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeletePartToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.DeletePartToolStripMenuItem.Text = "Delete part"
        '
        'RenamePartButton
        '
        Me.RenamePartButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RenamePartButton.Enabled = False
        Me.RenamePartButton.Location = New System.Drawing.Point(87, 253)
        Me.RenamePartButton.Name = "RenamePartButton"
        Me.RenamePartButton.Size = New System.Drawing.Size(70, 50)
        Me.RenamePartButton.TabIndex = 5
        Me.RenamePartButton.Text = "Rename key"
        Me.RenamePartButton.UseVisualStyleBackColor = True
        '
        'EditTextBox
        '
        Me.EditTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EditTextBox.Location = New System.Drawing.Point(222, 206)
        Me.EditTextBox.Multiline = True
        Me.EditTextBox.Name = "EditTextBox"
        Me.EditTextBox.Size = New System.Drawing.Size(50, 23)
        Me.EditTextBox.TabIndex = 9
        Me.EditTextBox.Visible = False
        Me.EditTextBox.WordWrap = False
        '
        'RemovePartButton
        '
        Me.RemovePartButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemovePartButton.Enabled = False
        Me.RemovePartButton.Location = New System.Drawing.Point(277, 253)
        Me.RemovePartButton.Name = "RemovePartButton"
        Me.RemovePartButton.Size = New System.Drawing.Size(70, 51)
        Me.RemovePartButton.TabIndex = 4
        Me.RemovePartButton.Text = "Remove"
        Me.RemovePartButton.UseVisualStyleBackColor = True
        '
        'NewPartButton
        '
        Me.NewPartButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewPartButton.Location = New System.Drawing.Point(12, 253)
        Me.NewPartButton.Name = "NewPartButton"
        Me.NewPartButton.Size = New System.Drawing.Size(70, 50)
        Me.NewPartButton.TabIndex = 3
        Me.NewPartButton.Text = "New"
        Me.NewPartButton.UseVisualStyleBackColor = True
        '
        'SelectNoPartsButton
        '
        Me.SelectNoPartsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectNoPartsButton.Enabled = False
        Me.SelectNoPartsButton.Location = New System.Drawing.Point(295, 149)
        Me.SelectNoPartsButton.Name = "SelectNoPartsButton"
        Me.SelectNoPartsButton.Size = New System.Drawing.Size(50, 50)
        Me.SelectNoPartsButton.TabIndex = 2
        Me.SelectNoPartsButton.Text = "Select None"
        Me.SelectNoPartsButton.UseVisualStyleBackColor = True
        '
        'SelectAllPartsButton
        '
        Me.SelectAllPartsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectAllPartsButton.Enabled = False
        Me.SelectAllPartsButton.Location = New System.Drawing.Point(295, 31)
        Me.SelectAllPartsButton.Name = "SelectAllPartsButton"
        Me.SelectAllPartsButton.Size = New System.Drawing.Size(50, 50)
        Me.SelectAllPartsButton.TabIndex = 1
        Me.SelectAllPartsButton.Text = "Select All"
        Me.SelectAllPartsButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(8, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(867, 52)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'RemovalConfirmationCheckBox
        '
        Me.RemovalConfirmationCheckBox.AutoSize = True
        Me.RemovalConfirmationCheckBox.Checked = True
        Me.RemovalConfirmationCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RemovalConfirmationCheckBox.Location = New System.Drawing.Point(12, 66)
        Me.RemovalConfirmationCheckBox.Name = "RemovalConfirmationCheckBox"
        Me.RemovalConfirmationCheckBox.Size = New System.Drawing.Size(218, 19)
        Me.RemovalConfirmationCheckBox.TabIndex = 3
        Me.RemovalConfirmationCheckBox.Text = "Ask for confirmation before deletion"
        Me.RemovalConfirmationCheckBox.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Location = New System.Drawing.Point(617, 412)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(126, 27)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Cancel and Close"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.Location = New System.Drawing.Point(749, 412)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(126, 27)
        Me.ApplyButton.TabIndex = 6
        Me.ApplyButton.Text = "Apply and Close"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'WarningButton
        '
        Me.WarningButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WarningButton.Enabled = False
        Me.WarningButton.Location = New System.Drawing.Point(768, 62)
        Me.WarningButton.Name = "WarningButton"
        Me.WarningButton.Size = New System.Drawing.Size(112, 26)
        Me.WarningButton.TabIndex = 8
        Me.WarningButton.Text = "Warnings (0)"
        Me.WarningButton.UseVisualStyleBackColor = True
        '
        'DatabaseCategoriesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(885, 447)
        Me.Controls.Add(Me.WarningButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.RemovalConfirmationCheckBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(690, 450)
        Me.Name = "DatabaseCategoriesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RPG Maker Extended Generator - Categories and Parts"
        Me.GroupBox1.ResumeLayout(False)
        Me.CategoryContextMenuStrip.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.PartContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents CategoryListView As ListView
    Friend WithEvents CategoryContextMenuStrip As ContextMenuStrip
    Friend WithEvents FolderImageList As ImageList
    Friend WithEvents NewCategoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditCategoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CloneCategoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteCategoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewCategoryButton As Button
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents PartContextMenuStrip As ContextMenuStrip
    Friend WithEvents NewPartToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenamePartToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents DeletePartToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectNoneToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectNoPartsButton As Button
    Friend WithEvents SelectAllPartsButton As Button
    Friend WithEvents DuplicateCategoryButton As Button
    Friend WithEvents RemoveCategoryButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents RemovalConfirmationCheckBox As CheckBox
    Friend WithEvents NewPartButton As Button
    Friend WithEvents RemovePartButton As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ApplyButton As Button
    Friend WithEvents WarningButton As Button
    Friend WithEvents RenameCategoryButton As Button
    Friend WithEvents RenamePartButton As Button
    Friend WithEvents PartsListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents EditTextBox As TextBox
    Friend WithEvents RenamePartDescriptionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenamePartDescriptionButton As Button
    Friend WithEvents MovePartDownButton As Button
    Friend WithEvents MovePartUpButton As Button
    Friend WithEvents MoveUpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
End Class
