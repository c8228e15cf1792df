<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DatabaseWarningsForm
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
        CloseButton = New Button()
        Label1 = New Label()
        WarningsListView = New ListView()
        ColumnHeader2 = New ColumnHeader()
        ColumnHeader3 = New ColumnHeader()
        WarningImageList = New ImageList(components)
        SuspendLayout()
        ' 
        ' CloseButton
        ' 
        CloseButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        CloseButton.Location = New Point(12, 288)
        CloseButton.Name = "CloseButton"
        CloseButton.Size = New Size(578, 27)
        CloseButton.TabIndex = 1
        CloseButton.Text = "Close"
        CloseButton.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(93, 15)
        Label1.TabIndex = 2
        Label1.Text = "List of warnings:"
        ' 
        ' WarningsListView
        ' 
        WarningsListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        WarningsListView.Columns.AddRange(New ColumnHeader() {ColumnHeader2, ColumnHeader3})
        WarningsListView.FullRowSelect = True
        WarningsListView.GridLines = True
        WarningsListView.HeaderStyle = ColumnHeaderStyle.Nonclickable
        WarningsListView.Location = New Point(12, 36)
        WarningsListView.MultiSelect = False
        WarningsListView.Name = "WarningsListView"
        WarningsListView.Size = New Size(574, 243)
        WarningsListView.SmallImageList = WarningImageList
        WarningsListView.TabIndex = 3
        WarningsListView.UseCompatibleStateImageBehavior = False
        WarningsListView.View = View.Details
        ' 
        ' ColumnHeader2
        ' 
        ColumnHeader2.Text = "Warning"
        ' 
        ' ColumnHeader3
        ' 
        ColumnHeader3.Text = "Description"
        ' 
        ' WarningImageList
        ' 
        WarningImageList.ColorDepth = ColorDepth.Depth32Bit
        WarningImageList.ImageSize = New Size(16, 16)
        WarningImageList.TransparentColor = Color.Transparent
        ' 
        ' DatabaseWarningsForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(600, 321)
        Controls.Add(WarningsListView)
        Controls.Add(Label1)
        Controls.Add(CloseButton)
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        MinimumSize = New Size(300, 300)
        Name = "DatabaseWarningsForm"
        StartPosition = FormStartPosition.Manual
        Text = "RPG Maker Extended Generator - Warnings"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents CloseButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents WarningsListView As ListView
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents WarningImageList As ImageList
End Class
