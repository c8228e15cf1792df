<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseGradientGeneratedForm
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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(DatabaseGradientGeneratedForm))
        GradientPictureBox = New PictureBox()
        Label1 = New Label()
        GradientContextMenuStrip = New ContextMenuStrip(components)
        AddNewPointToolStripMenuItem = New ToolStripMenuItem()
        InsertPointBetweenToolStripMenuItem = New ToolStripMenuItem()
        EditSelectedPointToolStripMenuItem = New ToolStripMenuItem()
        RemoveSelectedPointToolStripMenuItem = New ToolStripMenuItem()
        Label2 = New Label()
        Label3 = New Label()
        IndexLabel = New Label()
        SelectedIndexNumericUpDown = New NumericUpDown()
        SelectLeftPointButton = New Button()
        SelectRightPointButton = New Button()
        AllowDraggingTimer = New Timer(components)
        DiscardChangesButton = New Button()
        ApplyChangesButton = New Button()
        SwitchGradientModeButton = New Button()
        CType(GradientPictureBox, ComponentModel.ISupportInitialize).BeginInit()
        GradientContextMenuStrip.SuspendLayout()
        CType(SelectedIndexNumericUpDown, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' GradientPictureBox
        ' 
        GradientPictureBox.BorderStyle = BorderStyle.FixedSingle
        GradientPictureBox.Location = New Point(5, 244)
        GradientPictureBox.Name = "GradientPictureBox"
        GradientPictureBox.Size = New Size(484, 35)
        GradientPictureBox.SizeMode = PictureBoxSizeMode.StretchImage
        GradientPictureBox.TabIndex = 2
        GradientPictureBox.TabStop = False
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(5, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(488, 207)
        Label1.TabIndex = 3
        Label1.Text = resources.GetString("Label1.Text")
        ' 
        ' GradientContextMenuStrip
        ' 
        GradientContextMenuStrip.Items.AddRange(New ToolStripItem() {AddNewPointToolStripMenuItem, InsertPointBetweenToolStripMenuItem, EditSelectedPointToolStripMenuItem, RemoveSelectedPointToolStripMenuItem})
        GradientContextMenuStrip.Name = "GradientContextMenuStrip"
        GradientContextMenuStrip.Size = New Size(195, 92)
        ' 
        ' AddNewPointToolStripMenuItem
        ' 
        AddNewPointToolStripMenuItem.Name = "AddNewPointToolStripMenuItem"
        AddNewPointToolStripMenuItem.Size = New Size(194, 22)
        AddNewPointToolStripMenuItem.Text = "Add new point"
        ' 
        ' InsertPointBetweenToolStripMenuItem
        ' 
        InsertPointBetweenToolStripMenuItem.Name = "InsertPointBetweenToolStripMenuItem"
        InsertPointBetweenToolStripMenuItem.Size = New Size(194, 22)
        InsertPointBetweenToolStripMenuItem.Text = "Insert point between"
        ' 
        ' EditSelectedPointToolStripMenuItem
        ' 
        EditSelectedPointToolStripMenuItem.Name = "EditSelectedPointToolStripMenuItem"
        EditSelectedPointToolStripMenuItem.Size = New Size(194, 22)
        EditSelectedPointToolStripMenuItem.Text = "Edit selected point"
        ' 
        ' RemoveSelectedPointToolStripMenuItem
        ' 
        RemoveSelectedPointToolStripMenuItem.Name = "RemoveSelectedPointToolStripMenuItem"
        RemoveSelectedPointToolStripMenuItem.Size = New Size(194, 22)
        RemoveSelectedPointToolStripMenuItem.Text = "Remove selected point"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(5, 292)
        Label2.Name = "Label2"
        Label2.Size = New Size(99, 15)
        Label2.TabIndex = 4
        Label2.Text = "Current location :"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(292, 292)
        Label3.Name = "Label3"
        Label3.Size = New Size(134, 15)
        Label3.TabIndex = 6
        Label3.Text = "Selected point location :"
        ' 
        ' IndexLabel
        ' 
        IndexLabel.AutoSize = True
        IndexLabel.Location = New Point(100, 292)
        IndexLabel.Name = "IndexLabel"
        IndexLabel.Size = New Size(22, 15)
        IndexLabel.TabIndex = 7
        IndexLabel.Text = "---"
        ' 
        ' SelectedIndexNumericUpDown
        ' 
        SelectedIndexNumericUpDown.Location = New Point(428, 287)
        SelectedIndexNumericUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        SelectedIndexNumericUpDown.Name = "SelectedIndexNumericUpDown"
        SelectedIndexNumericUpDown.Size = New Size(60, 23)
        SelectedIndexNumericUpDown.TabIndex = 8
        ' 
        ' SelectLeftPointButton
        ' 
        SelectLeftPointButton.Enabled = False
        SelectLeftPointButton.Location = New Point(5, 212)
        SelectLeftPointButton.Name = "SelectLeftPointButton"
        SelectLeftPointButton.Size = New Size(76, 26)
        SelectLeftPointButton.TabIndex = 9
        SelectLeftPointButton.Text = "Select <<"
        SelectLeftPointButton.UseVisualStyleBackColor = True
        ' 
        ' SelectRightPointButton
        ' 
        SelectRightPointButton.Enabled = False
        SelectRightPointButton.Location = New Point(413, 213)
        SelectRightPointButton.Name = "SelectRightPointButton"
        SelectRightPointButton.Size = New Size(76, 24)
        SelectRightPointButton.TabIndex = 10
        SelectRightPointButton.Text = "Select >>"
        SelectRightPointButton.UseVisualStyleBackColor = True
        ' 
        ' AllowDraggingTimer
        ' 
        AllowDraggingTimer.Interval = 200
        ' 
        ' DiscardChangesButton
        ' 
        DiscardChangesButton.Enabled = False
        DiscardChangesButton.Location = New Point(120, 356)
        DiscardChangesButton.Name = "DiscardChangesButton"
        DiscardChangesButton.Size = New Size(110, 32)
        DiscardChangesButton.TabIndex = 19
        DiscardChangesButton.Text = "Discard changes"
        DiscardChangesButton.UseVisualStyleBackColor = True
        ' 
        ' ApplyChangesButton
        ' 
        ApplyChangesButton.Enabled = False
        ApplyChangesButton.Location = New Point(5, 356)
        ApplyChangesButton.Name = "ApplyChangesButton"
        ApplyChangesButton.Size = New Size(109, 32)
        ApplyChangesButton.TabIndex = 18
        ApplyChangesButton.Text = "Apply changes"
        ApplyChangesButton.UseVisualStyleBackColor = True
        ' 
        ' SwitchGradientModeButton
        ' 
        SwitchGradientModeButton.Location = New Point(352, 359)
        SwitchGradientModeButton.Name = "SwitchGradientModeButton"
        SwitchGradientModeButton.Size = New Size(141, 29)
        SwitchGradientModeButton.TabIndex = 20
        SwitchGradientModeButton.Text = "Switch gradient mode"
        SwitchGradientModeButton.UseVisualStyleBackColor = True
        ' 
        ' DatabaseGradientGeneratedForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(500, 400)
        Controls.Add(SwitchGradientModeButton)
        Controls.Add(DiscardChangesButton)
        Controls.Add(ApplyChangesButton)
        Controls.Add(SelectRightPointButton)
        Controls.Add(SelectLeftPointButton)
        Controls.Add(SelectedIndexNumericUpDown)
        Controls.Add(IndexLabel)
        Controls.Add(Label3)
        Controls.Add(Label2)
        Controls.Add(GradientPictureBox)
        Controls.Add(Label1)
        FormBorderStyle = FormBorderStyle.None
        KeyPreview = True
        Name = "DatabaseGradientGeneratedForm"
        Text = "DatabaseGradientGeneratedForm"
        CType(GradientPictureBox, ComponentModel.ISupportInitialize).EndInit()
        GradientContextMenuStrip.ResumeLayout(False)
        CType(SelectedIndexNumericUpDown, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents GradientPictureBox As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GradientContextMenuStrip As ContextMenuStrip
    Friend WithEvents AddNewPointToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditSelectedPointToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RemoveSelectedPointToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents IndexLabel As Label
    Friend WithEvents SelectedIndexNumericUpDown As NumericUpDown
    Friend WithEvents InsertPointBetweenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectLeftPointButton As Button
    Friend WithEvents SelectRightPointButton As Button
    Friend WithEvents AllowDraggingTimer As Timer
    Friend WithEvents DiscardChangesButton As Button
    Friend WithEvents ApplyChangesButton As Button
    Friend WithEvents SwitchGradientModeButton As Button
End Class
