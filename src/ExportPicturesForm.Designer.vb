<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportPicturesForm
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
        Label1 = New Label()
        ExportPanel = New Panel()
        ExportPictureBox = New PictureBox()
        GroupBox1 = New GroupBox()
        TemplatesListBox = New ListBox()
        TemplateConfigurationComboBox = New ComboBox()
        LoadPictureButton = New Button()
        RemovePictureButton = New Button()
        AutomaticTileCheckBox = New CheckBox()
        EraseBackgroundCheckBox = New CheckBox()
        GroupBox2 = New GroupBox()
        SavePictureButton = New Button()
        CloseButton = New Button()
        ExportPanel.SuspendLayout()
        CType(ExportPictureBox, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Label1.Location = New Point(14, 13)
        Label1.Name = "Label1"
        Label1.Size = New Size(986, 40)
        Label1.TabIndex = 0
        Label1.Text = "Use this window to export your pictures. Select the template you want to export and place the character where you want on the sheet. You can load an existing picture to add your character to it."
        ' 
        ' ExportPanel
        ' 
        ExportPanel.AllowDrop = True
        ExportPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ExportPanel.AutoScroll = True
        ExportPanel.BorderStyle = BorderStyle.FixedSingle
        ExportPanel.Controls.Add(ExportPictureBox)
        ExportPanel.Location = New Point(211, 56)
        ExportPanel.Name = "ExportPanel"
        ExportPanel.Size = New Size(789, 472)
        ExportPanel.TabIndex = 1
        ' 
        ' ExportPictureBox
        ' 
        ExportPictureBox.Location = New Point(0, 0)
        ExportPictureBox.Name = "ExportPictureBox"
        ExportPictureBox.Size = New Size(209, 145)
        ExportPictureBox.SizeMode = PictureBoxSizeMode.AutoSize
        ExportPictureBox.TabIndex = 0
        ExportPictureBox.TabStop = False
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        GroupBox1.Controls.Add(TemplatesListBox)
        GroupBox1.Controls.Add(TemplateConfigurationComboBox)
        GroupBox1.Location = New Point(12, 56)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(193, 254)
        GroupBox1.TabIndex = 2
        GroupBox1.TabStop = False
        GroupBox1.Text = "Template configuration"
        ' 
        ' TemplatesListBox
        ' 
        TemplatesListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TemplatesListBox.FormattingEnabled = True
        TemplatesListBox.ItemHeight = 15
        TemplatesListBox.Location = New Point(6, 58)
        TemplatesListBox.Name = "TemplatesListBox"
        TemplatesListBox.Size = New Size(181, 184)
        TemplatesListBox.TabIndex = 1
        ' 
        ' TemplateConfigurationComboBox
        ' 
        TemplateConfigurationComboBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TemplateConfigurationComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        TemplateConfigurationComboBox.FormattingEnabled = True
        TemplateConfigurationComboBox.Location = New Point(6, 22)
        TemplateConfigurationComboBox.Name = "TemplateConfigurationComboBox"
        TemplateConfigurationComboBox.Size = New Size(181, 23)
        TemplateConfigurationComboBox.TabIndex = 0
        ' 
        ' LoadPictureButton
        ' 
        LoadPictureButton.Location = New Point(8, 17)
        LoadPictureButton.Name = "LoadPictureButton"
        LoadPictureButton.Size = New Size(179, 35)
        LoadPictureButton.TabIndex = 3
        LoadPictureButton.Text = "Load an existing image..."
        LoadPictureButton.UseVisualStyleBackColor = True
        ' 
        ' RemovePictureButton
        ' 
        RemovePictureButton.Enabled = False
        RemovePictureButton.Location = New Point(6, 56)
        RemovePictureButton.Name = "RemovePictureButton"
        RemovePictureButton.Size = New Size(179, 33)
        RemovePictureButton.TabIndex = 4
        RemovePictureButton.Text = "Remove loaded image"
        RemovePictureButton.UseVisualStyleBackColor = True
        ' 
        ' AutomaticTileCheckBox
        ' 
        AutomaticTileCheckBox.AutoSize = True
        AutomaticTileCheckBox.Checked = True
        AutomaticTileCheckBox.CheckState = CheckState.Checked
        AutomaticTileCheckBox.Location = New Point(27, 95)
        AutomaticTileCheckBox.Name = "AutomaticTileCheckBox"
        AutomaticTileCheckBox.Size = New Size(147, 19)
        AutomaticTileCheckBox.TabIndex = 5
        AutomaticTileCheckBox.Text = "Automatic tile location"
        AutomaticTileCheckBox.UseVisualStyleBackColor = True
        ' 
        ' EraseBackgroundCheckBox
        ' 
        EraseBackgroundCheckBox.AutoSize = True
        EraseBackgroundCheckBox.Checked = True
        EraseBackgroundCheckBox.CheckState = CheckState.Checked
        EraseBackgroundCheckBox.Location = New Point(27, 117)
        EraseBackgroundCheckBox.Name = "EraseBackgroundCheckBox"
        EraseBackgroundCheckBox.Size = New Size(120, 19)
        EraseBackgroundCheckBox.TabIndex = 6
        EraseBackgroundCheckBox.Text = "Erase background"
        EraseBackgroundCheckBox.UseVisualStyleBackColor = True
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        GroupBox2.Controls.Add(SavePictureButton)
        GroupBox2.Controls.Add(EraseBackgroundCheckBox)
        GroupBox2.Controls.Add(LoadPictureButton)
        GroupBox2.Controls.Add(AutomaticTileCheckBox)
        GroupBox2.Controls.Add(RemovePictureButton)
        GroupBox2.Location = New Point(12, 316)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(194, 182)
        GroupBox2.TabIndex = 7
        GroupBox2.TabStop = False
        ' 
        ' SavePictureButton
        ' 
        SavePictureButton.Location = New Point(8, 140)
        SavePictureButton.Name = "SavePictureButton"
        SavePictureButton.Size = New Size(179, 33)
        SavePictureButton.TabIndex = 7
        SavePictureButton.Text = "Save picture..."
        SavePictureButton.UseVisualStyleBackColor = True
        ' 
        ' CloseButton
        ' 
        CloseButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        CloseButton.Location = New Point(31, 504)
        CloseButton.Name = "CloseButton"
        CloseButton.Size = New Size(155, 29)
        CloseButton.TabIndex = 8
        CloseButton.Text = "Close"
        CloseButton.UseVisualStyleBackColor = True
        ' 
        ' ExportPictures
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1012, 540)
        Controls.Add(CloseButton)
        Controls.Add(GroupBox1)
        Controls.Add(ExportPanel)
        Controls.Add(Label1)
        Controls.Add(GroupBox2)
        MinimizeBox = False
        Name = "ExportPictures"
        StartPosition = FormStartPosition.CenterParent
        Text = "RPG Maker Extended Generator - Export pictures"
        ExportPanel.ResumeLayout(False)
        ExportPanel.PerformLayout()
        CType(ExportPictureBox, ComponentModel.ISupportInitialize).EndInit()
        GroupBox1.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents ExportPanel As Panel
    Friend WithEvents ExportPictureBox As PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TemplateConfigurationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TemplatesListBox As System.Windows.Forms.ListBox
    Friend WithEvents LoadPictureButton As System.Windows.Forms.Button
    Friend WithEvents RemovePictureButton As System.Windows.Forms.Button
    Friend WithEvents AutomaticTileCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EraseBackgroundCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SavePictureButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
