''' <summary>
''' Keeps two fixed light and dark palettes keyed by element name and paints Windows Forms controls
''' from whichever palette a name selects. ColorSchemeFromName turns the name into a palette,
''' falling back to light. The public entry points pass that palette to the private
''' ApplyControlColorScheme overload, which colors each control by its type and then recurses into
''' its children. ColorSchemeData reads single colors from a palette for code that paints things
''' itself.
''' </summary>
Public Class ColorScheme

    ''' <summary>
    ''' Both palettes must hold the same keys, because the apply methods index them directly and a
    ''' missing key would throw KeyNotFoundException instead of falling back.
    ''' </summary>
    Private Shared ReadOnly LightMode As Dictionary(Of String, Color) = New Dictionary(Of String, Color) From {{"GeneralBackColor", Color.FromArgb(245, 245, 245)}, {"GeneralForeColor", Color.Black}, {"GeneralBorderColor", Color.FromArgb(200, 200, 200)}, {"ListBackColor", Color.White}, {"ButtonBackColor", Color.FromArgb(235, 235, 235)}, {"LinkLabelForeColor", Color.Blue}, {"PreviewBackColor", SystemColors.ControlDark}}
    Private Shared ReadOnly DarkMode As Dictionary(Of String, Color) = New Dictionary(Of String, Color) From {{"GeneralBackColor", Color.FromArgb(55, 55, 55)}, {"GeneralForeColor", Color.FromArgb(192, 192, 192)}, {"GeneralBorderColor", Color.FromArgb(80, 80, 80)}, {"ListBackColor", Color.FromArgb(35, 35, 35)}, {"ButtonBackColor", Color.FromArgb(28, 28, 28)}, {"LinkLabelForeColor", Color.LightBlue}, {"PreviewBackColor", SystemColors.ControlDark}}

    ' Returns the dictionary containing the color scheme in accordance with the color scheme's name
    Private Shared Function ColorSchemeFromName(colorSchemeName As String) As Dictionary(Of String, Color)

        ' Starting from LightMode makes any name other than "dark" give the light palette, so "",
        ' Nothing or an unknown name such as "blue" never fail.
        Dim colorScheme As Dictionary(Of String, Color) = LightMode
        Select Case colorSchemeName
            Case "light"
                colorScheme = LightMode
            Case "dark"
                colorScheme = DarkMode
        End Select
        Return colorScheme

    End Function

    ' Changes the form's and controls' background and foreground colors
    Public Shared Sub ApplyFormColorScheme(form As Form, Optional colorSchemeName As String = "light")

        Dim colorScheme As Dictionary(Of String, Color) = ColorSchemeFromName(colorSchemeName)

        ' Only the form's BackColor is set here; its ForeColor is left unchanged, and the controls
        ' get their own colors in the loop below.
        form.BackColor = colorScheme("GeneralBackColor")

        ' Only top-level controls are visited here; nested controls are reached by the recursion
        ' at the end of the private overload.
        For Each ctrl As Control In form.Controls
            ApplyControlColorScheme(ctrl, colorScheme)
        Next

        ' The main menu is painted explicitly as well; if it is also in form.Controls it is simply
        ' painted twice with the same colors.
        If Not form.MainMenuStrip Is Nothing Then
            ApplyControlColorScheme(form.MainMenuStrip, colorScheme)
        End If

    End Sub

    ' Changes the control's background and foreground colors
    Public Shared Sub ApplyControlColorScheme(ctrl As Control, Optional colorSchemeName As String = "light")

        ' Resolves the name once, then hands the palette to the private overload so the recursion
        ' does not look up the name again for every child.
        Dim colorScheme As Dictionary(Of String, Color) = ColorSchemeFromName(colorSchemeName)
        ApplyControlColorScheme(ctrl, colorScheme)

    End Sub

    ' Returns the desired color from the color scheme dictionary.
    ' Returns black if the request is unrecognized.
    Public Shared Function ColorSchemeData(element As String, Optional colorSchemeName As String = "light") As Color

        Dim colorScheme As Dictionary(Of String, Color) = ColorSchemeFromName(colorSchemeName)
        ' Checking the key first means an unknown element gives Black instead of throwing:
        ' ColorSchemeData("ListBackColor", "dark") gives RGB 35,35,35, while
        ' ColorSchemeData("Foo", "dark") gives Black.
        If colorScheme.ContainsKey(element) Then
            Return colorScheme(element)
        Else
            Return Color.Black
        End If

    End Function

    ' Changes the control's background and foreground colors
    Private Shared Sub ApplyControlColorScheme(ctrl As Control, colorScheme As Dictionary(Of String, Color))

        ' Only the first matching branch runs, so a derived type must be tested before its base
        ' type: LinkLabel before Label, TabPage before Panel and MenuStrip before ToolStrip.
        If TypeOf (ctrl) Is LinkLabel Then
            DirectCast(ctrl, LinkLabel).ForeColor = colorScheme("LinkLabelForeColor")
            ' Link text is drawn with LinkColor rather than ForeColor, so both are set.
            DirectCast(ctrl, LinkLabel).LinkColor = colorScheme("LinkLabelForeColor")
        ElseIf TypeOf (ctrl) Is Label Then
            ' Only the text color changes; the label's BackColor is left as it is.
            DirectCast(ctrl, Label).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is Button Then
            DirectCast(ctrl, Button).BackColor = colorScheme("ButtonBackColor")
            DirectCast(ctrl, Button).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is TextBox Then
            DirectCast(ctrl, TextBox).BackColor = colorScheme("ListBackColor")
            DirectCast(ctrl, TextBox).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is ListBox Then
            DirectCast(ctrl, ListBox).BackColor = colorScheme("ListBackColor")
            DirectCast(ctrl, ListBox).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is CheckedListBox Then
            DirectCast(ctrl, CheckedListBox).BackColor = colorScheme("ListBackColor")
            DirectCast(ctrl, CheckedListBox).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is ListView Then
            DirectCast(ctrl, ListView).BackColor = colorScheme("ListBackColor")
            DirectCast(ctrl, ListView).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is ComboBox Then
            DirectCast(ctrl, ComboBox).BackColor = colorScheme("ListBackColor")
            DirectCast(ctrl, ComboBox).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is TabPage Then
            DirectCast(ctrl, TabPage).BackColor = colorScheme("GeneralBackColor")
            DirectCast(ctrl, TabPage).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is Panel Then
            DirectCast(ctrl, Panel).BackColor = colorScheme("GeneralBackColor")
        ElseIf TypeOf (ctrl) Is SplitContainer Then
            DirectCast(ctrl, SplitContainer).BackColor = colorScheme("GeneralBackColor")
        ElseIf TypeOf (ctrl) Is GroupBox Then
            DirectCast(ctrl, GroupBox).BackColor = colorScheme("GeneralBackColor")
            DirectCast(ctrl, GroupBox).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is TabControl Then
            DirectCast(ctrl, TabControl).BackColor = colorScheme("GeneralBackColor")
            DirectCast(ctrl, TabControl).ForeColor = colorScheme("GeneralForeColor")
        ElseIf TypeOf (ctrl) Is MenuStrip Then
            DirectCast(ctrl, MenuStrip).BackColor = colorScheme("GeneralBackColor")
            DirectCast(ctrl, MenuStrip).ForeColor = colorScheme("GeneralForeColor")
            ' Colors two levels only, the top menu items and their direct drop-down items; deeper
            ' submenus keep their current colors.
            For Each msi As ToolStripMenuItem In DirectCast(ctrl, MenuStrip).Items
                msi.BackColor = colorScheme("GeneralBackColor")
                msi.ForeColor = colorScheme("GeneralForeColor")
                For Each item As ToolStripItem In msi.DropDownItems
                    item.BackColor = colorScheme("GeneralBackColor")
                    item.ForeColor = colorScheme("GeneralForeColor")
                Next
            Next
        ElseIf TypeOf (ctrl) Is ToolStrip Then
            DirectCast(ctrl, ToolStrip).BackColor = colorScheme("GeneralBackColor")
            DirectCast(ctrl, ToolStrip).ForeColor = colorScheme("GeneralForeColor")
            ' Only the strip's own items are colored; drop-down items belonging to those items are
            ' not visited.
            For Each item As ToolStripItem In DirectCast(ctrl, ToolStrip).Items
                item.BackColor = colorScheme("GeneralBackColor")
                item.ForeColor = colorScheme("GeneralForeColor")
            Next
        Else
            ' Do not change the colors of other controls (unlikely of appearing)
        End If

        ' Runs for every control, including unrecognized ones, so children inside a container of
        ' an unhandled type are still colored.
        For Each child As Control In ctrl.Controls
            ApplyControlColorScheme(child, colorScheme)
        Next

    End Sub

End Class
