''' <summary>
''' Shows a list of warnings, each with a severity icon, a name and a description, in a dialog
''' styled by the chosen color scheme.
''' </summary>
Public Class DatabaseWarningsForm

    Private warnings As List(Of RMXGEN_Warning)

    Public Sub New(warnings As List(Of RMXGEN_Warning))

        InitializeComponent()
        Me.warnings = warnings

    End Sub

    Private Sub DatabaseWarnings_Load(sender As Object, e As EventArgs) Handles Me.Load

        ColorScheme.ApplyFormColorScheme(Me, chosenColorScheme)

        WarningImageList.Images.Clear()
        ' The order of insertion sets the image indices: 0 is information, 1 is warning and 2 is
        ' error.
        WarningImageList.Images.Add(SystemIcons.Information)
        WarningImageList.Images.Add(SystemIcons.Warning)
        WarningImageList.Images.Add(SystemIcons.[Error])

        WarningsListView.BeginUpdate()
        WarningsListView.Items.Clear()

        For Each warning As RMXGEN_Warning In warnings
            ' Level is used directly as the image index, so a level of 1 shows the warning icon
            ' and 2 shows the error icon.
            Dim newItem As New ListViewItem(warning.Name, warning.Level)
            newItem.SubItems.Add(warning.Description)
            WarningsListView.Items.Add(newItem)
        Next
        WarningsListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        WarningsListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
        WarningsListView.EndUpdate()
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

End Class
