''' <summary>
''' Shows the about window: on load it applies the chosen color scheme, colors the version label
''' like a link and fills in the version and website text. Clicking the link opens the website with
''' the system's default handler, and any failure is shown in an error message box.
''' </summary>
Public Class AboutForm
    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub

    Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ColorScheme.ApplyFormColorScheme(Me, Program.chosenColorScheme)

        LabelVersion.ForeColor = ColorScheme.ColorSchemeData("LinkLabelForeColor", Program.chosenColorScheme)
        LabelVersion.Text = $"Version {Versioning.AppVersion} - Beta"
        LinkLabel.Text = Versioning.WebsiteURL
    End Sub

    Private Async Sub LinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel.LinkClicked
        Try
            Await OpenWebsiteAsync(Versioning.WebsiteURL)
        Catch ex As Exception
            MessageBox.Show($"Error opening link: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Async Function OpenWebsiteAsync(url As String) As Task
        ' UseShellExecute lets the operating system open a URL with its associated program.
        ' Process.Start runs on a thread-pool thread, and any exception it throws comes back
        ' through the Await into the click handler's Catch.
        Await Task.Run(Sub() Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True}))
    End Function
End Class
