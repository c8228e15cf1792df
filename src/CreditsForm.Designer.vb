<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreditsForm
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
        Label1 = New Label()
        CreditsTextBox = New TextBox()
        CloseButton = New Button()
        CopyButton = New Button()
        GroupBox1 = New GroupBox()
        NotesTextBox = New TextBox()
        GroupBox2 = New GroupBox()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(10, 6)
        Label1.Name = "Label1"
        Label1.Size = New Size(318, 30)
        Label1.TabIndex = 0
        Label1.Text = "The character has been created with elements from the authors listed below."
        ' 
        ' CreditsTextBox
        ' 
        CreditsTextBox.Location = New Point(6, 22)
        CreditsTextBox.Multiline = True
        CreditsTextBox.Name = "CreditsTextBox"
        CreditsTextBox.ReadOnly = True
        CreditsTextBox.Size = New Size(304, 82)
        CreditsTextBox.TabIndex = 1
        ' 
        ' CloseButton
        ' 
        CloseButton.Location = New Point(237, 341)
        CloseButton.Name = "CloseButton"
        CloseButton.Size = New Size(96, 29)
        CloseButton.TabIndex = 2
        CloseButton.Text = "Close"
        CloseButton.UseVisualStyleBackColor = True
        ' 
        ' CopyButton
        ' 
        CopyButton.Location = New Point(6, 110)
        CopyButton.Name = "CopyButton"
        CopyButton.Size = New Size(122, 32)
        CopyButton.TabIndex = 3
        CopyButton.Text = "Copy to clipboard"
        CopyButton.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(NotesTextBox)
        GroupBox1.Location = New Point(10, 197)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(320, 135)
        GroupBox1.TabIndex = 4
        GroupBox1.TabStop = False
        GroupBox1.Text = "Additional notes"
        ' 
        ' NotesTextBox
        ' 
        NotesTextBox.Location = New Point(8, 21)
        NotesTextBox.Multiline = True
        NotesTextBox.Name = "NotesTextBox"
        NotesTextBox.ReadOnly = True
        NotesTextBox.Size = New Size(299, 100)
        NotesTextBox.TabIndex = 0
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(CreditsTextBox)
        GroupBox2.Controls.Add(CopyButton)
        GroupBox2.Location = New Point(10, 43)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(320, 148)
        GroupBox2.TabIndex = 5
        GroupBox2.TabStop = False
        GroupBox2.Text = "Authors"
        ' 
        ' CreditsForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(340, 374)
        Controls.Add(GroupBox2)
        Controls.Add(GroupBox1)
        Controls.Add(CloseButton)
        Controls.Add(Label1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "CreditsForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "RPG Maker Extended Generator - Credits"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents CreditsTextBox As TextBox
    Friend WithEvents CloseButton As Button
    Friend WithEvents CopyButton As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents NotesTextBox As TextBox
    Friend WithEvents GroupBox2 As GroupBox
End Class
