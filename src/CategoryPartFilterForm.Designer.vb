<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategoryPartFilterForm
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
        GroupBox1 = New GroupBox()
        CategoriesListBox = New ListBox()
        GroupBox2 = New GroupBox()
        PartsListBox = New ListBox()
        GroupBox3 = New GroupBox()
        TagSelectNoneButton = New Button()
        TagSelectAllButton = New Button()
        TagsCheckedListBox = New CheckedListBox()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox3.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(CategoriesListBox)
        GroupBox1.Location = New Point(6, 3)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(179, 125)
        GroupBox1.TabIndex = 0
        GroupBox1.TabStop = False
        GroupBox1.Text = "Categories"
        ' 
        ' CategoriesListBox
        ' 
        CategoriesListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        CategoriesListBox.FormattingEnabled = True
        CategoriesListBox.ItemHeight = 15
        CategoriesListBox.Location = New Point(6, 22)
        CategoriesListBox.Name = "CategoriesListBox"
        CategoriesListBox.Size = New Size(163, 94)
        CategoriesListBox.TabIndex = 0
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox2.Controls.Add(PartsListBox)
        GroupBox2.Location = New Point(6, 134)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(179, 260)
        GroupBox2.TabIndex = 0
        GroupBox2.TabStop = False
        GroupBox2.Text = "Parts"
        ' 
        ' PartsListBox
        ' 
        PartsListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        PartsListBox.FormattingEnabled = True
        PartsListBox.ItemHeight = 15
        PartsListBox.Location = New Point(11, 22)
        PartsListBox.Name = "PartsListBox"
        PartsListBox.Size = New Size(158, 229)
        PartsListBox.TabIndex = 1
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox3.Controls.Add(TagSelectNoneButton)
        GroupBox3.Controls.Add(TagSelectAllButton)
        GroupBox3.Controls.Add(TagsCheckedListBox)
        GroupBox3.Location = New Point(6, 400)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(179, 144)
        GroupBox3.TabIndex = 1
        GroupBox3.TabStop = False
        GroupBox3.Text = "Filter"
        ' 
        ' TagSelectNoneButton
        ' 
        TagSelectNoneButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        TagSelectNoneButton.Location = New Point(96, 119)
        TagSelectNoneButton.Name = "TagSelectNoneButton"
        TagSelectNoneButton.Size = New Size(74, 21)
        TagSelectNoneButton.TabIndex = 2
        TagSelectNoneButton.Text = "None"
        TagSelectNoneButton.UseVisualStyleBackColor = True
        ' 
        ' TagSelectAllButton
        ' 
        TagSelectAllButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        TagSelectAllButton.Location = New Point(11, 119)
        TagSelectAllButton.Name = "TagSelectAllButton"
        TagSelectAllButton.Size = New Size(73, 22)
        TagSelectAllButton.TabIndex = 1
        TagSelectAllButton.Text = "All"
        TagSelectAllButton.UseVisualStyleBackColor = True
        ' 
        ' TagsCheckedListBox
        ' 
        TagsCheckedListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TagsCheckedListBox.CheckOnClick = True
        TagsCheckedListBox.FormattingEnabled = True
        TagsCheckedListBox.Location = New Point(11, 19)
        TagsCheckedListBox.Name = "TagsCheckedListBox"
        TagsCheckedListBox.Size = New Size(159, 94)
        TagsCheckedListBox.TabIndex = 0
        ' 
        ' CategoryPartFilterForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(194, 554)
        Controls.Add(GroupBox3)
        Controls.Add(GroupBox2)
        Controls.Add(GroupBox1)
        FormBorderStyle = FormBorderStyle.None
        Name = "CategoryPartFilterForm"
        Text = "MainPanelLeft"
        GroupBox1.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents CategoriesListBox As ListBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TagsCheckedListBox As CheckedListBox
    Friend WithEvents TagSelectNoneButton As Button
    Friend WithEvents TagSelectAllButton As Button
    Friend WithEvents PartsListBox As ListBox
End Class
