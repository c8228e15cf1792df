<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RPGMakerCharacterForm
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
        IconPictureBox = New PictureBox()
        Label1 = New Label()
        MaleButton = New Button()
        FemaleButton = New Button()
        KidButton = New Button()
        CancelImportButton = New Button()
        CType(IconPictureBox, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' IconPictureBox
        ' 
        IconPictureBox.Location = New Point(12, 17)
        IconPictureBox.Name = "IconPictureBox"
        IconPictureBox.Size = New Size(52, 47)
        IconPictureBox.SizeMode = PictureBoxSizeMode.AutoSize
        IconPictureBox.TabIndex = 0
        IconPictureBox.TabStop = False
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(72, 23)
        Label1.Name = "Label1"
        Label1.Size = New Size(297, 41)
        Label1.TabIndex = 1
        Label1.Text = "RPG Maker character file contains three characters. " & vbCrLf & "Please select the character you want to import."
        ' 
        ' MaleButton
        ' 
        MaleButton.Location = New Point(12, 88)
        MaleButton.Name = "MaleButton"
        MaleButton.Size = New Size(80, 30)
        MaleButton.TabIndex = 2
        MaleButton.Text = "Male"
        MaleButton.UseVisualStyleBackColor = True
        ' 
        ' FemaleButton
        ' 
        FemaleButton.Location = New Point(98, 88)
        FemaleButton.Name = "FemaleButton"
        FemaleButton.Size = New Size(80, 30)
        FemaleButton.TabIndex = 3
        FemaleButton.Text = "Female"
        FemaleButton.UseVisualStyleBackColor = True
        ' 
        ' KidButton
        ' 
        KidButton.Location = New Point(184, 88)
        KidButton.Name = "KidButton"
        KidButton.Size = New Size(80, 30)
        KidButton.TabIndex = 4
        KidButton.Text = "Kid"
        KidButton.UseVisualStyleBackColor = True
        ' 
        ' CancelImportButton
        ' 
        CancelImportButton.Location = New Point(289, 88)
        CancelImportButton.Name = "CancelImportButton"
        CancelImportButton.Size = New Size(80, 30)
        CancelImportButton.TabIndex = 5
        CancelImportButton.Text = "Cancel"
        CancelImportButton.UseVisualStyleBackColor = True
        ' 
        ' RPGMakerCharacterForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(378, 126)
        Controls.Add(CancelImportButton)
        Controls.Add(KidButton)
        Controls.Add(FemaleButton)
        Controls.Add(MaleButton)
        Controls.Add(Label1)
        Controls.Add(IconPictureBox)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "RPGMakerCharacterForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Select the character you want to import."
        CType(IconPictureBox, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents IconPictureBox As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents MaleButton As Button
    Friend WithEvents FemaleButton As Button
    Friend WithEvents KidButton As Button
    Friend WithEvents CancelImportButton As Button
End Class
