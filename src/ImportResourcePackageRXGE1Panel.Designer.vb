<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportResourcePackageRXGE1Panel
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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(ImportResourcePackageRXGE1Panel))
        GroupBox4 = New GroupBox()
        MaskColorEditIndexComboBox = New ComboBox()
        Label2 = New Label()
        MaskColorListView = New ListView()
        ColumnHeader8 = New ColumnHeader()
        ColumnHeader11 = New ColumnHeader()
        ColumnHeader12 = New ColumnHeader()
        ColorImageList = New ImageList(components)
        GroupBox3 = New GroupBox()
        Label3 = New Label()
        ResourceListView = New ListView()
        ColumnHeader5 = New ColumnHeader()
        ColumnHeader6 = New ColumnHeader()
        ColumnHeader7 = New ColumnHeader()
        ColumnHeader9 = New ColumnHeader()
        ColumnHeader10 = New ColumnHeader()
        GroupBox1 = New GroupBox()
        Label1 = New Label()
        TemplateListView = New ListView()
        ColumnHeader1 = New ColumnHeader()
        ColumnHeader2 = New ColumnHeader()
        ColumnHeader3 = New ColumnHeader()
        ColumnHeader4 = New ColumnHeader()
        MissingIndexAssociationLabel = New Label()
        GroupBox4.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox1.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox4
        ' 
        GroupBox4.Controls.Add(MaskColorEditIndexComboBox)
        GroupBox4.Controls.Add(Label2)
        GroupBox4.Controls.Add(MaskColorListView)
        GroupBox4.Location = New Point(12, 323)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New Size(467, 267)
        GroupBox4.TabIndex = 6
        GroupBox4.TabStop = False
        GroupBox4.Text = "Mask colors"
        ' 
        ' MaskColorEditIndexComboBox
        ' 
        MaskColorEditIndexComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        MaskColorEditIndexComboBox.FormattingEnabled = True
        MaskColorEditIndexComboBox.Items.AddRange(New Object() {"Files", "Mask"})
        MaskColorEditIndexComboBox.Location = New Point(207, 97)
        MaskColorEditIndexComboBox.Name = "MaskColorEditIndexComboBox"
        MaskColorEditIndexComboBox.Size = New Size(55, 23)
        MaskColorEditIndexComboBox.TabIndex = 5
        MaskColorEditIndexComboBox.Visible = False
        ' 
        ' Label2
        ' 
        Label2.Location = New Point(12, 19)
        Label2.Name = "Label2"
        Label2.Size = New Size(438, 51)
        Label2.TabIndex = 2
        Label2.Text = resources.GetString("Label2.Text")
        ' 
        ' MaskColorListView
        ' 
        MaskColorListView.Columns.AddRange(New ColumnHeader() {ColumnHeader8, ColumnHeader11, ColumnHeader12})
        MaskColorListView.FullRowSelect = True
        MaskColorListView.GridLines = True
        MaskColorListView.Location = New Point(12, 84)
        MaskColorListView.MultiSelect = False
        MaskColorListView.Name = "MaskColorListView"
        MaskColorListView.Size = New Size(438, 176)
        MaskColorListView.SmallImageList = ColorImageList
        MaskColorListView.TabIndex = 0
        MaskColorListView.UseCompatibleStateImageBehavior = False
        MaskColorListView.View = View.Details
        ' 
        ' ColumnHeader8
        ' 
        ColumnHeader8.Text = "Imported mask"
        ' 
        ' ColumnHeader11
        ' 
        ColumnHeader11.Text = "Index"
        ' 
        ' ColumnHeader12
        ' 
        ColumnHeader12.Text = "Action"
        ' 
        ' ColorImageList
        ' 
        ColorImageList.ColorDepth = ColorDepth.Depth24Bit
        ColorImageList.ImageSize = New Size(16, 16)
        ColorImageList.TransparentColor = Color.Transparent
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(MissingIndexAssociationLabel)
        GroupBox3.Controls.Add(Label3)
        GroupBox3.Controls.Add(ResourceListView)
        GroupBox3.Location = New Point(497, 12)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(638, 576)
        GroupBox3.TabIndex = 5
        GroupBox3.TabStop = False
        GroupBox3.Text = "Resources"
        ' 
        ' Label3
        ' 
        Label3.Location = New Point(6, 19)
        Label3.Name = "Label3"
        Label3.Size = New Size(626, 37)
        Label3.TabIndex = 1
        Label3.Text = resources.GetString("Label3.Text")
        ' 
        ' ResourceListView
        ' 
        ResourceListView.CheckBoxes = True
        ResourceListView.Columns.AddRange(New ColumnHeader() {ColumnHeader5, ColumnHeader6, ColumnHeader7, ColumnHeader9, ColumnHeader10})
        ResourceListView.FullRowSelect = True
        ResourceListView.GridLines = True
        ResourceListView.Location = New Point(6, 74)
        ResourceListView.Name = "ResourceListView"
        ResourceListView.Size = New Size(626, 495)
        ResourceListView.TabIndex = 0
        ResourceListView.UseCompatibleStateImageBehavior = False
        ResourceListView.View = View.Details
        ' 
        ' ColumnHeader5
        ' 
        ColumnHeader5.Text = "Name"
        ' 
        ' ColumnHeader6
        ' 
        ColumnHeader6.Text = "Categories"
        ' 
        ' ColumnHeader7
        ' 
        ColumnHeader7.Text = "Part"
        ' 
        ' ColumnHeader9
        ' 
        ColumnHeader9.Text = "Author"
        ' 
        ' ColumnHeader10
        ' 
        ColumnHeader10.Text = "Mask indexes"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(TemplateListView)
        GroupBox1.Location = New Point(12, 12)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(467, 305)
        GroupBox1.TabIndex = 4
        GroupBox1.TabStop = False
        GroupBox1.Text = "Templates"
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(12, 26)
        Label1.Name = "Label1"
        Label1.Size = New Size(438, 51)
        Label1.TabIndex = 1
        Label1.Text = "Matching templates from resource packages are compared based on their dimensions and color mode. Layers and layer orders are not checked. Instead, warnings are issued for resources."
        ' 
        ' TemplateListView
        ' 
        TemplateListView.CheckBoxes = True
        TemplateListView.Columns.AddRange(New ColumnHeader() {ColumnHeader1, ColumnHeader2, ColumnHeader3, ColumnHeader4})
        TemplateListView.FullRowSelect = True
        TemplateListView.GridLines = True
        TemplateListView.Location = New Point(10, 86)
        TemplateListView.Name = "TemplateListView"
        TemplateListView.Size = New Size(440, 200)
        TemplateListView.TabIndex = 0
        TemplateListView.UseCompatibleStateImageBehavior = False
        TemplateListView.View = View.Details
        ' 
        ' ColumnHeader1
        ' 
        ColumnHeader1.Text = "Imported"
        ' 
        ' ColumnHeader2
        ' 
        ColumnHeader2.Text = "Size"
        ' 
        ' ColumnHeader3
        ' 
        ColumnHeader3.Text = "Mode"
        ' 
        ' ColumnHeader4
        ' 
        ColumnHeader4.Text = "Action"
        ' 
        ' MissingIndexAssociationLabel
        ' 
        MissingIndexAssociationLabel.AutoSize = True
        MissingIndexAssociationLabel.Location = New Point(6, 56)
        MissingIndexAssociationLabel.Name = "MissingIndexAssociationLabel"
        MissingIndexAssociationLabel.Size = New Size(145, 15)
        MissingIndexAssociationLabel.TabIndex = 2
        MissingIndexAssociationLabel.Text = "Missing index association:"
        ' 
        ' ImportResourcePackageRXGE1Panel
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1160, 633)
        Controls.Add(GroupBox4)
        Controls.Add(GroupBox3)
        Controls.Add(GroupBox1)
        FormBorderStyle = FormBorderStyle.None
        Name = "ImportResourcePackageRXGE1Panel"
        Text = "ImportResourcePackageRXGE1Panel"
        GroupBox4.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents MaskColorListView As ListView
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents ResourceListView As ListView
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
    Friend WithEvents ColumnHeader7 As ColumnHeader
    Friend WithEvents ColumnHeader9 As ColumnHeader
    Friend WithEvents ColumnHeader10 As ColumnHeader
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TemplateListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents Label2 As Label
    Friend WithEvents ColumnHeader8 As ColumnHeader
    Friend WithEvents ColumnHeader11 As ColumnHeader
    Friend WithEvents ColumnHeader12 As ColumnHeader
    Friend WithEvents ColorImageList As ImageList
    Friend WithEvents MaskColorEditIndexComboBox As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents MissingIndexAssociationLabel As Label
End Class
