<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ElementsForm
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
        components = New ComponentModel.Container()
        ElementsListView = New ListView()
        ElementsImageList = New ImageList(components)
        AddButton = New Button()
        ReplaceButton = New Button()
        GroupBox1 = New GroupBox()
        GroupBox1.SuspendLayout()
        SuspendLayout()
        ' 
        ' ElementsListView
        ' 
        ElementsListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ElementsListView.LabelWrap = False
        ElementsListView.LargeImageList = ElementsImageList
        ElementsListView.Location = New Point(9, 22)
        ElementsListView.MultiSelect = False
        ElementsListView.Name = "ElementsListView"
        ElementsListView.ShowGroups = False
        ElementsListView.Size = New Size(687, 121)
        ElementsListView.TabIndex = 0
        ElementsListView.TileSize = New Size(75, 70)
        ElementsListView.UseCompatibleStateImageBehavior = False
        ElementsListView.View = View.Tile
        ' 
        ' ElementsImageList
        ' 
        ElementsImageList.ColorDepth = ColorDepth.Depth32Bit
        ElementsImageList.ImageSize = New Size(64, 64)
        ElementsImageList.TransparentColor = Color.Transparent
        ' 
        ' AddButton
        ' 
        AddButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        AddButton.Location = New Point(702, 22)
        AddButton.Name = "AddButton"
        AddButton.Size = New Size(65, 31)
        AddButton.TabIndex = 1
        AddButton.Text = "Add"
        AddButton.UseVisualStyleBackColor = True
        ' 
        ' ReplaceButton
        ' 
        ReplaceButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ReplaceButton.Enabled = False
        ReplaceButton.Location = New Point(702, 59)
        ReplaceButton.Name = "ReplaceButton"
        ReplaceButton.Size = New Size(65, 32)
        ReplaceButton.TabIndex = 2
        ReplaceButton.Text = "Replace"
        ReplaceButton.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(ElementsListView)
        GroupBox1.Controls.Add(ReplaceButton)
        GroupBox1.Controls.Add(AddButton)
        GroupBox1.Location = New Point(4, 0)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(773, 160)
        GroupBox1.TabIndex = 3
        GroupBox1.TabStop = False
        GroupBox1.Text = "Elements"
        ' 
        ' ElementsForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(783, 172)
        Controls.Add(GroupBox1)
        FormBorderStyle = FormBorderStyle.None
        Name = "ElementsForm"
        Text = "Elements"
        GroupBox1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents ElementsListView As ListView
    Friend WithEvents AddButton As Button
    Friend WithEvents ReplaceButton As Button
    Friend WithEvents ElementsImageList As ImageList
    Friend WithEvents GroupBox1 As GroupBox
End Class
