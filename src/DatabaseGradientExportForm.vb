''' <summary>
''' Lists every gradient in the supplied dictionary as a checked row with an icon and category, then
''' saves the checked ones to a file. The load handler fills the list view and gradientKeyList in
''' one loop, so list item i and gradientKeyList(i) name the same gradient. The export handler
''' relies on that pairing to map checkboxes back to dictionary entries.
''' </summary>
Public Class DatabaseGradientExportForm

    Private myGradients As Dictionary(Of String, RMXGEN_Gradient)
    Private gradientKeyList As New List(Of String)

    Public Sub New(myGradients As Dictionary(Of String, RMXGEN_Gradient))

        InitializeComponent()
        ' Only the reference is kept; gradients are read from it at load and again at export.
        Me.myGradients = myGradients

    End Sub

    Private Sub DatabaseGradientExportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        GradientListView.BeginUpdate()

        GradientListView.Items.Clear()
        GradientImageList.Images.Clear()
        ' Reset along with the list view so that indices in both start again at zero.
        gradientKeyList = New List(Of String)

        For Each gradient As KeyValuePair(Of String, RMXGEN_Gradient) In myGradients
            ' Uses the database's cached 16-pixel borderless icon when one exists for this key,
            ' and renders one from the gradient only otherwise.
            If Program.database.GeneratedBorderlessGradientIcons16.ContainsKey(gradient.Key) Then
                GradientImageList.Images.Add(gradient.Key, Program.database.GeneratedBorderlessGradientIcons16(gradient.Key))
            Else
                GradientImageList.Images.Add(gradient.Key, gradient.Value.Icon(16, False))
            End If
            gradientKeyList.Add(gradient.Key)
            ' The gradient key is both the row text and its image key, which ties the row to the
            ' icon just added.
            Dim newItem As ListViewItem = GradientListView.Items.Add(gradient.Key, gradient.Key)
            newItem.Checked = True
            newItem.SubItems.Add(gradient.Value.Category)
        Next

        GradientListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        GradientListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
        ' Keeps the category column at least 60 pixels wide even when every category is short.
        GradientListView.Columns(1).Width = Math.Max(60, GradientListView.Columns(1).Width)

        GradientListView.EndUpdate()

    End Sub

    Private Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click

        Using saveFileDialog As New SaveFileDialog With {
            .CheckPathExists = True,
            .Filter = "RPG Maker Extended Generator Gradient File v3 (*.rxgg3)|*.rxgg3",
            .OverwritePrompt = True,
            .Title = "Enter the export filename"
        }

        If saveFileDialog.ShowDialog() = DialogResult.OK Then

            Dim exportGradients As New Dictionary(Of String, RMXGEN_Gradient)

            ' Item i is matched with gradientKeyList(i) because both were appended in the same
            ' order during load.
            For i = 0 To gradientKeyList.Count - 1
                If GradientListView.Items(i).Checked Then
                    exportGradients.Add(gradientKeyList(i), myGradients(gradientKeyList(i)))
                End If
            Next

            GradientHandler.SaveRXGG3File(saveFileDialog.FileName, exportGradients)

        End If
        End Using

        ' Runs whether or not a file was chosen, so cancelling the save dialog also closes this
        ' form.
        Close()

    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
End Class
