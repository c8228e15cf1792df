<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RandomizationRulesForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RandomizationRulesForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PartsListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PartContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditProbabilityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetProbabilityTo0ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetProbabilityTo100ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetCategoryToDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SetPartsListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SetLabel = New System.Windows.Forms.Label()
        Me.RemoveSetButton = New System.Windows.Forms.Button()
        Me.LoadSetButton = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CategoryListBox = New System.Windows.Forms.ListBox()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ListViewTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PartEditComboBox = New System.Windows.Forms.ComboBox()
        Me.PartEditTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ResetRulesButton = New System.Windows.Forms.Button()
        Me.EditCategoryButton = New System.Windows.Forms.Button()
        Me.EditProbabilityButton = New System.Windows.Forms.Button()
        Me.SaveRulesButton = New System.Windows.Forms.Button()
        Me.LoadRulesButton = New System.Windows.Forms.Button()
        Me.PartContextMenuStrip.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(18, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(731, 104)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'PartsListView
        '
        Me.PartsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PartsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.PartsListView.ContextMenuStrip = Me.PartContextMenuStrip
        Me.PartsListView.FullRowSelect = True
        Me.PartsListView.GridLines = True
        Me.PartsListView.Location = New System.Drawing.Point(6, 22)
        Me.PartsListView.MultiSelect = False
        Me.PartsListView.Name = "PartsListView"
        Me.PartsListView.Size = New System.Drawing.Size(388, 463)
        Me.PartsListView.TabIndex = 1
        Me.PartsListView.UseCompatibleStateImageBehavior = False
        Me.PartsListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Part"
        Me.ColumnHeader1.Width = 35
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Probability"
        Me.ColumnHeader2.Width = 70
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Category"
        Me.ColumnHeader3.Width = 70
        '
        'PartContextMenuStrip
        '
        Me.PartContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditProbabilityToolStripMenuItem, Me.SetProbabilityTo0ToolStripMenuItem, Me.SetProbabilityTo100ToolStripMenuItem, Me.ToolStripMenuItem1, Me.EditCategoryToolStripMenuItem, Me.ResetCategoryToDefaultToolStripMenuItem})
        Me.PartContextMenuStrip.Name = "PartContextMenuStrip"
        Me.PartContextMenuStrip.Size = New System.Drawing.Size(206, 120)
        '
        'EditProbabilityToolStripMenuItem
        '
        Me.EditProbabilityToolStripMenuItem.Enabled = False
        Me.EditProbabilityToolStripMenuItem.Name = "EditProbabilityToolStripMenuItem"
        Me.EditProbabilityToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditProbabilityToolStripMenuItem.Text = "Edit probability"
        '
        'SetProbabilityTo0ToolStripMenuItem
        '
        Me.SetProbabilityTo0ToolStripMenuItem.Enabled = False
        Me.SetProbabilityTo0ToolStripMenuItem.Name = "SetProbabilityTo0ToolStripMenuItem"
        Me.SetProbabilityTo0ToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.SetProbabilityTo0ToolStripMenuItem.Text = "Set probability to 0%"
        '
        'SetProbabilityTo100ToolStripMenuItem
        '
        Me.SetProbabilityTo100ToolStripMenuItem.Enabled = False
        Me.SetProbabilityTo100ToolStripMenuItem.Name = "SetProbabilityTo100ToolStripMenuItem"
        Me.SetProbabilityTo100ToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.SetProbabilityTo100ToolStripMenuItem.Text = "Set probability to 100%"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(202, 6)
        '
        'EditCategoryToolStripMenuItem
        '
        Me.EditCategoryToolStripMenuItem.Enabled = False
        Me.EditCategoryToolStripMenuItem.Name = "EditCategoryToolStripMenuItem"
        Me.EditCategoryToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.EditCategoryToolStripMenuItem.Text = "Edit category"
        '
        'ResetCategoryToDefaultToolStripMenuItem
        '
        Me.ResetCategoryToDefaultToolStripMenuItem.Enabled = False
        Me.ResetCategoryToDefaultToolStripMenuItem.Name = "ResetCategoryToDefaultToolStripMenuItem"
        Me.ResetCategoryToDefaultToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.ResetCategoryToDefaultToolStripMenuItem.Text = "Reset category to default"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.SetPartsListView)
        Me.GroupBox1.Controls.Add(Me.SetLabel)
        Me.GroupBox1.Controls.Add(Me.RemoveSetButton)
        Me.GroupBox1.Controls.Add(Me.LoadSetButton)
        Me.GroupBox1.Location = New System.Drawing.Point(418, 276)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(323, 360)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Set"
        '
        'SetPartsListView
        '
        Me.SetPartsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetPartsListView.CheckBoxes = True
        Me.SetPartsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.SetPartsListView.FullRowSelect = True
        Me.SetPartsListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.SetPartsListView.Location = New System.Drawing.Point(6, 82)
        Me.SetPartsListView.MultiSelect = False
        Me.SetPartsListView.Name = "SetPartsListView"
        Me.SetPartsListView.Size = New System.Drawing.Size(305, 259)
        Me.SetPartsListView.TabIndex = 3
        Me.SetPartsListView.UseCompatibleStateImageBehavior = False
        Me.SetPartsListView.View = System.Windows.Forms.View.Details
        Me.SetPartsListView.Visible = False
        '
        'SetLabel
        '
        Me.SetLabel.Location = New System.Drawing.Point(6, 54)
        Me.SetLabel.Name = "SetLabel"
        Me.SetLabel.Size = New System.Drawing.Size(305, 18)
        Me.SetLabel.TabIndex = 2
        Me.SetLabel.Text = "No set has been selected."
        '
        'RemoveSetButton
        '
        Me.RemoveSetButton.Enabled = False
        Me.RemoveSetButton.Location = New System.Drawing.Point(191, 26)
        Me.RemoveSetButton.Name = "RemoveSetButton"
        Me.RemoveSetButton.Size = New System.Drawing.Size(120, 25)
        Me.RemoveSetButton.TabIndex = 1
        Me.RemoveSetButton.Text = "Remove set"
        Me.RemoveSetButton.UseVisualStyleBackColor = True
        '
        'LoadSetButton
        '
        Me.LoadSetButton.Location = New System.Drawing.Point(6, 26)
        Me.LoadSetButton.Name = "LoadSetButton"
        Me.LoadSetButton.Size = New System.Drawing.Size(120, 25)
        Me.LoadSetButton.TabIndex = 0
        Me.LoadSetButton.Text = "Load a set..."
        Me.LoadSetButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.CategoryListBox)
        Me.GroupBox2.Location = New System.Drawing.Point(418, 118)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(326, 152)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Fixed categories"
        '
        'CategoryListBox
        '
        Me.CategoryListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CategoryListBox.FormattingEnabled = True
        Me.CategoryListBox.ItemHeight = 15
        Me.CategoryListBox.Location = New System.Drawing.Point(6, 23)
        Me.CategoryListBox.Name = "CategoryListBox"
        Me.CategoryListBox.Size = New System.Drawing.Size(308, 109)
        Me.CategoryListBox.TabIndex = 0
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.Location = New System.Drawing.Point(618, 642)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(126, 27)
        Me.ApplyButton.TabIndex = 13
        Me.ApplyButton.Text = "Apply and Close"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Location = New System.Drawing.Point(486, 642)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(126, 27)
        Me.ButtonCancel.TabIndex = 12
        Me.ButtonCancel.Text = "Cancel and Close"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ListViewTimer
        '
        '
        'PartEditComboBox
        '
        Me.PartEditComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PartEditComboBox.FormattingEnabled = True
        Me.PartEditComboBox.Items.AddRange(New Object() {"Files", "Mask"})
        Me.PartEditComboBox.Location = New System.Drawing.Point(285, 39)
        Me.PartEditComboBox.Name = "PartEditComboBox"
        Me.PartEditComboBox.Size = New System.Drawing.Size(55, 23)
        Me.PartEditComboBox.TabIndex = 15
        Me.PartEditComboBox.Visible = False
        '
        'PartEditTextBox
        '
        Me.PartEditTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PartEditTextBox.Location = New System.Drawing.Point(218, 40)
        Me.PartEditTextBox.Multiline = True
        Me.PartEditTextBox.Name = "PartEditTextBox"
        Me.PartEditTextBox.Size = New System.Drawing.Size(61, 23)
        Me.PartEditTextBox.TabIndex = 14
        Me.PartEditTextBox.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.ResetRulesButton)
        Me.GroupBox3.Controls.Add(Me.EditCategoryButton)
        Me.GroupBox3.Controls.Add(Me.EditProbabilityButton)
        Me.GroupBox3.Controls.Add(Me.SaveRulesButton)
        Me.GroupBox3.Controls.Add(Me.LoadRulesButton)
        Me.GroupBox3.Controls.Add(Me.PartEditTextBox)
        Me.GroupBox3.Controls.Add(Me.PartEditComboBox)
        Me.GroupBox3.Controls.Add(Me.PartsListView)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 118)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 551)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Rules"
        '
        'ResetRulesButton
        '
        Me.ResetRulesButton.Location = New System.Drawing.Point(290, 491)
        Me.ResetRulesButton.Name = "ResetRulesButton"
        Me.ResetRulesButton.Size = New System.Drawing.Size(99, 52)
        Me.ResetRulesButton.TabIndex = 20
        Me.ResetRulesButton.Text = "Reset rules"
        Me.ResetRulesButton.UseVisualStyleBackColor = True
        '
        'EditCategoryButton
        '
        Me.EditCategoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EditCategoryButton.Enabled = False
        Me.EditCategoryButton.Location = New System.Drawing.Point(6, 520)
        Me.EditCategoryButton.Name = "EditCategoryButton"
        Me.EditCategoryButton.Size = New System.Drawing.Size(100, 25)
        Me.EditCategoryButton.TabIndex = 19
        Me.EditCategoryButton.Text = "Edit Category"
        Me.EditCategoryButton.UseVisualStyleBackColor = True
        '
        'EditProbabilityButton
        '
        Me.EditProbabilityButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EditProbabilityButton.Enabled = False
        Me.EditProbabilityButton.Location = New System.Drawing.Point(6, 491)
        Me.EditProbabilityButton.Name = "EditProbabilityButton"
        Me.EditProbabilityButton.Size = New System.Drawing.Size(100, 25)
        Me.EditProbabilityButton.TabIndex = 18
        Me.EditProbabilityButton.Text = "Edit Probability"
        Me.EditProbabilityButton.UseVisualStyleBackColor = True
        '
        'SaveRulesButton
        '
        Me.SaveRulesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveRulesButton.Location = New System.Drawing.Point(157, 520)
        Me.SaveRulesButton.Name = "SaveRulesButton"
        Me.SaveRulesButton.Size = New System.Drawing.Size(85, 25)
        Me.SaveRulesButton.TabIndex = 17
        Me.SaveRulesButton.Text = "Save Rules..."
        Me.SaveRulesButton.UseVisualStyleBackColor = True
        '
        'LoadRulesButton
        '
        Me.LoadRulesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LoadRulesButton.Location = New System.Drawing.Point(157, 493)
        Me.LoadRulesButton.Name = "LoadRulesButton"
        Me.LoadRulesButton.Size = New System.Drawing.Size(85, 25)
        Me.LoadRulesButton.TabIndex = 16
        Me.LoadRulesButton.Text = "Load Rules..."
        Me.LoadRulesButton.UseVisualStyleBackColor = True
        '
        'RandomizationRulesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(756, 681)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label1)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(768, 600)
        Me.Name = "RandomizationRulesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RPG Maker Extended Generator - Randomization Rules"
        Me.PartContextMenuStrip.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents PartsListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents SetLabel As Label
    Friend WithEvents RemoveSetButton As Button
    Friend WithEvents LoadSetButton As Button
    Friend WithEvents SetPartsListView As ListView
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ApplyButton As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents CategoryListBox As ListBox
    Friend WithEvents ListViewTimer As Timer
    Friend WithEvents PartEditComboBox As ComboBox
    Friend WithEvents PartEditTextBox As TextBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents EditCategoryButton As Button
    Friend WithEvents EditProbabilityButton As Button
    Friend WithEvents SaveRulesButton As Button
    Friend WithEvents LoadRulesButton As Button
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents PartContextMenuStrip As ContextMenuStrip
    Friend WithEvents EditProbabilityToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditCategoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ResetCategoryToDefaultToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetProbabilityTo0ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetProbabilityTo100ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents ResetRulesButton As Button
End Class
