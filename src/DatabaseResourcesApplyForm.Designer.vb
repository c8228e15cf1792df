<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseResourcesApplyForm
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
        OperationsLabel = New Label()
        OperationsProgressBar = New ProgressBar()
        SuspendLayout()
        ' 
        ' OperationsLabel
        ' 
        OperationsLabel.AutoEllipsis = True
        OperationsLabel.Location = New Point(11, 63)
        OperationsLabel.Name = "OperationsLabel"
        OperationsLabel.Size = New Size(551, 28)
        OperationsLabel.TabIndex = 0
        OperationsLabel.Text = "Label1"
        ' 
        ' OperationsProgressBar
        ' 
        OperationsProgressBar.Location = New Point(11, 21)
        OperationsProgressBar.Name = "OperationsProgressBar"
        OperationsProgressBar.Size = New Size(551, 27)
        OperationsProgressBar.TabIndex = 1
        ' 
        ' DatabaseResourcesApplyForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(574, 102)
        Controls.Add(OperationsProgressBar)
        Controls.Add(OperationsLabel)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        MinimizeBox = False
        Name = "DatabaseResourcesApplyForm"
        Text = "RPG Maker Extended Generator - Operating resource files and folders"
        ResumeLayout(False)
    End Sub

    Friend WithEvents OperationsLabel As Label
    Friend WithEvents OperationsProgressBar As ProgressBar
End Class
