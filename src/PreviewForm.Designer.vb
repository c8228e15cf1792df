<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreviewForm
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
        Me.PreviewPanel = New System.Windows.Forms.Panel()
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TileEditionCheckBox = New System.Windows.Forms.CheckBox()
        Me.ZoomLevelLabel = New System.Windows.Forms.Label()
        Me.ResetZoomButton = New System.Windows.Forms.Button()
        Me.ZoomInButton = New System.Windows.Forms.Button()
        Me.ZoomOutButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ZoomTrackBar = New System.Windows.Forms.TrackBar()
        Me.TemplateConfigurationLabel = New System.Windows.Forms.Label()
        Me.TemplateConfigurationComboBox = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TemplateConfigurationToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ExportContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExportPicturesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreviewPanel.SuspendLayout()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.ZoomTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.ExportContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'PreviewPanel
        '
        Me.PreviewPanel.AllowDrop = True
        Me.PreviewPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviewPanel.AutoScroll = True
        Me.PreviewPanel.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PreviewPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewPanel.Controls.Add(Me.PreviewPictureBox)
        Me.PreviewPanel.Location = New System.Drawing.Point(0, 0)
        Me.PreviewPanel.Name = "PreviewPanel"
        Me.PreviewPanel.Size = New System.Drawing.Size(800, 409)
        Me.PreviewPanel.TabIndex = 0
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PreviewPictureBox.Name = "PreviewPictureBox"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(498, 306)
        Me.PreviewPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PreviewPictureBox.TabIndex = 0
        Me.PreviewPictureBox.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TileEditionCheckBox)
        Me.Panel1.Controls.Add(Me.ZoomLevelLabel)
        Me.Panel1.Controls.Add(Me.ResetZoomButton)
        Me.Panel1.Controls.Add(Me.ZoomInButton)
        Me.Panel1.Controls.Add(Me.ZoomOutButton)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ZoomTrackBar)
        Me.Panel1.Controls.Add(Me.TemplateConfigurationLabel)
        Me.Panel1.Controls.Add(Me.TemplateConfigurationComboBox)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(800, 35)
        Me.Panel1.TabIndex = 1
        '
        'TileEditionCheckBox
        '
        Me.TileEditionCheckBox.AutoSize = True
        Me.TileEditionCheckBox.Location = New System.Drawing.Point(312, 8)
        Me.TileEditionCheckBox.Name = "TileEditionCheckBox"
        Me.TileEditionCheckBox.Size = New System.Drawing.Size(84, 19)
        Me.TileEditionCheckBox.TabIndex = 8
        Me.TileEditionCheckBox.Text = "Tile Edition"
        Me.TileEditionCheckBox.UseVisualStyleBackColor = True
        '
        'ZoomLevelLabel
        '
        Me.ZoomLevelLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomLevelLabel.Location = New System.Drawing.Point(529, 12)
        Me.ZoomLevelLabel.Name = "ZoomLevelLabel"
        Me.ZoomLevelLabel.Size = New System.Drawing.Size(43, 16)
        Me.ZoomLevelLabel.TabIndex = 7
        Me.ZoomLevelLabel.Text = "100 %"
        '
        'ResetZoomButton
        '
        Me.ResetZoomButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResetZoomButton.Location = New System.Drawing.Point(739, 9)
        Me.ResetZoomButton.Name = "ResetZoomButton"
        Me.ResetZoomButton.Size = New System.Drawing.Size(51, 20)
        Me.ResetZoomButton.TabIndex = 6
        Me.ResetZoomButton.Text = "Reset"
        Me.ResetZoomButton.UseVisualStyleBackColor = True
        '
        'ZoomInButton
        '
        Me.ZoomInButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomInButton.Location = New System.Drawing.Point(711, 9)
        Me.ZoomInButton.Name = "ZoomInButton"
        Me.ZoomInButton.Size = New System.Drawing.Size(20, 20)
        Me.ZoomInButton.TabIndex = 5
        Me.ZoomInButton.Text = "+"
        Me.ZoomInButton.UseVisualStyleBackColor = True
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomOutButton.Location = New System.Drawing.Point(575, 9)
        Me.ZoomOutButton.Name = "ZoomOutButton"
        Me.ZoomOutButton.Size = New System.Drawing.Size(20, 20)
        Me.ZoomOutButton.TabIndex = 4
        Me.ZoomOutButton.Text = "-"
        Me.ZoomOutButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(460, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Zoom level:"
        '
        'ZoomTrackBar
        '
        Me.ZoomTrackBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomTrackBar.LargeChange = 50
        Me.ZoomTrackBar.Location = New System.Drawing.Point(601, 11)
        Me.ZoomTrackBar.Maximum = 200
        Me.ZoomTrackBar.Minimum = 50
        Me.ZoomTrackBar.Name = "ZoomTrackBar"
        Me.ZoomTrackBar.Size = New System.Drawing.Size(104, 45)
        Me.ZoomTrackBar.SmallChange = 10
        Me.ZoomTrackBar.TabIndex = 2
        Me.ZoomTrackBar.TickFrequency = 10
        Me.ZoomTrackBar.Value = 100
        '
        'TemplateConfigurationLabel
        '
        Me.TemplateConfigurationLabel.AutoSize = True
        Me.TemplateConfigurationLabel.Location = New System.Drawing.Point(3, 9)
        Me.TemplateConfigurationLabel.Name = "TemplateConfigurationLabel"
        Me.TemplateConfigurationLabel.Size = New System.Drawing.Size(130, 15)
        Me.TemplateConfigurationLabel.TabIndex = 1
        Me.TemplateConfigurationLabel.Text = "Template configuration"
        '
        'TemplateConfigurationComboBox
        '
        Me.TemplateConfigurationComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.TemplateConfigurationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TemplateConfigurationComboBox.FormattingEnabled = True
        Me.TemplateConfigurationComboBox.Location = New System.Drawing.Point(139, 4)
        Me.TemplateConfigurationComboBox.Name = "TemplateConfigurationComboBox"
        Me.TemplateConfigurationComboBox.Size = New System.Drawing.Size(167, 24)
        Me.TemplateConfigurationComboBox.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.PreviewPanel)
        Me.Panel2.Location = New System.Drawing.Point(0, 41)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(800, 409)
        Me.Panel2.TabIndex = 2
        '
        'ExportContextMenuStrip
        '
        Me.ExportContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportPicturesToolStripMenuItem})
        Me.ExportContextMenuStrip.Name = "ExportContextMenuStrip"
        Me.ExportContextMenuStrip.Size = New System.Drawing.Size(181, 48)
        '
        'ExportPicturesToolStripMenuItem
        '
        Me.ExportPicturesToolStripMenuItem.Name = "ExportPicturesToolStripMenuItem"
        Me.ExportPicturesToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ExportPicturesToolStripMenuItem.Text = "Export Pictures..."
        '
        'PreviewForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "PreviewForm"
        Me.Text = "PreviewForm"
        Me.PreviewPanel.ResumeLayout(False)
        Me.PreviewPanel.PerformLayout()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ZoomTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ExportContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PreviewPanel As Panel
    Friend WithEvents PreviewPictureBox As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents ZoomTrackBar As TrackBar
    Friend WithEvents TemplateConfigurationLabel As Label
    Friend WithEvents TemplateConfigurationComboBox As ComboBox
    Friend WithEvents TemplateConfigurationToolTip As ToolTip
    Friend WithEvents ZoomLevelLabel As Label
    Friend WithEvents ResetZoomButton As Button
    Friend WithEvents ZoomInButton As Button
    Friend WithEvents ZoomOutButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents TileEditionCheckBox As CheckBox
    Friend WithEvents ExportContextMenuStrip As ContextMenuStrip
    Friend WithEvents ExportPicturesToolStripMenuItem As ToolStripMenuItem
End Class
