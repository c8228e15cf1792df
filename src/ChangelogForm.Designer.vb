<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangelogForm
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
        LogRichTextBox = New RichTextBox()
        CloseButton = New Button()
        SuspendLayout()
        ' 
        ' LogRichTextBox
        ' 
        LogRichTextBox.Location = New Point(11, 8)
        LogRichTextBox.Name = "LogRichTextBox"
        LogRichTextBox.ReadOnly = True
        LogRichTextBox.Size = New Size(776, 459)
        LogRichTextBox.TabIndex = 0
        LogRichTextBox.Text = "RPG Maker Extended Generator - Change Log"
        ' 
        ' CloseButton
        ' 
        CloseButton.Location = New Point(328, 473)
        CloseButton.Name = "CloseButton"
        CloseButton.Size = New Size(138, 34)
        CloseButton.TabIndex = 1
        CloseButton.Text = "Close"
        CloseButton.UseVisualStyleBackColor = True
        ' 
        ' ChangelogForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(799, 519)
        Controls.Add(CloseButton)
        Controls.Add(LogRichTextBox)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "ChangelogForm"
        Text = "ChangelogForm"
        ResumeLayout(False)
    End Sub

    Friend WithEvents LogRichTextBox As RichTextBox
    Friend WithEvents CloseButton As Button
End Class
