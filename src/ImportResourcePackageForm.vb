''' <summary>
''' Lets the user open a resource package file and shows its contents for import. When the window is
''' first shown, the file extension picks a loader. The loader locks the window, reads the file on a
''' worker thread and reports progress to the progress bar and label. Whether reading succeeds or
''' throws, control returns to the UI thread, where the window is unlocked. On success for the first
''' format, the loaded package is handed to a child panel placed inside RXGEPanel, and importedData
''' is written by the worker and read only after that hand-back.
''' </summary>
Public Class ImportResourcePackageForm
    Private packagePath As String
    Private importedData As RXGEPackage

    Public Sub New(ByVal filePath As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.packagePath = filePath
        Me.importedData = Nothing
    End Sub

    ''' <summary>
    ''' Child panel that shows a first-format package; it is set to Nothing on load and replaced on
    ''' each successful first-format import.
    ''' </summary>
    Private RXGE1Panel As ImportResourcePackageRXGE1Panel = Nothing

    Private Sub ImportResourcePackageForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clearing first keeps the three system icons at indices 0, 1 and 2, even if the form
        ' loads again.
        Me.WarningImageList.Images.Clear()
        Me.WarningImageList.Images.Add(SystemIcons.Information)
        Me.WarningImageList.Images.Add(SystemIcons.Warning)
        Me.WarningImageList.Images.Add(SystemIcons.Error)

        ' Set color scheme
        ColorScheme.ApplyFormColorScheme(Me, Program.chosenColorScheme)

        RXGE1Panel = Nothing
    End Sub

    Private Sub ImportResourcePackageForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Text = "RPG Maker Extended Generator - Loading Resource Package..."
        ' Lowercasing makes the match case-insensitive: "Pack.RXGE2" gives ".rxge2" and goes to
        ' the second-format loader.
        Dim ext As String = IO.Path.GetExtension(Me.packagePath).ToLower

        Select Case ext
            Case ".rxge"
                ImportRXGE1()
            Case ".rxge2"
                ImportRXGE2()
            Case ".rxge3"
                MsgBox("RXGE3 !!!")
            Case Else
                MessageBox.Show("Unknown RPG Maker Extended Generator Resource Package version. Please select another file.", "Unknown package version", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Select
    End Sub

    Private Sub ImportRXGE1()
        ' Disabling the window blocks input while the worker runs; PostImport enables it again, on
        ' both success and failure.
        Me.Enabled = False
        ' Because it is created on the UI thread, Progress posts each report back to that thread,
        ' so the lambda may touch controls. A report of (40, "Reading") sets the bar to 40 and the
        ' label to "Reading... 40%".
        Dim progress As New Progress(Of Tuple(Of Integer, String))(Sub(value)
                                                                       Dim progression As Integer = value.Item1
                                                                       Dim state As String = value.Item2
                                                                       Me.LoadingProgressBar.Value = progression
                                                                       Me.LoadingLabel.Text = $"{state}... {progression}%"
                                                                   End Sub)

        ' The task is not awaited, so the Shown handler returns at once and the window keeps
        ' painting during the load.
        Task.Run(Sub()
                     Try
                         Me.importedData = RXGE1Handler.LoadRXGE1(Me.packagePath, progress)
                     Catch ex As Exception
                         ' Invoke runs the handler on the UI thread; Return keeps the success path
                         ' from also running.
                         Me.Invoke(Sub() PostFailedImport(ex))
                         Return
                     End Try

                     ' Reached only when the loader returned without throwing; importedData may
                     ' still be Nothing, which PostImportRXGE1 checks.
                     Me.Invoke(Sub()
                                   PostImportRXGE1()
                               End Sub)
                 End Sub)
    End Sub

    Private Sub ImportRXGE2()
        Me.Enabled = False
        Dim progress As New Progress(Of Tuple(Of Integer, String))(Sub(value)
                                                                       Dim progression As Integer = value.Item1
                                                                       Dim state As String = value.Item2
                                                                       Me.LoadingProgressBar.Value = progression
                                                                       Me.LoadingLabel.Text = $"{state}... {progression}%"
                                                                   End Sub)

        ' Same worker and hand-back steps as ImportRXGE1, with the second-format loader.
        Task.Run(Sub()
                     Try
                         Me.importedData = RXGE2Handler.LoadRXGE2(Me.packagePath, progress)
                     Catch ex As Exception
                         Me.Invoke(Sub() PostFailedImport(ex))
                         Return
                     End Try

                     Me.Invoke(Sub()
                                   PostImportRXGE2()
                               End Sub)
                 End Sub)
    End Sub

    Private Sub ClearRXGEPanel()
        For Each control As Control In Me.RXGEPanel.Controls
            ' Clear alone only detaches controls; disposing them first frees their window handles.
            control.Dispose()
        Next
        Me.RXGEPanel.Controls.Clear()
    End Sub

    Private Sub PostImport()
        Me.Text = "RPG Maker Extended Generator - Import resource package"
        Me.LoadingLabel.Text = Me.packagePath
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' A reader that threw: its message is shown, then the window is unlocked with no package.
    ''' </summary>
    Private Sub PostFailedImport(ex As Exception)
        MessageBox.Show(ex.Message, "Unable to load package", MessageBoxButtons.OK, MessageBoxIcon.Error)
        PostImport()
    End Sub

    Private Sub PostImportRXGE1()
        ' Unlocking comes before the null check so the window is usable even when no package came
        ' back.
        PostImport()
        ' A file that the reader refused gives no package to show.
        If Me.importedData Is Nothing Then Return
        ' Layout is suspended while the new panel is created and placed, then resumed once at the
        ' end.
        Me.RXGEPanel.SuspendLayout()
        RXGE1Panel = Nothing

        RXGE1Panel = New ImportResourcePackageRXGE1Panel(Me, Me.importedData)
        FormManager.SetupChildForm(RXGE1Panel, Me.RXGEPanel)

        Me.RXGEPanel.ResumeLayout()
    End Sub

    Private Sub PostImportRXGE2()
        PostImport()
        Me.RXGEPanel.SuspendLayout()
    End Sub

    Private Sub PostImportRXGE3()
        PostImport()
        Me.RXGEPanel.SuspendLayout()
    End Sub

End Class
