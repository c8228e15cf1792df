''' <summary>
''' Builds a formatted change log in a rich text box each time the window loads. Load applies the
''' color scheme and creates three fonts, then GenerateLogContents clears the box and adds the log
''' one piece at a time through small helpers. Each helper sets the selection font and color before
''' it appends text, so every title, subtitle, bullet, separator and blank line gets its own style.
''' Entries are added newest version first. The fonts live in fields shared by the helpers and are
''' disposed when the window closes.
''' </summary>
Public Class ChangelogForm
    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    ''' <summary>
    ''' The box keeps drawing with the fonts it is given, so they live as long as the window and
    ''' are released when it closes.
    ''' </summary>
    Private titleFont, subtitleFont, textFont As Font

    Private Sub ChangelogForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ColorScheme.ApplyFormColorScheme(Me, Program.chosenColorScheme)
        LogRichTextBox.BackColor = ColorScheme.ColorSchemeData("ListBackColor", Program.chosenColorScheme)

        ' All three fonts use the form's font family at 14, 12 and 10 points. They must exist
        ' before GenerateLogContents runs, because every helper assigns one of them to the
        ' selection.
        titleFont = New Font(Me.Font.Name, 14, FontStyle.Bold)
        subtitleFont = New Font(Me.Font.Name, 12, FontStyle.Bold)
        textFont = New Font(Me.Font.Name, 10, FontStyle.Regular)
        GenerateLogContents()
    End Sub

    Private Sub ChangelogForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        titleFont.Dispose()
        subtitleFont.Dispose()
        textFont.Dispose()
    End Sub

    Private Sub AddLogTitle(text As String)
        ' With the caret at the end, the selection font and color set the formatting for the text
        ' AppendText adds next. That is why each helper sets both values before appending, rather
        ' than relying on whatever style the previous piece left.
        LogRichTextBox.SelectionFont = titleFont
        LogRichTextBox.SelectionColor = ColorScheme.ColorSchemeData("GeneralForeColor", Program.chosenColorScheme)
        LogRichTextBox.AppendText($"{text}{Environment.NewLine}")
    End Sub

    Private Sub AddLogSubtitle(text As String)
        LogRichTextBox.SelectionFont = subtitleFont
        LogRichTextBox.SelectionColor = ColorScheme.ColorSchemeData("GeneralForeColor", Program.chosenColorScheme)
        LogRichTextBox.AppendText($"{text}{Environment.NewLine}")
    End Sub

    Private Sub AddLogBlankLine()
        LogRichTextBox.SelectionFont = textFont
        LogRichTextBox.SelectionColor = ColorScheme.ColorSchemeData("GeneralForeColor", Program.chosenColorScheme)
        LogRichTextBox.AppendText($"{Environment.NewLine}")
    End Sub

    Private Sub AddLogSeparator()
        LogRichTextBox.SelectionFont = textFont
        LogRichTextBox.SelectionColor = ColorScheme.ColorSchemeData("GeneralForeColor", Program.chosenColorScheme)
        ' The separator is always 100 line-drawing characters long, whatever the width of the box,
        ' so it may wrap in a narrow window.
        LogRichTextBox.AppendText($"{New String("─"c, 100)}{Environment.NewLine}")
    End Sub

    Private Sub AddLogBullet(text As String)
        LogRichTextBox.SelectionFont = textFont
        LogRichTextBox.SelectionColor = ColorScheme.ColorSchemeData("GeneralForeColor", Program.chosenColorScheme)
        ' Each bullet gets a fixed prefix symbol followed by a space, in the body font.
        LogRichTextBox.AppendText($"⦿ {text}{Environment.NewLine}")
    End Sub

    Private Sub GenerateLogContents()
        ' Hiding the box avoids a repaint after every append. Clearing it first means that running
        ' this again rebuilds the log instead of adding a second copy.
        LogRichTextBox.Visible = False
        LogRichTextBox.Clear()

        ' Add first version
        AddLogTitle("Version 1.00.0003 - 2024/11/14")
        AddLogSeparator()
        AddLogSubtitle("New features")
        AddLogBullet("Added default icon when creating a new resource.")
        AddLogBullet("Added automatic selection of part when selecting a character element.")
        AddLogBullet("Added a ''Reset Rules'' button for character randomization. Non-RPG Maker default parts will be reset to 0%.")
        AddLogBullet("Added this Change Log window.")
        AddLogBlankLine()
        AddLogSubtitle("Bug fixes")
        AddLogBullet("When creating a new resource and immediately duplicating it, a ''Given Key Not present In dictionary'' error occurred, and the resource was not properly created.")
        AddLogBullet("When duplicating a new resource, the ''Only New'' filter did not display the new resource until a refresh was performed.")
        AddLogBullet("When creating a new template and immediately adding it to a template configuration, a ''Given Key not present in dictionary'' Error was thrown.")
        AddLogBullet("When replacing an element, the new element was not properly selected, preventing chain replacements and causing errors when attempting to change colors.")
        AddLogBullet("When editing a resource, changes were not reflected in a currently open character that was using that resource")
        AddLogBlankLine()

        ' Add second version
        AddLogTitle("Version 1.00.0002 - 2024/11/13")
        AddLogSeparator()
        AddLogSubtitle("Bug fixes")
        AddLogBullet("When overwriting a loaded image for character picture exports, a generic GDI error was thrown due to a lock on the file.")
        AddLogBlankLine()

        ' Add third version
        AddLogTitle("Version 1.00.0001 - 2024/09/03")
        AddLogSeparator()
        AddLogSubtitle("Bug fixes")
        AddLogBullet("When saving a file, a permission error occurred.")
        AddLogBlankLine()

        ' Add fourth version
        AddLogTitle("Version 1.00.0000 - 2024/09/02")
        AddLogSeparator()
        ' The oldest entry has no subtitle and no trailing blank line, so the log ends directly
        ' after this bullet.
        AddLogBullet("Main release of the new version!")

        ' Scroll to top
        LogRichTextBox.SelectionStart = 0
        LogRichTextBox.ScrollToCaret()
        LogRichTextBox.Visible = True
    End Sub
End Class
