''' <summary>
''' Shows the credits and notes text passed to the constructor in two text boxes, with the form
''' colored by ColorScheme.ApplyFormColorScheme when it loads. The buttons close the form or copy
''' the credits text to the clipboard.
''' </summary>
Public Class CreditsForm

    ''' <summary>
    ''' Kept from the constructor so the Load handler can fill the text boxes and the copy button
    ''' can reuse the credits text.
    ''' </summary>
    Private credits As String
    Private notes As String

    Public Sub New(credits As String, notes As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.credits = credits
        Me.notes = notes

    End Sub

    Private Sub CreditsForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        'Color scheme
        ColorScheme.ApplyFormColorScheme(Me, chosenColorScheme)

        CreditsTextBox.Text = credits
        NotesTextBox.Text = notes

    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click

        Me.Close()

    End Sub

    Private Sub CopyButton_Click(sender As Object, e As EventArgs) Handles CopyButton.Click

        Clipboard.Clear()
        ' Only the credits are copied, not the notes; Clipboard.SetText throws when given Nothing
        ' or an empty string.
        Clipboard.SetText(credits)

    End Sub
End Class
