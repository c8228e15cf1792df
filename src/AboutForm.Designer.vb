<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        LabelTitle = New Label()
        LabelVersion = New Label()
        LabelAuthor = New Label()
        LinkLabel = New LinkLabel()
        ButtonClose = New Button()
        GroupBox = New GroupBox()
        GroupBox.SuspendLayout()
        SuspendLayout()
        ' 
        ' LabelTitle
        ' 
        LabelTitle.Font = New Font("Impact", 15.75F, FontStyle.Regular, GraphicsUnit.Point)
        LabelTitle.Location = New Point(6, 19)
        LabelTitle.Name = "LabelTitle"
        LabelTitle.Size = New Size(277, 52)
        LabelTitle.TabIndex = 0
        LabelTitle.Text = "RPG Maker Extended" & vbCrLf & "Generator"
        LabelTitle.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' LabelVersion
        ' 
        LabelVersion.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point)
        LabelVersion.ForeColor = Color.Blue
        LabelVersion.Location = New Point(6, 86)
        LabelVersion.Name = "LabelVersion"
        LabelVersion.Size = New Size(277, 20)
        LabelVersion.TabIndex = 1
        LabelVersion.Text = "Version <version>"
        LabelVersion.TextAlign = ContentAlignment.TopCenter
        ' 
        ' LabelAuthor
        ' 
        LabelAuthor.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point)
        LabelAuthor.Location = New Point(6, 123)
        LabelAuthor.Name = "LabelAuthor"
        LabelAuthor.Size = New Size(277, 47)
        LabelAuthor.TabIndex = 2
        LabelAuthor.Text = "Written in Visual Basic 2022" & vbCrLf & ".NET 6 " & vbCrLf & "by Cymenex"
        LabelAuthor.TextAlign = ContentAlignment.TopCenter
        ' 
        ' LinkLabel
        ' 
        LinkLabel.Location = New Point(6, 182)
        LinkLabel.Name = "LinkLabel"
        LinkLabel.Size = New Size(277, 20)
        LinkLabel.TabIndex = 3
        LinkLabel.TabStop = True
        LinkLabel.Text = "<website_url>"
        LinkLabel.TextAlign = ContentAlignment.TopCenter
        ' 
        ' ButtonClose
        ' 
        ButtonClose.Location = New Point(89, 229)
        ButtonClose.Name = "ButtonClose"
        ButtonClose.Size = New Size(127, 34)
        ButtonClose.TabIndex = 4
        ButtonClose.Text = "Close"
        ButtonClose.UseVisualStyleBackColor = True
        ' 
        ' GroupBox
        ' 
        GroupBox.Controls.Add(LabelTitle)
        GroupBox.Controls.Add(LabelVersion)
        GroupBox.Controls.Add(LinkLabel)
        GroupBox.Controls.Add(LabelAuthor)
        GroupBox.Location = New Point(12, 8)
        GroupBox.Name = "GroupBox"
        GroupBox.Size = New Size(289, 215)
        GroupBox.TabIndex = 5
        GroupBox.TabStop = False
        ' 
        ' AboutForm
        ' 
        ClientSize = New Size(310, 275)
        Controls.Add(GroupBox)
        Controls.Add(ButtonClose)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "AboutForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "RPG Maker Extended Generator - About"
        GroupBox.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents LabelTitle As Label
    Friend WithEvents LabelVersion As Label
    Friend WithEvents LabelAuthor As Label
    Friend WithEvents LinkLabel As LinkLabel
    Friend WithEvents ButtonClose As Button
    Friend WithEvents GroupBox As GroupBox
End Class
