<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportMakerForm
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(ImportMakerForm))
        Label1 = New Label()
        GroupBox1 = New GroupBox()
        AuthorsTextBox = New TextBox()
        TagsTextBox = New TextBox()
        PrefixTextBox = New TextBox()
        Label5 = New Label()
        Label4 = New Label()
        Label3 = New Label()
        Label2 = New Label()
        ButtonBrowse = New Button()
        TextBoxPath = New TextBox()
        GroupBox2 = New GroupBox()
        ProgressBarImportation = New ProgressBar()
        LabelImportationStatus = New Label()
        ButtonImportation = New Button()
        GroupBox3 = New GroupBox()
        RPGMakerVersionListBox = New ListBox()
        CloseButton = New Button()
        CloseTimer = New Timer(components)
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox3.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(14, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(1013, 88)
        Label1.TabIndex = 0
        Label1.Text = resources.GetString("Label1.Text")
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(AuthorsTextBox)
        GroupBox1.Controls.Add(TagsTextBox)
        GroupBox1.Controls.Add(PrefixTextBox)
        GroupBox1.Controls.Add(Label5)
        GroupBox1.Controls.Add(Label4)
        GroupBox1.Controls.Add(Label3)
        GroupBox1.Controls.Add(Label2)
        GroupBox1.Controls.Add(ButtonBrowse)
        GroupBox1.Controls.Add(TextBoxPath)
        GroupBox1.Location = New Point(245, 100)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(782, 88)
        GroupBox1.TabIndex = 1
        GroupBox1.TabStop = False
        GroupBox1.Text = "Importation data"
        ' 
        ' AuthorsTextBox
        ' 
        AuthorsTextBox.Location = New Point(549, 53)
        AuthorsTextBox.Name = "AuthorsTextBox"
        AuthorsTextBox.Size = New Size(224, 23)
        AuthorsTextBox.TabIndex = 8
        ' 
        ' TagsTextBox
        ' 
        TagsTextBox.Location = New Point(220, 53)
        TagsTextBox.Name = "TagsTextBox"
        TagsTextBox.Size = New Size(224, 23)
        TagsTextBox.TabIndex = 7
        ' 
        ' PrefixTextBox
        ' 
        PrefixTextBox.Location = New Point(57, 53)
        PrefixTextBox.Name = "PrefixTextBox"
        PrefixTextBox.Size = New Size(91, 23)
        PrefixTextBox.TabIndex = 6
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(483, 56)
        Label5.Name = "Label5"
        Label5.Size = New Size(60, 15)
        Label5.TabIndex = 5
        Label5.Text = "Author(s):"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(173, 56)
        Label4.Name = "Label4"
        Label4.Size = New Size(41, 15)
        Label4.TabIndex = 4
        Label4.Text = "Tag(s):"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(14, 56)
        Label3.Name = "Label3"
        Label3.Size = New Size(40, 15)
        Label3.TabIndex = 3
        Label3.Text = "Prefix:"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(11, 27)
        Label2.Name = "Label2"
        Label2.Size = New Size(43, 15)
        Label2.TabIndex = 2
        Label2.Text = "Folder:"
        ' 
        ' ButtonBrowse
        ' 
        ButtonBrowse.Location = New Point(686, 26)
        ButtonBrowse.Name = "ButtonBrowse"
        ButtonBrowse.Size = New Size(87, 21)
        ButtonBrowse.TabIndex = 1
        ButtonBrowse.Text = "Browse..."
        ButtonBrowse.UseVisualStyleBackColor = True
        ' 
        ' TextBoxPath
        ' 
        TextBoxPath.Location = New Point(57, 24)
        TextBoxPath.Name = "TextBoxPath"
        TextBoxPath.Size = New Size(623, 23)
        TextBoxPath.TabIndex = 0
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(ProgressBarImportation)
        GroupBox2.Controls.Add(LabelImportationStatus)
        GroupBox2.Controls.Add(ButtonImportation)
        GroupBox2.Location = New Point(245, 194)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(782, 99)
        GroupBox2.TabIndex = 2
        GroupBox2.TabStop = False
        GroupBox2.Text = "Importation"
        ' 
        ' ProgressBarImportation
        ' 
        ProgressBarImportation.Location = New Point(183, 62)
        ProgressBarImportation.Name = "ProgressBarImportation"
        ProgressBarImportation.Size = New Size(590, 21)
        ProgressBarImportation.TabIndex = 2
        ' 
        ' LabelImportationStatus
        ' 
        LabelImportationStatus.Location = New Point(183, 19)
        LabelImportationStatus.Name = "LabelImportationStatus"
        LabelImportationStatus.Size = New Size(590, 40)
        LabelImportationStatus.TabIndex = 1
        LabelImportationStatus.Text = "Label2"
        ' 
        ' ButtonImportation
        ' 
        ButtonImportation.Location = New Point(11, 22)
        ButtonImportation.Name = "ButtonImportation"
        ButtonImportation.Size = New Size(154, 61)
        ButtonImportation.TabIndex = 0
        ButtonImportation.Text = "Begin Importation"
        ButtonImportation.UseVisualStyleBackColor = True
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(RPGMakerVersionListBox)
        GroupBox3.Location = New Point(14, 100)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(225, 193)
        GroupBox3.TabIndex = 3
        GroupBox3.TabStop = False
        GroupBox3.Text = "Type of folder"
        ' 
        ' RPGMakerVersionListBox
        ' 
        RPGMakerVersionListBox.FormattingEnabled = True
        RPGMakerVersionListBox.ItemHeight = 15
        RPGMakerVersionListBox.Items.AddRange(New Object() {"RPG Maker MZ", "RPG Maker MV"})
        RPGMakerVersionListBox.Location = New Point(17, 26)
        RPGMakerVersionListBox.Name = "RPGMakerVersionListBox"
        RPGMakerVersionListBox.Size = New Size(202, 154)
        RPGMakerVersionListBox.TabIndex = 0
        ' 
        ' CloseButton
        ' 
        CloseButton.Location = New Point(916, 299)
        CloseButton.Name = "CloseButton"
        CloseButton.Size = New Size(110, 29)
        CloseButton.TabIndex = 4
        CloseButton.Text = "Close"
        CloseButton.UseVisualStyleBackColor = True
        ' 
        ' CloseTimer
        ' 
        CloseTimer.Interval = 1000
        ' 
        ' ImportMakerForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1038, 336)
        Controls.Add(CloseButton)
        Controls.Add(GroupBox3)
        Controls.Add(GroupBox2)
        Controls.Add(GroupBox1)
        Controls.Add(Label1)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        Name = "ImportMakerForm"
        Text = "RPG Maker Extended Generator - Import RPG Maker resources"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ButtonBrowse As Button
    Friend WithEvents TextBoxPath As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ProgressBarImportation As ProgressBar
    Friend WithEvents LabelImportationStatus As Label
    Friend WithEvents ButtonImportation As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RPGMakerVersionListBox As ListBox
    Friend WithEvents CloseButton As Button
    Friend WithEvents CloseTimer As Timer
    Friend WithEvents PrefixTextBox As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents AuthorsTextBox As TextBox
    Friend WithEvents TagsTextBox As TextBox
End Class
