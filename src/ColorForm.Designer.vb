<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColorForm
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
        Me.MaskColorListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GradientsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.GradientTabs = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ColorContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CreateNewGradientsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1.SuspendLayout()
        Me.GradientTabs.SuspendLayout()
        Me.ColorContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.MaskColorListView)
        Me.GroupBox1.Controls.Add(Me.GradientTabs)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 356)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Colors"
        '
        'MaskColorListView
        '
        Me.MaskColorListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaskColorListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.MaskColorListView.FullRowSelect = True
        Me.MaskColorListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.MaskColorListView.Location = New System.Drawing.Point(16, 22)
        Me.MaskColorListView.MultiSelect = False
        Me.MaskColorListView.Name = "MaskColorListView"
        Me.MaskColorListView.Size = New System.Drawing.Size(240, 116)
        Me.MaskColorListView.SmallImageList = Me.GradientsImageList
        Me.MaskColorListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.MaskColorListView.TabIndex = 2
        Me.MaskColorListView.UseCompatibleStateImageBehavior = False
        Me.MaskColorListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 200
        '
        'GradientsImageList
        '
        Me.GradientsImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.GradientsImageList.ImageSize = New System.Drawing.Size(24, 24)
        Me.GradientsImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'GradientTabs
        '
        Me.GradientTabs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GradientTabs.Controls.Add(Me.TabPage1)
        Me.GradientTabs.Controls.Add(Me.TabPage2)
        Me.GradientTabs.Location = New System.Drawing.Point(8, 144)
        Me.GradientTabs.Multiline = True
        Me.GradientTabs.Name = "GradientTabs"
        Me.GradientTabs.SelectedIndex = 0
        Me.GradientTabs.Size = New System.Drawing.Size(256, 207)
        Me.GradientTabs.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(248, 179)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(248, 179)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ColorContextMenuStrip
        '
        Me.ColorContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateNewGradientsToolStripMenuItem})
        Me.ColorContextMenuStrip.Name = "ColorContextMenuStrip"
        Me.ColorContextMenuStrip.Size = New System.Drawing.Size(195, 26)
        '
        'CreateNewGradientsToolStripMenuItem
        '
        Me.CreateNewGradientsToolStripMenuItem.Name = "CreateNewGradientsToolStripMenuItem"
        Me.CreateNewGradientsToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.CreateNewGradientsToolStripMenuItem.Text = "Create new gradients..."
        '
        'ColorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(281, 365)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ColorForm"
        Me.Text = "ColorForm"
        Me.GroupBox1.ResumeLayout(False)
        Me.GradientTabs.ResumeLayout(False)
        Me.ColorContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GradientTabs As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GradientsImageList As ImageList
    Friend WithEvents MaskColorListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColorContextMenuStrip As ContextMenuStrip
    Friend WithEvents CreateNewGradientsToolStripMenuItem As ToolStripMenuItem
End Class
