Public Class OpenWarning
    Public warnings As List(Of String)
    Public Sub New(warnings As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.warnings = warnings
    End Sub
    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub OpenWarning_Load(sender As Object, e As EventArgs) Handles Me.Load
        ColorScheme.ApplyFormColorScheme(Me, Program.chosenColorScheme)
        ' warnings must not be Nothing when the form loads.
        Dim warningStrArray() As String = warnings.ToArray()
        ' A multiline TextBox breaks lines on CRLF, giving each warning its own line.
        WarningsTextBox.Text = Join(warningStrArray, vbCrLf)
    End Sub
End Class
