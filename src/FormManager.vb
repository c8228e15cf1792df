''' <summary>
''' Embeds a form in a panel as a borderless child that fills it, applies the program's chosen color
''' scheme, and shows it.
''' </summary>
Public Class FormManager

    Public Shared Sub SetupChildForm(childForm As Form, panel As Panel)
        childForm.TopLevel = False
        childForm.FormBorderStyle = FormBorderStyle.None
        childForm.Dock = DockStyle.Fill
        panel.Controls.Add(childForm)
        ColorScheme.ApplyFormColorScheme(childForm, Program.chosenColorScheme)
        childForm.Show()
    End Sub

End Class
