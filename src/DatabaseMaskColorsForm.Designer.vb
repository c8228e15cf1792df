<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseMaskColorsForm
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseMaskColorsForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GradientCategoryListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DeleteMaskButton = New System.Windows.Forms.Button()
        Me.EditColorButton = New System.Windows.Forms.Button()
        Me.PropagatesCheckBox = New System.Windows.Forms.CheckBox()
        Me.EditMaskNameButton = New System.Windows.Forms.Button()
        Me.EditMaskKeyButton = New System.Windows.Forms.Button()
        Me.NewMaskButton = New System.Windows.Forms.Button()
        Me.EditLabelComboBox = New System.Windows.Forms.ComboBox()
        Me.EditLabelTextBox = New System.Windows.Forms.TextBox()
        Me.MaskColorListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MaskColorContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewMaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RenameMaskKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameMaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditPropagationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnablePropagationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisablePropagationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteMaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.RemovalConfirmationCheckBox = New System.Windows.Forms.CheckBox()
        Me.WarningButton = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.MaskColorContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(716, 154)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.GradientCategoryListView)
        Me.GroupBox1.Controls.Add(Me.DeleteMaskButton)
        Me.GroupBox1.Controls.Add(Me.EditColorButton)
        Me.GroupBox1.Controls.Add(Me.PropagatesCheckBox)
        Me.GroupBox1.Controls.Add(Me.EditMaskNameButton)
        Me.GroupBox1.Controls.Add(Me.EditMaskKeyButton)
        Me.GroupBox1.Controls.Add(Me.NewMaskButton)
        Me.GroupBox1.Controls.Add(Me.EditLabelComboBox)
        Me.GroupBox1.Controls.Add(Me.EditLabelTextBox)
        Me.GroupBox1.Controls.Add(Me.MaskColorListView)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 187)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(717, 329)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(546, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 15)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Gradient categories"
        '
        'GradientCategoryListView
        '
        Me.GradientCategoryListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GradientCategoryListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.GradientCategoryListView.FullRowSelect = True
        Me.GradientCategoryListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.GradientCategoryListView.Location = New System.Drawing.Point(546, 34)
        Me.GradientCategoryListView.MultiSelect = False
        Me.GradientCategoryListView.Name = "GradientCategoryListView"
        Me.GradientCategoryListView.Size = New System.Drawing.Size(168, 279)
        Me.GradientCategoryListView.TabIndex = 9
        Me.GradientCategoryListView.UseCompatibleStateImageBehavior = False
        Me.GradientCategoryListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Category"
        Me.ColumnHeader4.Width = 150
        '
        'DeleteMaskButton
        '
        Me.DeleteMaskButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteMaskButton.Enabled = False
        Me.DeleteMaskButton.Location = New System.Drawing.Point(455, 288)
        Me.DeleteMaskButton.Name = "DeleteMaskButton"
        Me.DeleteMaskButton.Size = New System.Drawing.Size(85, 25)
        Me.DeleteMaskButton.TabIndex = 8
        Me.DeleteMaskButton.Text = "Delete mask"
        Me.DeleteMaskButton.UseVisualStyleBackColor = True
        '
        'EditColorButton
        '
        Me.EditColorButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditColorButton.Enabled = False
        Me.EditColorButton.Location = New System.Drawing.Point(455, 113)
        Me.EditColorButton.Name = "EditColorButton"
        Me.EditColorButton.Size = New System.Drawing.Size(85, 25)
        Me.EditColorButton.TabIndex = 7
        Me.EditColorButton.Text = "Edit color"
        Me.EditColorButton.UseVisualStyleBackColor = True
        '
        'PropagatesCheckBox
        '
        Me.PropagatesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PropagatesCheckBox.AutoSize = True
        Me.PropagatesCheckBox.Enabled = False
        Me.PropagatesCheckBox.Location = New System.Drawing.Point(455, 144)
        Me.PropagatesCheckBox.Name = "PropagatesCheckBox"
        Me.PropagatesCheckBox.Size = New System.Drawing.Size(85, 19)
        Me.PropagatesCheckBox.TabIndex = 6
        Me.PropagatesCheckBox.Text = "Propagates"
        Me.PropagatesCheckBox.UseVisualStyleBackColor = True
        '
        'EditMaskNameButton
        '
        Me.EditMaskNameButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditMaskNameButton.Enabled = False
        Me.EditMaskNameButton.Location = New System.Drawing.Point(455, 82)
        Me.EditMaskNameButton.Name = "EditMaskNameButton"
        Me.EditMaskNameButton.Size = New System.Drawing.Size(85, 25)
        Me.EditMaskNameButton.TabIndex = 5
        Me.EditMaskNameButton.Text = "Edit name"
        Me.EditMaskNameButton.UseVisualStyleBackColor = True
        '
        'EditMaskKeyButton
        '
        Me.EditMaskKeyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditMaskKeyButton.Enabled = False
        Me.EditMaskKeyButton.Location = New System.Drawing.Point(455, 51)
        Me.EditMaskKeyButton.Name = "EditMaskKeyButton"
        Me.EditMaskKeyButton.Size = New System.Drawing.Size(85, 25)
        Me.EditMaskKeyButton.TabIndex = 4
        Me.EditMaskKeyButton.Text = "Edit key"
        Me.EditMaskKeyButton.UseVisualStyleBackColor = True
        '
        'NewMaskButton
        '
        Me.NewMaskButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewMaskButton.Location = New System.Drawing.Point(455, 20)
        Me.NewMaskButton.Name = "NewMaskButton"
        Me.NewMaskButton.Size = New System.Drawing.Size(85, 25)
        Me.NewMaskButton.TabIndex = 3
        Me.NewMaskButton.Text = "New mask"
        Me.NewMaskButton.UseVisualStyleBackColor = True
        '
        'EditLabelComboBox
        '
        Me.EditLabelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EditLabelComboBox.FormattingEnabled = True
        Me.EditLabelComboBox.Items.AddRange(New Object() {"Yes", "No"})
        Me.EditLabelComboBox.Location = New System.Drawing.Point(279, 34)
        Me.EditLabelComboBox.Name = "EditLabelComboBox"
        Me.EditLabelComboBox.Size = New System.Drawing.Size(55, 23)
        Me.EditLabelComboBox.TabIndex = 2
        Me.EditLabelComboBox.Visible = False
        '
        'EditLabelTextBox
        '
        Me.EditLabelTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EditLabelTextBox.Location = New System.Drawing.Point(201, 34)
        Me.EditLabelTextBox.Multiline = True
        Me.EditLabelTextBox.Name = "EditLabelTextBox"
        Me.EditLabelTextBox.Size = New System.Drawing.Size(61, 23)
        Me.EditLabelTextBox.TabIndex = 1
        Me.EditLabelTextBox.Visible = False
        '
        'MaskColorListView
        '
        Me.MaskColorListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaskColorListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.MaskColorListView.ContextMenuStrip = Me.MaskColorContextMenuStrip
        Me.MaskColorListView.FullRowSelect = True
        Me.MaskColorListView.GridLines = True
        Me.MaskColorListView.Location = New System.Drawing.Point(12, 20)
        Me.MaskColorListView.MultiSelect = False
        Me.MaskColorListView.Name = "MaskColorListView"
        Me.MaskColorListView.Size = New System.Drawing.Size(437, 293)
        Me.MaskColorListView.SmallImageList = Me.ColorImageList
        Me.MaskColorListView.TabIndex = 0
        Me.MaskColorListView.UseCompatibleStateImageBehavior = False
        Me.MaskColorListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Key"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Propagates"
        Me.ColumnHeader3.Width = 68
        '
        'MaskColorContextMenuStrip
        '
        Me.MaskColorContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewMaskToolStripMenuItem, Me.ToolStripMenuItem1, Me.RenameMaskKeyToolStripMenuItem, Me.RenameMaskToolStripMenuItem, Me.EditPropagationToolStripMenuItem, Me.EditColorToolStripMenuItem, Me.ToolStripMenuItem2, Me.DeleteMaskToolStripMenuItem})
        Me.MaskColorContextMenuStrip.Name = "MaskColorContextMenuStrip"
        Me.MaskColorContextMenuStrip.Size = New System.Drawing.Size(170, 148)
        '
        'NewMaskToolStripMenuItem
        '
        Me.NewMaskToolStripMenuItem.Name = "NewMaskToolStripMenuItem"
        Me.NewMaskToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.NewMaskToolStripMenuItem.Text = "New mask"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(166, 6)
        '
        'RenameMaskKeyToolStripMenuItem
        '
        Me.RenameMaskKeyToolStripMenuItem.Enabled = False
        Me.RenameMaskKeyToolStripMenuItem.Name = "RenameMaskKeyToolStripMenuItem"
        Me.RenameMaskKeyToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.RenameMaskKeyToolStripMenuItem.Text = "Rename mask key"
        '
        'RenameMaskToolStripMenuItem
        '
        Me.RenameMaskToolStripMenuItem.Enabled = False
        Me.RenameMaskToolStripMenuItem.Name = "RenameMaskToolStripMenuItem"
        Me.RenameMaskToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.RenameMaskToolStripMenuItem.Text = "Rename mask"
        '
        'EditPropagationToolStripMenuItem
        '
        Me.EditPropagationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnablePropagationToolStripMenuItem, Me.DisablePropagationToolStripMenuItem})
        Me.EditPropagationToolStripMenuItem.Enabled = False
        Me.EditPropagationToolStripMenuItem.Name = "EditPropagationToolStripMenuItem"
        Me.EditPropagationToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.EditPropagationToolStripMenuItem.Text = "Edit propagation"
        '
        'EnablePropagationToolStripMenuItem
        '
        Me.EnablePropagationToolStripMenuItem.Enabled = False
        Me.EnablePropagationToolStripMenuItem.Name = "EnablePropagationToolStripMenuItem"
        Me.EnablePropagationToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.EnablePropagationToolStripMenuItem.Text = "Enable"
        '
        'DisablePropagationToolStripMenuItem
        '
        Me.DisablePropagationToolStripMenuItem.Enabled = False
        Me.DisablePropagationToolStripMenuItem.Name = "DisablePropagationToolStripMenuItem"
        Me.DisablePropagationToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.DisablePropagationToolStripMenuItem.Text = "Disable"
        '
        'EditColorToolStripMenuItem
        '
        Me.EditColorToolStripMenuItem.Enabled = False
        Me.EditColorToolStripMenuItem.Name = "EditColorToolStripMenuItem"
        Me.EditColorToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.EditColorToolStripMenuItem.Text = "Edit color"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(166, 6)
        '
        'DeleteMaskToolStripMenuItem
        '
        Me.DeleteMaskToolStripMenuItem.Enabled = False
        Me.DeleteMaskToolStripMenuItem.Name = "DeleteMaskToolStripMenuItem"
        Me.DeleteMaskToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.DeleteMaskToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteMaskToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.DeleteMaskToolStripMenuItem.Text = "Delete mask"
        '
        'ColorImageList
        '
        Me.ColorImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ColorImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ColorImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'RemovalConfirmationCheckBox
        '
        Me.RemovalConfirmationCheckBox.AutoSize = True
        Me.RemovalConfirmationCheckBox.Checked = True
        Me.RemovalConfirmationCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RemovalConfirmationCheckBox.Location = New System.Drawing.Point(12, 162)
        Me.RemovalConfirmationCheckBox.Name = "RemovalConfirmationCheckBox"
        Me.RemovalConfirmationCheckBox.Size = New System.Drawing.Size(218, 19)
        Me.RemovalConfirmationCheckBox.TabIndex = 4
        Me.RemovalConfirmationCheckBox.Text = "Ask for confirmation before deletion"
        Me.RemovalConfirmationCheckBox.UseVisualStyleBackColor = True
        '
        'WarningButton
        '
        Me.WarningButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WarningButton.Enabled = False
        Me.WarningButton.Location = New System.Drawing.Point(610, 157)
        Me.WarningButton.Name = "WarningButton"
        Me.WarningButton.Size = New System.Drawing.Size(112, 26)
        Me.WarningButton.TabIndex = 9
        Me.WarningButton.Text = "Warnings (0)"
        Me.WarningButton.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Location = New System.Drawing.Point(464, 522)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(126, 27)
        Me.ButtonCancel.TabIndex = 10
        Me.ButtonCancel.Text = "Cancel and Close"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.Location = New System.Drawing.Point(596, 522)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(126, 27)
        Me.ApplyButton.TabIndex = 11
        Me.ApplyButton.Text = "Apply and Close"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'DatabaseMaskColorsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(734, 561)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.WarningButton)
        Me.Controls.Add(Me.RemovalConfirmationCheckBox)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(750, 600)
        Me.Name = "DatabaseMaskColorsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RPG Maker Extended Generator - Mask colors"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MaskColorContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RemovalConfirmationCheckBox As CheckBox
    Friend WithEvents WarningButton As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ApplyButton As Button
    Friend WithEvents MaskColorListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColorImageList As ImageList
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents EditLabelComboBox As ComboBox
    Friend WithEvents EditLabelTextBox As TextBox
    Friend WithEvents MaskColorContextMenuStrip As ContextMenuStrip
    Friend WithEvents NewMaskToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents RenameMaskKeyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenameMaskToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditPropagationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents DeleteMaskToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnablePropagationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DisablePropagationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditColorButton As Button
    Friend WithEvents PropagatesCheckBox As CheckBox
    Friend WithEvents EditMaskNameButton As Button
    Friend WithEvents EditMaskKeyButton As Button
    Friend WithEvents NewMaskButton As Button
    Friend WithEvents GradientCategoryListView As ListView
    Friend WithEvents DeleteMaskButton As Button
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents Label2 As Label
End Class
