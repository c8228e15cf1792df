<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InitializationForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InitializationForm))
        Label1 = New Label()
        Label2 = New Label()
        MakerListBox = New ListBox()
        DescriptionLabel = New Label()
        StartButton = New Button()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point)
        Label1.Location = New Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(284, 15)
        Label1.TabIndex = 0
        Label1.Text = "Welcome to the RPG Maker Extended Generator!"
        ' 
        ' Label2
        ' 
        Label2.Location = New Point(12, 41)
        Label2.Name = "Label2"
        Label2.Size = New Size(627, 64)
        Label2.TabIndex = 1
        Label2.Text = resources.GetString("Label2.Text")
        ' 
        ' MakerListBox
        ' 
        MakerListBox.FormattingEnabled = True
        MakerListBox.ItemHeight = 15
        MakerListBox.Items.AddRange(New Object() {"RPG Maker MZ", "RPG Maker MV", "Custom"})
        MakerListBox.Location = New Point(22, 132)
        MakerListBox.Name = "MakerListBox"
        MakerListBox.Size = New Size(188, 214)
        MakerListBox.TabIndex = 2
        ' 
        ' DescriptionLabel
        ' 
        DescriptionLabel.Location = New Point(225, 131)
        DescriptionLabel.Name = "DescriptionLabel"
        DescriptionLabel.Size = New Size(370, 220)
        DescriptionLabel.TabIndex = 3
        DescriptionLabel.Text = "Label3"
        ' 
        ' StartButton
        ' 
        StartButton.Location = New Point(62, 350)
        StartButton.Name = "StartButton"
        StartButton.Size = New Size(103, 29)
        StartButton.TabIndex = 4
        StartButton.Text = "Go!"
        StartButton.UseVisualStyleBackColor = True
        ' 
        ' InitializationForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(651, 391)
        Controls.Add(StartButton)
        Controls.Add(DescriptionLabel)
        Controls.Add(MakerListBox)
        Controls.Add(Label2)
        Controls.Add(Label1)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        Name = "InitializationForm"
        Text = "RPG Maker Extended Generator - Initialization"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents MakerListBox As ListBox
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents StartButton As Button
End Class
