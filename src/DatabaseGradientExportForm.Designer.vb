<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DatabaseGradientExportForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        ButtonCancel = New Button()
        ExportButton = New Button()
        GradientListView = New ListView()
        ColumnHeader1 = New ColumnHeader()
        ColumnHeader2 = New ColumnHeader()
        GradientImageList = New ImageList(components)
        Label1 = New Label()
        SuspendLayout()
        ' 
        ' ButtonCancel
        ' 
        ButtonCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ButtonCancel.Location = New Point(384, 476)
        ButtonCancel.Name = "ButtonCancel"
        ButtonCancel.Size = New Size(125, 30)
        ButtonCancel.TabIndex = 8
        ButtonCancel.Text = "Cancel"
        ButtonCancel.UseVisualStyleBackColor = True
        ' 
        ' ExportButton
        ' 
        ExportButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        ExportButton.Location = New Point(35, 476)
        ExportButton.Name = "ExportButton"
        ExportButton.Size = New Size(125, 30)
        ExportButton.TabIndex = 7
        ExportButton.Text = "Export..."
        ExportButton.UseVisualStyleBackColor = True
        ' 
        ' GradientListView
        ' 
        GradientListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GradientListView.CheckBoxes = True
        GradientListView.Columns.AddRange(New ColumnHeader() {ColumnHeader1, ColumnHeader2})
        GradientListView.GridLines = True
        GradientListView.Location = New Point(12, 53)
        GradientListView.Name = "GradientListView"
        GradientListView.Size = New Size(520, 417)
        GradientListView.SmallImageList = GradientImageList
        GradientListView.TabIndex = 6
        GradientListView.UseCompatibleStateImageBehavior = False
        GradientListView.View = View.Details
        ' 
        ' ColumnHeader1
        ' 
        ColumnHeader1.Text = "Key"
        ' 
        ' ColumnHeader2
        ' 
        ColumnHeader2.Text = "Category"
        ' 
        ' GradientImageList
        ' 
        GradientImageList.ColorDepth = ColorDepth.Depth32Bit
        GradientImageList.ImageSize = New Size(16, 16)
        GradientImageList.TransparentColor = Color.Transparent
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Label1.Location = New Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(520, 41)
        Label1.TabIndex = 9
        Label1.Text = "Select the gradients you wish to export. " & vbCrLf & "Note : The current state of the gradient is exported, whether changes have been applied or not."
        ' 
        ' DatabaseGradientExportForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(544, 518)
        Controls.Add(Label1)
        Controls.Add(ButtonCancel)
        Controls.Add(ExportButton)
        Controls.Add(GradientListView)
        MinimizeBox = False
        Name = "DatabaseGradientExportForm"
        Text = "RPG Maker Extended Generator - Export gradients"
        ResumeLayout(False)
    End Sub

    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ExportButton As Button
    Friend WithEvents GradientListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents Label1 As Label
    Friend WithEvents GradientImageList As ImageList
End Class
