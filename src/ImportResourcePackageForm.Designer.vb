<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportResourcePackageForm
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
        GroupBox2 = New GroupBox()
        LoadingLabel = New Label()
        LoadingProgressBar = New ProgressBar()
        WarningImageList = New ImageList(components)
        RXGEPanel = New Panel()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(LoadingLabel)
        GroupBox2.Controls.Add(LoadingProgressBar)
        GroupBox2.Location = New Point(15, 12)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(1110, 80)
        GroupBox2.TabIndex = 1
        GroupBox2.TabStop = False
        GroupBox2.Text = "Selected resource package"
        ' 
        ' LoadingLabel
        ' 
        LoadingLabel.AutoSize = True
        LoadingLabel.Location = New Point(16, 20)
        LoadingLabel.Name = "LoadingLabel"
        LoadingLabel.Size = New Size(41, 15)
        LoadingLabel.TabIndex = 1
        LoadingLabel.Text = "Label1"
        ' 
        ' LoadingProgressBar
        ' 
        LoadingProgressBar.Location = New Point(15, 43)
        LoadingProgressBar.Name = "LoadingProgressBar"
        LoadingProgressBar.Size = New Size(1077, 24)
        LoadingProgressBar.TabIndex = 0
        ' 
        ' WarningImageList
        ' 
        WarningImageList.ColorDepth = ColorDepth.Depth32Bit
        WarningImageList.ImageSize = New Size(16, 16)
        WarningImageList.TransparentColor = Color.Transparent
        ' 
        ' RXGEPanel
        ' 
        RXGEPanel.Location = New Point(16, 103)
        RXGEPanel.Name = "RXGEPanel"
        RXGEPanel.Size = New Size(1160, 633)
        RXGEPanel.TabIndex = 2
        ' 
        ' ImportResourcePackageForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1181, 786)
        Controls.Add(RXGEPanel)
        Controls.Add(GroupBox2)
        Name = "ImportResourcePackageForm"
        Text = "ImportRessourcePackageForm"
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents LoadingLabel As Label
    Friend WithEvents LoadingProgressBar As ProgressBar
    Friend WithEvents WarningImageList As ImageList
    Friend WithEvents RXGEPanel As Panel
End Class
