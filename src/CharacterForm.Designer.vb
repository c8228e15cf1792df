<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CharacterForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ElementsListView = New System.Windows.Forms.ListView()
        Me.ElementContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditResourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BrowseResourceDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteElementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElementsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ShowCreditsButton = New System.Windows.Forms.Button()
        Me.OffsetGroupBox = New System.Windows.Forms.GroupBox()
        Me.RotationRightButton = New System.Windows.Forms.Button()
        Me.RotationLeftButton = New System.Windows.Forms.Button()
        Me.OffsetLabel = New System.Windows.Forms.Label()
        Me.OffsetUpButton = New System.Windows.Forms.Button()
        Me.OffsetLeftButton = New System.Windows.Forms.Button()
        Me.OffsetRightButton = New System.Windows.Forms.Button()
        Me.OffsetDownButton = New System.Windows.Forms.Button()
        Me.RemoveElementButton = New System.Windows.Forms.Button()
        Me.MouseTimer = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.ElementContextMenuStrip.SuspendLayout()
        Me.OffsetGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TabControl1)
        Me.GroupBox1.Controls.Add(Me.ShowCreditsButton)
        Me.GroupBox1.Controls.Add(Me.OffsetGroupBox)
        Me.GroupBox1.Controls.Add(Me.RemoveElementButton)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(274, 450)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Character Data"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(11, 22)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(262, 300)
        Me.TabControl1.TabIndex = 8
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ElementsListView)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(254, 272)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Icons"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ElementsListView
        '
        Me.ElementsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElementsListView.ContextMenuStrip = Me.ElementContextMenuStrip
        Me.ElementsListView.GridLines = True
        Me.ElementsListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ElementsListView.LabelWrap = False
        Me.ElementsListView.LargeImageList = Me.ElementsImageList
        Me.ElementsListView.Location = New System.Drawing.Point(6, 6)
        Me.ElementsListView.MultiSelect = False
        Me.ElementsListView.Name = "ElementsListView"
        Me.ElementsListView.ShowItemToolTips = True
        Me.ElementsListView.Size = New System.Drawing.Size(242, 260)
        Me.ElementsListView.TabIndex = 0
        Me.ElementsListView.TileSize = New System.Drawing.Size(55, 50)
        Me.ElementsListView.UseCompatibleStateImageBehavior = False
        Me.ElementsListView.View = System.Windows.Forms.View.Tile
        '
        'ElementContextMenuStrip
        '
        Me.ElementContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditResourceToolStripMenuItem, Me.BrowseResourceDirectoryToolStripMenuItem, Me.ToolStripMenuItem1, Me.DeleteElementToolStripMenuItem})
        Me.ElementContextMenuStrip.Name = "ElementContextMenuStrip"
        Me.ElementContextMenuStrip.Size = New System.Drawing.Size(266, 98)
        '
        'EditResourceToolStripMenuItem
        '
        Me.EditResourceToolStripMenuItem.Enabled = False
        Me.EditResourceToolStripMenuItem.Name = "EditResourceToolStripMenuItem"
        Me.EditResourceToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.EditResourceToolStripMenuItem.Text = "Edit element resource..."
        '
        'BrowseResourceDirectoryToolStripMenuItem
        '
        Me.BrowseResourceDirectoryToolStripMenuItem.Enabled = False
        Me.BrowseResourceDirectoryToolStripMenuItem.Name = "BrowseResourceDirectoryToolStripMenuItem"
        Me.BrowseResourceDirectoryToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.BrowseResourceDirectoryToolStripMenuItem.Text = "Browse element resource directory..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(262, 6)
        '
        'DeleteElementToolStripMenuItem
        '
        Me.DeleteElementToolStripMenuItem.Enabled = False
        Me.DeleteElementToolStripMenuItem.Name = "DeleteElementToolStripMenuItem"
        Me.DeleteElementToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.DeleteElementToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteElementToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.DeleteElementToolStripMenuItem.Text = "Delete element"
        '
        'ElementsImageList
        '
        Me.ElementsImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ElementsImageList.ImageSize = New System.Drawing.Size(32, 32)
        Me.ElementsImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ShowCreditsButton
        '
        Me.ShowCreditsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShowCreditsButton.Location = New System.Drawing.Point(166, 328)
        Me.ShowCreditsButton.Name = "ShowCreditsButton"
        Me.ShowCreditsButton.Size = New System.Drawing.Size(100, 24)
        Me.ShowCreditsButton.TabIndex = 2
        Me.ShowCreditsButton.Text = "Show credits"
        Me.ShowCreditsButton.UseVisualStyleBackColor = True
        '
        'OffsetGroupBox
        '
        Me.OffsetGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OffsetGroupBox.Controls.Add(Me.RotationRightButton)
        Me.OffsetGroupBox.Controls.Add(Me.RotationLeftButton)
        Me.OffsetGroupBox.Controls.Add(Me.OffsetLabel)
        Me.OffsetGroupBox.Controls.Add(Me.OffsetUpButton)
        Me.OffsetGroupBox.Controls.Add(Me.OffsetLeftButton)
        Me.OffsetGroupBox.Controls.Add(Me.OffsetRightButton)
        Me.OffsetGroupBox.Controls.Add(Me.OffsetDownButton)
        Me.OffsetGroupBox.Location = New System.Drawing.Point(11, 354)
        Me.OffsetGroupBox.Name = "OffsetGroupBox"
        Me.OffsetGroupBox.Size = New System.Drawing.Size(255, 87)
        Me.OffsetGroupBox.TabIndex = 7
        Me.OffsetGroupBox.TabStop = False
        Me.OffsetGroupBox.Text = "Offsets"
        '
        'RotationRightButton
        '
        Me.RotationRightButton.Enabled = False
        Me.RotationRightButton.Location = New System.Drawing.Point(61, 17)
        Me.RotationRightButton.Name = "RotationRightButton"
        Me.RotationRightButton.Size = New System.Drawing.Size(25, 25)
        Me.RotationRightButton.TabIndex = 9
        Me.RotationRightButton.Text = "↷"
        Me.RotationRightButton.UseVisualStyleBackColor = True
        Me.RotationRightButton.Visible = False
        '
        'RotationLeftButton
        '
        Me.RotationLeftButton.Enabled = False
        Me.RotationLeftButton.Location = New System.Drawing.Point(6, 17)
        Me.RotationLeftButton.Name = "RotationLeftButton"
        Me.RotationLeftButton.Size = New System.Drawing.Size(25, 25)
        Me.RotationLeftButton.TabIndex = 8
        Me.RotationLeftButton.Text = "↶"
        Me.RotationLeftButton.UseVisualStyleBackColor = True
        Me.RotationLeftButton.Visible = False
        '
        'OffsetLabel
        '
        Me.OffsetLabel.Location = New System.Drawing.Point(102, 14)
        Me.OffsetLabel.Name = "OffsetLabel"
        Me.OffsetLabel.Size = New System.Drawing.Size(82, 61)
        Me.OffsetLabel.TabIndex = 7
        Me.OffsetLabel.Text = "X : 0" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Y : 0"
        Me.OffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OffsetLabel.Visible = False
        '
        'OffsetUpButton
        '
        Me.OffsetUpButton.Enabled = False
        Me.OffsetUpButton.Location = New System.Drawing.Point(33, 28)
        Me.OffsetUpButton.Name = "OffsetUpButton"
        Me.OffsetUpButton.Size = New System.Drawing.Size(25, 25)
        Me.OffsetUpButton.TabIndex = 4
        Me.OffsetUpButton.Text = "↑"
        Me.OffsetUpButton.UseVisualStyleBackColor = True
        '
        'OffsetLeftButton
        '
        Me.OffsetLeftButton.Enabled = False
        Me.OffsetLeftButton.Location = New System.Drawing.Point(6, 43)
        Me.OffsetLeftButton.Name = "OffsetLeftButton"
        Me.OffsetLeftButton.Size = New System.Drawing.Size(25, 25)
        Me.OffsetLeftButton.TabIndex = 3
        Me.OffsetLeftButton.Text = "←"
        Me.OffsetLeftButton.UseVisualStyleBackColor = True
        '
        'OffsetRightButton
        '
        Me.OffsetRightButton.Enabled = False
        Me.OffsetRightButton.Location = New System.Drawing.Point(61, 43)
        Me.OffsetRightButton.Name = "OffsetRightButton"
        Me.OffsetRightButton.Size = New System.Drawing.Size(25, 25)
        Me.OffsetRightButton.TabIndex = 5
        Me.OffsetRightButton.Text = "→"
        Me.OffsetRightButton.UseVisualStyleBackColor = True
        '
        'OffsetDownButton
        '
        Me.OffsetDownButton.Enabled = False
        Me.OffsetDownButton.Location = New System.Drawing.Point(33, 53)
        Me.OffsetDownButton.Name = "OffsetDownButton"
        Me.OffsetDownButton.Size = New System.Drawing.Size(25, 25)
        Me.OffsetDownButton.TabIndex = 6
        Me.OffsetDownButton.Text = "↓"
        Me.OffsetDownButton.UseVisualStyleBackColor = True
        '
        'RemoveElementButton
        '
        Me.RemoveElementButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RemoveElementButton.Enabled = False
        Me.RemoveElementButton.Location = New System.Drawing.Point(11, 328)
        Me.RemoveElementButton.Name = "RemoveElementButton"
        Me.RemoveElementButton.Size = New System.Drawing.Size(63, 24)
        Me.RemoveElementButton.TabIndex = 1
        Me.RemoveElementButton.Text = "Remove"
        Me.RemoveElementButton.UseVisualStyleBackColor = True
        '
        'MouseTimer
        '
        Me.MouseTimer.Interval = 80
        '
        'CharacterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(281, 455)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "CharacterForm"
        Me.Text = "CharacterForm"
        Me.GroupBox1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ElementContextMenuStrip.ResumeLayout(False)
        Me.OffsetGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ElementsListView As ListView
    Friend WithEvents ElementsImageList As ImageList
    Friend WithEvents RemoveElementButton As Button
    Friend WithEvents ShowCreditsButton As Button
    Friend WithEvents OffsetGroupBox As GroupBox
    Friend WithEvents OffsetUpButton As Button
    Friend WithEvents OffsetLeftButton As Button
    Friend WithEvents OffsetRightButton As Button
    Friend WithEvents OffsetDownButton As Button
    Friend WithEvents MouseTimer As Timer
    Friend WithEvents OffsetLabel As Label
    Friend WithEvents RotationRightButton As Button
    Friend WithEvents RotationLeftButton As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents ElementContextMenuStrip As ContextMenuStrip
    Friend WithEvents EditResourceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BrowseResourceDirectoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents DeleteElementToolStripMenuItem As ToolStripMenuItem
End Class
