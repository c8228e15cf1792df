' Composes one template picture into a chosen tile of a sprite-sheet grid, optionally over a
' loaded PNG background, shows it over a checkerboard and saves the result. Picking a
' configuration in the combo box runs SetupTemplates, whose list box selection drives
' RefreshPicture. Per-template state (background bitmap, its source path, chosen tile) lives in
' dictionaries keyed by template key, and these are rebuilt whenever the configuration changes.
' checkerBoardPicture sets the sheet size that backgrounds must match, and exportablePicture holds
' the composition without the checkerboard, which is what gets saved. Tile coordinates are 1-based
' throughout.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Public Class ExportPicturesForm

    ''' <summary>
    ''' With forcedTemplateKey False, SetupTemplates selects the first template of whichever
    ''' configuration is shown. The configuration key is applied only when Load runs
    ''' SetupTemplateConfigurations.
    ''' </summary>
    Public Sub New(templateConfigKey As String)

        forcedTemplateKey = False
        selectedTemplateConfigurationKey = templateConfigKey

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Preselects both the configuration and the template; SetupTemplates uses selectedTemplateKey
    ''' when it fills the list.
    ''' </summary>
    Public Sub New(templateConfigKey As String, templateKey As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        forcedTemplateKey = True
        selectedTemplateConfigurationKey = templateConfigKey
        selectedTemplateKey = templateKey
    End Sub

    ''' <summary>
    ''' Parallel to the combo box items: index i in the box maps to key i here.
    ''' </summary>
    Private templateConfigurationKeyList As New List(Of String)
    ''' <summary>
    ''' Parallel to TemplatesListBox items by index, in the order the configuration enumerates its
    ''' templates.
    ''' </summary>
    Private templateKeyList As New List(Of String)
    Private checkerBoardPicture As Bitmap
    ''' <summary>
    ''' Every template of the current configuration has an entry, Nothing meaning no background, so
    ''' indexing by selectedTemplateKey does not throw.
    ''' </summary>
    Private backgroundPictures As New Dictionary(Of String, Bitmap)
    ''' <summary>
    ''' Filled only when a file loads successfully; used to prefill the save dialog.
    ''' </summary>
    Private backgroundPaths As New Dictionary(Of String, String)
    ''' <summary>
    ''' Cache of rendered template pictures; unlike the other dictionaries it is not cleared when
    ''' the configuration changes.
    ''' </summary>
    Private templatePictures As New Dictionary(Of String, Bitmap)
    ''' <summary>
    ''' 1-based column and row of the tile that receives the template picture.
    ''' </summary>
    Private selectedTiles As New Dictionary(Of String, RMXGEN_XY)
    Private selectedTemplateKey As String
    Private selectedTemplateConfigurationKey As String
    ''' <summary>
    ''' Template over the background, without the checkerboard; this bitmap is the one written to
    ''' disk.
    ''' </summary>
    Private exportablePicture As Bitmap
    ''' <summary>
    ''' Tells SetupTemplates whether to restore selectedTemplateKey or select the first entry.
    ''' </summary>
    Private forcedTemplateKey As Boolean

    ''' <summary>
    ''' Filling the combo box raises its SelectedIndexChanged, which cascades into SetupTemplates
    ''' and the first preview.
    ''' </summary>
    Private Sub ExportPictures_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ApplyFormColorScheme(Me, chosenColorScheme)
        ExportPanel.BackColor = ColorSchemeData("PreviewBackColor", chosenColorScheme)
        SetupTemplateConfigurations()
    End Sub

    ''' <summary>
    ''' The first request for a key renders through characterPreview; later requests return the
    ''' stored bitmap.
    ''' </summary>
    Public Function TemplatePicture(templateKey As String) As Bitmap
        If Not templatePictures.ContainsKey(templateKey) Then
            templatePictures(templateKey) = characterPreview.TemplatePicture(templateKey)
        End If
        Return templatePictures(templateKey)
    End Function

    Public Sub SetupTemplateConfigurations()
        DebugStart("PreviewForm.SetupTemplateConfigurations()", False)
        TemplateConfigurationComboBox.BeginUpdate()
        TemplateConfigurationComboBox.Items.Clear()
        templateConfigurationKeyList = New List(Of String)
        templateKeyList = New List(Of String)
        ' The enumeration order fixes the index mapping between templateConfigurationKeyList and
        ' the combo box items.
        For Each kvp As KeyValuePair(Of String, RMXGEN_TemplateConfiguration) In database.TemplateConfigurations
            templateConfigurationKeyList.Add(kvp.Key)
            TemplateConfigurationComboBox.Items.Add(kvp.Value.Name)
        Next
        TemplateConfigurationComboBox.EndUpdate()
        If TemplateConfigurationComboBox.Items.Count > 0 Then
            ' If the key is absent, IndexOf yields -1 and no configuration is selected.
            TemplateConfigurationComboBox.SelectedIndex = templateConfigurationKeyList.IndexOf(selectedTemplateConfigurationKey)
        End If
        DebugEnd("PreviewForm.SetupTemplateConfigurations()", False)
    End Sub

    Public Sub SetupTemplates()
        TemplatesListBox.BeginUpdate()
        ' Mono's Items.Clear raises no SelectedIndexChanged, so the selection is cleared first and
        ' the handler forgets the previous configuration's template.
        TemplatesListBox.ClearSelected()
        TemplatesListBox.Items.Clear()
        ' Per-configuration state is reset here, so backgrounds and tile choices do not carry over
        ' to another configuration.
        backgroundPaths = New Dictionary(Of String, String)
        backgroundPictures = New Dictionary(Of String, Bitmap)
        selectedTiles = New Dictionary(Of String, RMXGEN_XY)
        If selectedTemplateConfigurationKey IsNot Nothing Then
            Dim templateConfig As RMXGEN_TemplateConfiguration = database.TemplateConfigurations(selectedTemplateConfigurationKey)
            templateKeyList = New List(Of String)
            For Each kvp As KeyValuePair(Of String, RMXGEN_TemplateConfigurationData) In templateConfig.Templates
                templateKeyList.Add(kvp.Key)
                backgroundPictures.Add(kvp.Key, Nothing)
                ' The default tile is (1,1), or 0 on an axis whose sheet has zero elements.
                selectedTiles.Add(kvp.Key, New RMXGEN_XY(Math.Min(1, kvp.Value.ElementsPerSheet.X), Math.Min(1, kvp.Value.ElementsPerSheet.Y)))
                ' Item text looks like "Name - 4×2": the template name, then columns × rows per
                ' sheet.
                Dim itemText As String = $"{database.Templates(kvp.Key).Name} - " &
                    $"{templateConfig.Templates(kvp.Key).ElementsPerSheet.X}×{templateConfig.Templates(kvp.Key).ElementsPerSheet.Y}"
                TemplatesListBox.Items.Add(itemText)
            Next
        End If
        TemplatesListBox.EndUpdate()
        If TemplatesListBox.Items.Count > 0 Then
            If forcedTemplateKey Then
                ' A configuration without that template falls back to its first one.
                TemplatesListBox.SelectedIndex = Math.Max(0, templateKeyList.IndexOf(selectedTemplateKey))
            Else
                ' Setting the index raises TemplatesListBox_SelectedIndexChanged, which draws the
                ' preview.
                TemplatesListBox.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub TemplateConfigurationComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TemplateConfigurationComboBox.SelectedIndexChanged
        If TemplateConfigurationComboBox.SelectedIndex > -1 Then
            selectedTemplateConfigurationKey = templateConfigurationKeyList(TemplateConfigurationComboBox.SelectedIndex)
        Else
            selectedTemplateConfigurationKey = Nothing
        End If
        SetupTemplates()
    End Sub

    Private Sub TemplatesListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TemplatesListBox.SelectedIndexChanged
        If TemplatesListBox.SelectedIndex > -1 Then
            selectedTemplateKey = templateKeyList(TemplatesListBox.SelectedIndex)
        Else
            selectedTemplateKey = Nothing
        End If
        ' Removal is offered only when the current template has a background loaded.
        RemovePictureButton.Enabled = selectedTemplateKey IsNot Nothing AndAlso backgroundPictures(selectedTemplateKey) IsNot Nothing
        ' The checkerboard is rebuilt because template dimensions and sheet layout differ between
        ' templates.
        RefreshPicture(True)
    End Sub

    ''' <summary>
    ''' Acts only in automatic mode and leaves a manual tile choice alone. It picks the first fully
    ''' transparent tile of the background, or (1,1) when there is no background or no free tile.
    ''' </summary>
    Private Sub RefreshTileSelection()
        If selectedTemplateConfigurationKey Is Nothing OrElse selectedTemplateKey Is Nothing Then
            Return
        End If
        If AutomaticTileCheckBox.Checked Then
            Dim templateConfig As RMXGEN_TemplateConfigurationData = database.TemplateConfigurations(selectedTemplateConfigurationKey).Templates(selectedTemplateKey)
            Dim template As RMXGEN_Template = database.Templates(selectedTemplateKey)
            If backgroundPictures(selectedTemplateKey) Is Nothing Then
                selectedTiles(selectedTemplateKey) = New RMXGEN_XY(Math.Min(1, templateConfig.ElementsPerSheet.X), Math.Min(1, templateConfig.ElementsPerSheet.Y))
            Else
                Dim availableTiles As List(Of RMXGEN_XY) = FindFreeTiles(backgroundPictures(selectedTemplateKey),
                                                                         templateConfig.ElementsPerSheet.X, templateConfig.ElementsPerSheet.Y,
                                                                         template.Dimension.X, template.Dimension.Y)
                If availableTiles.Count = 0 Then
                    MessageBox.Show("There is no remaining free space in this file. If you want to use this background file, you'll have to overwrite one of the pictures.",
                                    "No space left", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    selectedTiles(selectedTemplateKey) = New RMXGEN_XY(Math.Min(1, templateConfig.ElementsPerSheet.X), Math.Min(1, templateConfig.ElementsPerSheet.Y))
                Else
                    selectedTiles(selectedTemplateKey) = availableTiles(0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the bitmap once as 32bpp ARGB bytes, then tests each grid cell in row-major order, so
    ''' the first entry is the topmost, then leftmost, free tile. Returned coordinates are 1-based,
    ''' e.g. cell x=1, y=0 becomes (2,1).
    ''' </summary>
    Private Shared Function FindFreeTiles(bmp As Bitmap, nx As Integer, ny As Integer, tileW As Integer, tileH As Integer) As List(Of RMXGEN_XY)
        Dim rect = New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim bmpData = bmp.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        ' Stride can be negative for bottom-up bitmaps, hence the absolute value when sizing the
        ' buffer.
        Dim bytes As Integer = Math.Abs(bmpData.Stride) * bmp.Height
        Dim rgbaValues(bytes - 1) As Byte
        Marshal.Copy(bmpData.Scan0, rgbaValues, 0, bytes)
        ' Unlocked right after copying; only the value Stride is read from bmpData afterwards.
        bmp.UnlockBits(bmpData)

        Dim freeTiles As New List(Of RMXGEN_XY)
        For y = 0 To ny - 1
            For x = 0 To nx - 1
                Dim tileX = x * tileW
                Dim tileY = y * tileH
                If IsTileTransparent(rgbaValues, bmpData.Stride, tileX, tileY, tileW, tileH) Then
                    freeTiles.Add(New RMXGEN_XY(x + 1, y + 1))
                End If
            Next
        Next

        Return freeTiles
    End Function

    ''' <summary>
    ''' A tile counts as free only if every pixel has alpha 0; it returns False at the first visible
    ''' pixel. In Format32bppArgb each pixel is stored as B, G, R, A, so alpha is at offset 3.
    ''' </summary>
    Private Shared Function IsTileTransparent(pixelValues As Byte(), stride As Integer, tileX As Integer, tileY As Integer,
                                       templateWidth As Integer, templateHeight As Integer) As Boolean
        For i = 0 To templateHeight - 1
            For j = 0 To templateWidth - 1
                ' Example: stride 512, tile origin (32,32), i=1, j=2 gives 33*512 + 34*4 = 17032,
                ' so alpha is read at 17035.
                Dim ptr As Integer = (tileY + i) * stride + (tileX + j) * 4
                Dim alpha As Byte = pixelValues(ptr + 3)
                If alpha <> 0 Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' With no configuration or template selected, the preview is cleared. Otherwise the template
    ''' is drawn at its tile over an optional background, and the checkerboard is placed beneath for
    ''' display only. Passing regenerateChecker False reuses the existing checkerboard.
    ''' </summary>
    Private Sub RefreshPicture(regenerateChecker As Boolean)
        If selectedTemplateConfigurationKey IsNot Nothing AndAlso selectedTemplateKey IsNot Nothing Then
            Dim template As RMXGEN_Template = database.Templates(selectedTemplateKey)
            Dim templateConfig As RMXGEN_TemplateConfigurationData = database.TemplateConfigurations(selectedTemplateConfigurationKey).Templates(selectedTemplateKey)
            ' Example: tile (2,3) with a 32×48 template gives an origin of (32,96).
            Dim selectedX As Integer = (selectedTiles(selectedTemplateKey).X - 1) * template.Dimension.X
            Dim selectedY As Integer = (selectedTiles(selectedTemplateKey).Y - 1) * template.Dimension.Y
            If regenerateChecker OrElse checkerBoardPicture Is Nothing Then
                RegenerateCheckerPicture(template.Dimension.X, template.Dimension.Y, templateConfig.ElementsPerSheet.X, templateConfig.ElementsPerSheet.Y)
            End If
            ' A new blank bitmap the size of the sheet, so areas with no background stay
            ' transparent in the export.
            exportablePicture = New Bitmap(checkerBoardPicture.Width, checkerBoardPicture.Height)
            Dim gfx As Graphics = Graphics.FromImage(exportablePicture)
            If backgroundPictures(selectedTemplateKey) IsNot Nothing Then
                ' The stored background is copied so erasing affects only this render and the
                ' checkbox can be toggled back.
                Dim bgCopy As New Bitmap(backgroundPictures(selectedTemplateKey))
                If EraseBackgroundCheckBox.Checked Then
                    Using dgfx As Graphics = Graphics.FromImage(bgCopy)
                        ' Clipping to the selected tile limits Clear to that tile, removing any
                        ' old picture there before the template is drawn.
                        dgfx.SetClip(New Rectangle(selectedX, selectedY, template.Dimension.X, template.Dimension.Y))
                        dgfx.Clear(Color.Transparent)
                        dgfx.ResetClip()
                    End Using
                End If
                gfx.DrawImage(bgCopy, New Point(0, 0))
            End If
            ' The template is drawn last, so it covers the background inside its tile.
            gfx.DrawImage(TemplatePicture(selectedTemplateKey), New Point(selectedX, selectedY))
            gfx.Dispose()
            ' A separate display bitmap keeps the checkerboard out of exportablePicture.
            Dim displayablePicture As New Bitmap(checkerBoardPicture.Width, checkerBoardPicture.Height)
            Using dgfx As Graphics = Graphics.FromImage(displayablePicture)
                dgfx.DrawImage(checkerBoardPicture, New Point(0, 0))
                dgfx.DrawImage(exportablePicture, New Point(0, 0))
            End Using
            ExportPictureBox.Image = displayablePicture
        Else
            ExportPictureBox.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Lays a translucent tile grid over a white and light-gray background. The size of the first
    ''' CheckerBoard result becomes the sheet size used for validation and export.
    ''' </summary>
    Private Sub RegenerateCheckerPicture(tileWidth As Integer, tileHeight As Integer, nX As Integer, nY As Integer)
        Dim checkerPattern As Bitmap = CheckerBoard(nX, nY, Color.FromArgb(0, Color.Black), Color.FromArgb(64, Color.DarkBlue), tileWidth, tileHeight)
        Dim checkerBackground As Bitmap = CheckerBoard(checkerPattern.Width, checkerPattern.Height, Color.White, Color.LightGray, 16)
        checkerBoardPicture = New Bitmap(checkerPattern.Width, checkerPattern.Height)
        Using gfx As Graphics = Graphics.FromImage(checkerBoardPicture)
            gfx.DrawImage(checkerBackground, New Point(0, 0))
            gfx.DrawImage(checkerPattern, New Point(0, 0))
        End Using
    End Sub

    Private Sub RemovePictureButton_Click(sender As Object, e As EventArgs) Handles RemovePictureButton.Click
        ' The entry is set to Nothing rather than removed, so later lookups by key still succeed.
        ' backgroundPaths keeps the old path for the save dialog.
        backgroundPictures(selectedTemplateKey) = Nothing
        RemovePictureButton.Enabled = False
        RefreshTileSelection()
        RefreshPicture(False)
    End Sub

    Private Sub LoadPictureButton_Click(sender As Object, e As EventArgs) Handles LoadPictureButton.Click
        If selectedTemplateKey Is Nothing Then Return
        Dim ofd As OpenFileDialog = New OpenFileDialog With {
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Filter = "PNG Image (*.png)|*.png",
            .Multiselect = False,
            .Title = $"Select a file of dimensions {checkerBoardPicture.Width}×{checkerBoardPicture.Height} pixels"
        }
        If ofd.ShowDialog() = DialogResult.OK Then
            If IsBackgroundImageLoaded(ofd.FileName) Then
                ProceedImageLoad()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the button and drag-and-drop: after a background loads, the tile choice is
    ''' recomputed and then the preview is redrawn.
    ''' </summary>
    Private Sub ProceedImageLoad()
        RemovePictureButton.Enabled = True
        RefreshTileSelection()
        RefreshPicture(False)
    End Sub


    ''' <summary>
    ''' Shows a message and returns False when the file cannot be read or its size differs from the
    ''' sheet. On success it stores a copy for the current template and records its path.
    ''' </summary>
    Private Function IsBackgroundImageLoaded(filePath As String) As Boolean
        Dim img As Image
        Try
            img = Image.FromFile(filePath)
        Catch ex As Exception
            MessageBox.Show("Impossible to load image. Please try with another picture.", "Error loading image", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        If img Is Nothing Then
            MessageBox.Show("Impossible to load image. Please try with another picture.", "Error loading image", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        If img.Width <> checkerBoardPicture.Width OrElse img.Height <> checkerBoardPicture.Height Then
            MessageBox.Show($"For this template, the file dimensions must be {checkerBoardPicture.Width}×{checkerBoardPicture.Height} pixels. " &
                            "Please use another picture.",
                            "Incorrect picture dimensions", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        backgroundPaths(selectedTemplateKey) = filePath
        ' The copy is kept and the original disposed, which releases the file lock Image.FromFile
        ' holds, so the same file can be chosen as the save target.
        backgroundPictures(selectedTemplateKey) = New Bitmap(img)
        img.Dispose()
        Return True
    End Function
    ''' <summary>
    ''' Only file drops are accepted; any other data shows the no-drop cursor.
    ''' </summary>
    Private Sub ExportPanel_DragEnter(sender As Object, e As DragEventArgs) Handles ExportPanel.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub ExportPanel_DragDrop(sender As Object, e As DragEventArgs) Handles ExportPanel.DragDrop
        If selectedTemplateKey IsNot Nothing AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Only the first dropped file is used.
            Dim fileNames As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            If fileNames.Length > 0 Then
                If IsBackgroundImageLoaded(fileNames(0)) Then
                    ProceedImageLoad()
                End If
            End If
        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    ''' <summary>
    ''' Unchecking keeps the current tile; checking again recomputes it from the background.
    ''' </summary>
    Private Sub AutomaticTileCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AutomaticTileCheckBox.CheckedChanged
        If AutomaticTileCheckBox.Checked Then
            RefreshTileSelection()
            RefreshPicture(False)
        End If
    End Sub

    Private Sub EraseBackgroundCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles EraseBackgroundCheckBox.CheckedChanged
        RefreshPicture(False)
    End Sub

    ''' <summary>
    ''' Converts the click position to a 1-based tile. Example: a click at (70,100) with a 32×48
    ''' template gives Int(2.19)+1 = 3 and Int(2.08)+1 = 3, so tile (3,3). Redraws only when the
    ''' tile changes.
    ''' </summary>
    Private Sub ExportPictureBox_MouseClick(sender As Object, e As MouseEventArgs) Handles ExportPictureBox.MouseClick
        If selectedTemplateKey Is Nothing Then Return
        Dim template As RMXGEN_Template = database.Templates(selectedTemplateKey)
        Dim tileX As Integer = CInt(Int(e.X / template.Dimension.X)) + 1
        Dim tileY As Integer = CInt(Int(e.Y / template.Dimension.Y)) + 1
        If tileX <> selectedTiles(selectedTemplateKey).X OrElse tileY <> selectedTiles(selectedTemplateKey).Y Then
            selectedTiles(selectedTemplateKey) = New RMXGEN_XY(tileX, tileY)
            RefreshPicture(False)
        End If
    End Sub

    ''' <summary>
    ''' The dialog is prefilled with the background's folder and name, if one was loaded. Save
    ''' errors are reported in a message box and do not propagate.
    ''' </summary>
    Private Sub SavePictureButton_Click(sender As Object, e As EventArgs) Handles SavePictureButton.Click
        If selectedTemplateKey Is Nothing Then Return
        Dim initialDirectory As String = ""
        Dim initialFilename As String = ""
        If backgroundPaths.ContainsKey(selectedTemplateKey) AndAlso Not String.IsNullOrEmpty(backgroundPaths(selectedTemplateKey)) Then
            initialDirectory = Path.GetDirectoryName(backgroundPaths(selectedTemplateKey))
            initialFilename = Path.GetFileName(backgroundPaths(selectedTemplateKey))
        End If
        Dim sfd As SaveFileDialog = New SaveFileDialog With {
            .CheckPathExists = True,
            .Filter = "PNG Image (*.png)|*.png",
            .OverwritePrompt = True,
            .Title = "Select picture destination and filename",
            .InitialDirectory = initialDirectory,
            .FileName = initialFilename
        }
        If sfd.ShowDialog() = DialogResult.OK Then
            Try
                exportablePicture.Save(sfd.FileName)
            Catch ex As Exception
                MessageBox.Show($"Impossible to save picture : {ex.Message}", "Error saving image", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Class
