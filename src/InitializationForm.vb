''' <summary>
''' Lets the user pick a database preset from MakerListBox, shows a description of it and, when
''' Start is clicked, builds the shared database field from that choice. Changing the selection only
''' rewrites DescriptionLabel. Start builds the database and then closes the form. The two RPG Maker
''' choices go through DatabaseHandler.InitializeDatabaseForMaker and then a modal ImportMakerForm
''' for the matching version code. Custom gets DatabaseHandler.InitializeCustomDatabase and no
''' import step. Both handlers pick the path by the item's exact text.
''' </summary>
Public Class InitializationForm
    ''' <summary>
    ''' Becomes True as soon as Start is clicked and is never reset within this class.
    ''' </summary>
    Private startedInit As Boolean

    Private Sub InitializationForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Logger.DebugStartHandler("InitializationForm.InitializationForm_Load()", False)
        'Apply global color scheme
        ColorScheme.ApplyFormColorScheme(Me, chosenColorScheme)

        ' Setting the index raises SelectedIndexChanged, so the label is filled for the first
        ' entry on open and SelectedItem is already set when Start is clicked.
        MakerListBox.SelectedIndex = 0
        Logger.DebugEndHandler("InitializationForm.InitializationForm_Load()", False)
    End Sub

    Private Sub MakerListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MakerListBox.SelectedIndexChanged
        Logger.DebugStartHandler("InitializationForm.MakerListBox_SelectedIndexChanged()", False)
        ' Matching is on the exact item text. An entry whose text fits no case leaves the label as
        ' it was. These strings must stay in step with the list items and with StartButton_Click.
        Select Case MakerListBox.SelectedItem.ToString
            Case "RPG Maker MZ"
                DetailsRMMZ()
            Case "RPG Maker MV"
                DetailsRMMV()
            Case "Custom"
                DetailsCustom()
        End Select
        Logger.DebugEndHandler("InitializationForm.MakerListBox_SelectedIndexChanged()", False)
    End Sub

    Private Sub DetailsRMMZ()
        Logger.DebugStart("InitializationForm.DetailsRMMZ()", False)
        ' This text is only shown to the user. The database itself is built by
        ' DatabaseHandler.InitializeDatabaseForMaker when Start is clicked.
        DescriptionLabel.Text = "This option predefines the database like RPG Maker MZ's generator, with the following templates configurations:" & vbCrLf & vbCrLf &
            "- Regular configuration : " & vbCrLf &
            "  · Faceset : 144×144 pixels, 1x1 sprite per set, 4×2 facesets per sheet." & vbCrLf &
            "  · Charset : 48×48 pixels, 3x4 sprites per set, 4×2 sets per sheet." & vbCrLf &
            "  · Damage : 48×48 pixels, 3×1 sprites per set, 4×8 sets per sheet." & vbCrLf &
            "  · Sideview : 64×64 pixels, 9×6 sprites per set, 1x1 set per sheet." & vbCrLf & vbCrLf &
            "- Dollar sign configuration : " & vbCrLf &
            "  · Faceset : 144×144 pixels, 1x1 sprite per set, 4×2 facesets per sheet." & vbCrLf &
            "  · Charset : 48×48 pixels, 3x4 sprites per set, 1×1 set per sheet." & vbCrLf &
            "  · Damage : 48×48 pixels, 3×1 sprites per set, 1×4 sets per sheet." & vbCrLf &
            "  · Sideview : 64×64 pixels, 9×6 sprites per set, 1x1 set per sheet."
        Logger.DebugEnd("InitializationForm.DetailsRMMZ()", False)
    End Sub

    Private Sub DetailsRMMV()
        Logger.DebugStart("InitializationForm.DetailsRMMV()", False)
        DescriptionLabel.Text = "This option predefines the database like RPG Maker MV's generator, with the following templates configurations:" & vbCrLf & vbCrLf &
            "- Regular configuration : " & vbCrLf &
            "  · Faceset : 144×144 pixels, 1x1 sprite per set, 4×2 facesets per sheet." & vbCrLf &
            "  · Charset : 48×48 pixels, 3x4 sprites per set, 4×2 sets per sheet." & vbCrLf &
            "  · Damage : 48×48 pixels, 3×1 sprites per set, 4×8 sets per sheet." & vbCrLf &
            "  · Sideview : 64×64 pixels, 9×6 sprites per set, 1x1 set per sheet." & vbCrLf & vbCrLf &
            "- Dollar sign configuration : " & vbCrLf &
            "  · Faceset : 144×144 pixels, 1x1 sprite per set, 4×2 facesets per sheet." & vbCrLf &
            "  · Charset : 48×48 pixels, 3x4 sprites per set, 1×1 set per sheet." & vbCrLf &
            "  · Damage : 48×48 pixels, 3×1 sprites per set, 1×4 sets per sheet." & vbCrLf &
            "  · Sideview : 64×64 pixels, 9×6 sprites per set, 1x1 set per sheet."
        Logger.DebugEnd("InitializationForm.DetailsRMMV()", False)
    End Sub

    Private Sub DetailsCustom()
        Logger.DebugStart("InitializationForm.DetailsCustom()", False)
        DescriptionLabel.Text = "This option leaves the database empty. You'll have to configure everything by yourself. Be sure to read the tutorials."
        Logger.DebugEnd("InitializationForm.DetailsCustom()", False)
    End Sub

    Private Sub StartButton_Click(sender As Object, e As EventArgs) Handles StartButton.Click
        Logger.DebugStartHandler("InitializationForm.StartButton_Click()", False)
        ' Set before the branch, so it is True even if the selected text matches no case and
        ' nothing is initialized.
        startedInit = True
        ' Turns the list text into the short version code, "MZ" or "MV", that both DatabaseHandler
        ' and ImportMakerForm receive.
        Select Case MakerListBox.SelectedItem.ToString
            Case "RPG Maker MZ"
                InitializeRMDatabase("MZ")
            Case "RPG Maker MV"
                InitializeRMDatabase("MV")
            Case "Custom"
                InitializeCustomDatabase()
        End Select
        Logger.DebugEndHandler("InitializationForm.StartButton_Click()", False)
    End Sub

    Private Sub InitializeRMDatabase(makerVersion As String)
        Logger.DebugStart($"InitializationForm.InitializeRMDatabase(makerVersion={makerVersion})", False)
        ' The shared database field is replaced first, so it already holds the new database while
        ' the import dialog is open.
        database = DatabaseHandler.InitializeDatabaseForMaker(makerVersion)
        ' ShowDialog blocks until the dialog closes, and Using disposes it afterwards. Only then
        ' does this form close, whatever way the dialog was dismissed.
        Using importWindow As New ImportMakerForm(makerVersion)
            importWindow.ShowDialog()
        End Using
        Me.Close()
        ' Close does not leave this method, so the end log line still runs.
        Logger.DebugEnd($"InitializationForm.InitializeRMDatabase(makerVersion={makerVersion})", False)
    End Sub

    Private Sub InitializeCustomDatabase()
        Logger.DebugStart($"InitializationForm.InitializeCustomDatabase()", False)
        ' The custom path has no import dialog and closes the form right after the database is
        ' assigned.
        database = DatabaseHandler.InitializeCustomDatabase()
        Me.Close()
        Logger.DebugEnd($"InitializationForm.InitializeCustomDatabase()", False)
    End Sub
End Class
