''' <summary>
''' Represents the form used to select a character from an RPG Maker ZIP file that contains three characters.
''' </summary>
Public Class RPGMakerCharacterForm
    ''' <summary>
    ''' Stays Nothing unless a character button was clicked; then holds "Male", "Female" or "Kid".
    ''' </summary>
    Public Property SelectedCharacter As String

    ''' <summary>
    ''' Load the form
    ''' </summary>
    Private Sub RPGMakerCharacterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IconPictureBox.Image = SystemIcons.Question.ToBitmap()
    End Sub

    ''' <summary>
    ''' Select male
    ''' </summary>
    Private Sub MaleButton_Click(sender As Object, e As EventArgs) Handles MaleButton.Click
        SelectedCharacter = "Male"
        ' Set before Close so the caller's ShowDialog returns OK rather than Cancel.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Select female
    ''' </summary>
    Private Sub FemaleButton_Click(sender As Object, e As EventArgs) Handles FemaleButton.Click
        SelectedCharacter = "Female"
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Select kid
    ''' </summary>
    Private Sub KidButton_Click(sender As Object, e As EventArgs) Handles KidButton.Click
        SelectedCharacter = "Kid"
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel and close
    ''' </summary>
    Private Sub CancelImportButton_Click(sender As Object, e As EventArgs) Handles CancelImportButton.Click
        ' SelectedCharacter is left untouched here, so callers should check for OK before reading
        ' it.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
