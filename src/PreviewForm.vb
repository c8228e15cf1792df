' Builds and shows a zoomable preview of the selected template configuration, and turns clicks on
' that preview into template and tile selection. RefreshPreview is the single render path:
' GetPreviewStandardImage composes the character's template pictures at their screen locations,
' GetPreviewZoomedImage scales that result, and the scaled image is drawn over a cached
' checkerboard before going into the picture box. Zoomed images are cached per zoom level, so
' zoom-only refreshes can skip recomposition; any full refresh empties that cache first. All zoom
' controls share zoomLevel, which is clamped to 0.5–2 and rounded to two decimals so equal levels
' match as cache keys.
Imports System.Drawing.Text

Public Class PreviewForm
    ''' <summary>
    ''' Set only while SetupTemplateConfigurations fills the combo box, so the SelectedIndexChanged
    ''' handler can report that the change came from code; the handler resets it.
    ''' </summary>
    Private DebugTriggerFlagByCode_TemplateConfigurationComboBox As Boolean = False
    ''' <summary>
    ''' Holds the dictionary keys in the same order as the combo box items, so index i here names
    ''' the configuration shown at combo index i.
    ''' </summary>
    Public templateConfigurationKeyList As New List(Of String)
    ''' <summary>
    ''' Reused for as long as the requested size stays the same; GetPreviewCheckboardImage owns and
    ''' disposes it.
    ''' </summary>
    Dim checkerBoardPicture As Bitmap
    ''' <summary>
    ''' Scale factor where 1 means 100 %; the zoom handlers keep it between 0.5 and 2.
    ''' </summary>
    Dim zoomLevel As Double
    ''' <summary>
    ''' Owns the zoomed bitmaps it holds: RefreshPreview disposes them on a full refresh and never
    ''' disposes an image taken from here.
    ''' </summary>
    Dim zoomCache As New Dictionary(Of Double, Bitmap)
    ''' <summary>
    ''' True while UpdateZoomControls sets the track bar, so ZoomTrackBar_Scroll ignores that
    ''' change.
    ''' </summary>
    Dim isZooming As Boolean

    Private Sub PreviewForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        DebugStartHandler("PreviewForm.PreviewForm_Load", True)
        ' Background comes from the chosen colour scheme; the state below starts the form with no
        ' checkerboard at 100 % zoom.
        PreviewPanel.BackColor = ColorScheme.ColorSchemeData("PreviewBackColor", chosenColorScheme)
        checkerBoardPicture = Nothing
        zoomLevel = 1
        isZooming = False
        DebugEndHandler("PreviewForm.PreviewForm_Load", True)
    End Sub

    ''' <summary>
    ''' Keys and items are added in the same loop so both lists keep matching indices; selecting
    ''' index 0 raises SelectedIndexChanged, which refreshes the preview unless the GUI is locked.
    ''' </summary>
    Public Sub SetupTemplateConfigurations()
        DebugStart("PreviewForm.SetupTemplateConfigurations()", False)
        DebugTriggerFlagByCode_TemplateConfigurationComboBox = True
        TemplateConfigurationComboBox.BeginUpdate()
        TemplateConfigurationComboBox.Items.Clear()
        templateConfigurationKeyList.Clear()
        For Each kvp As KeyValuePair(Of String, RMXGEN_TemplateConfiguration) In database.TemplateConfigurations
            templateConfigurationKeyList.Add(kvp.Key)
            TemplateConfigurationComboBox.Items.Add(kvp.Value)
        Next
        TemplateConfigurationComboBox.EndUpdate()
        If TemplateConfigurationComboBox.Items.Count > 0 Then
            TemplateConfigurationComboBox.SelectedIndex = 0
        End If
        DebugEnd("PreviewForm.SetupTemplateConfigurations()", False)
    End Sub

    Private Function CheckerBoardNeedsRefreshing(width As Integer, height As Integer) As Boolean
        DebugStart($"PreviewForm.CheckerBoardNeedsRefreshing(width={width},height={height})", False)
        Dim output As Boolean = False
        ' Rebuild when there is no checkerboard yet or when either dimension differs from the
        ' request.
        output = checkerBoardPicture Is Nothing OrElse checkerBoardPicture.Width <> width OrElse checkerBoardPicture.Height <> height
        DebugEnd($"PreviewForm.CheckerBoardNeedsRefreshing(width={width},height={height}) -> {output}", False)
        Return output
    End Function

    ''' <summary>
    ''' With zoomOnly False the cache is emptied and the preview is recomposed from the current
    ''' data; with True a cached image for the current zoom level is reused if one exists.
    ''' </summary>
    Public Sub RefreshPreview(Optional zoomOnly As Boolean = False)
        DebugStart($"PreviewForm.RefreshPreview(zoomOnly={zoomOnly})", False)
        If Not zoomOnly Then
            Debug("Clearing zoomCache pictures")
            For Each pic In zoomCache.Values
                pic.Dispose()
            Next
            zoomCache.Clear()
            zoomCache = New Dictionary(Of Double, Bitmap)
        End If
        Dim zoomedImage As Bitmap
        Dim returnedImage As Bitmap
        Dim finalImage As Bitmap
        ' After either branch the image for zoomLevel is in the cache and is owned by it, so
        ' zoomedImage must not be disposed here.
        If zoomOnly AndAlso zoomCache.ContainsKey(zoomLevel) Then
            Debug("Getting stored zoomCache picture")
            zoomedImage = zoomCache(zoomLevel)
        Else
            returnedImage = GetPreviewStandardImage()
            zoomedImage = GetPreviewZoomedImage(returnedImage)
            returnedImage.Dispose()
            If Not zoomCache.ContainsKey(zoomLevel) Then zoomCache.Add(zoomLevel, zoomedImage)
        End If
        ' Copies the shared checkerboard so drawing onto it leaves the cached checkerboard
        ' untouched.
        finalImage = New Bitmap(GetPreviewCheckboardImage(zoomedImage.Width, zoomedImage.Height))
        Using g As Graphics = Graphics.FromImage(finalImage)
            g.DrawImage(zoomedImage, New Point(0, 0))
        End Using
        ' The new image is assigned before the old one is disposed, so the picture box never holds
        ' a disposed image.
        Dim oldImage As Image = PreviewPictureBox.Image
        PreviewPictureBox.Image = finalImage
        If oldImage IsNot Nothing Then oldImage.Dispose()
        DebugEnd($"PreviewForm.RefreshPreview(zoomOnly={zoomOnly})", False)
    End Sub

    ''' <summary>
    ''' Returns a 1×1 bitmap when nothing is selected, and a blank bitmap of full size when there is
    ''' no character preview, so callers always get a bitmap they must dispose.
    ''' </summary>
    Public Function GetPreviewStandardImage() As Bitmap
        DebugStart("PreviewForm.GetPreviewStandardImage()", False)
        If TemplateConfigurationComboBox.SelectedIndex = -1 Then
            Debug("No template configuration selected. No image.")
            DebugEnd("PreviewForm.GetPreviewStandardImage()", False)
            Return New Bitmap(1, 1)
        End If
        Dim rmxgen_TemplateConfiguration As RMXGEN_TemplateConfiguration = TemplateConfigurationComboBox.SelectedItem

        Dim imageBounds As Rectangle = rmxgen_TemplateConfiguration.Rectangle(database.Templates)
        ' The size adds the offset to the extent so the bitmap reaches from (0,0) to the far
        ' corner: bounds at (10,20) sized 100×50 give a 110×70 image.
        Dim returnedImage As New Bitmap(imageBounds.X + imageBounds.Width, imageBounds.Y + imageBounds.Height)
        If characterPreview Is Nothing Then
            DebugEnd("PreviewForm.GetPreviewStandardImage()", False)
            Return returnedImage
        End If

        Using g As Graphics = Graphics.FromImage(returnedImage)
            For Each kvp As KeyValuePair(Of String, RMXGEN_TemplateConfigurationData) In rmxgen_TemplateConfiguration.Templates
                Dim templatePicture = characterPreview.TemplatePicture(kvp.Key)
                ' The selected template gets its highlight before its picture is drawn, so the
                ' highlight shows through transparent pixels.
                If kvp.Key = SelectedTemplateKey Then
                    If TileEdition Then
                        Using tileBackBrush As New SolidBrush(Color.FromArgb(192, 192, 192, 255))
                        Dim tileSize As RMXGEN_XY = database.Templates(kvp.Key).TileSize()
                        ' SelectedTile is 1-based, so tile (2,3) with a 32×48 tile size is offset
                        ' by (32,96) inside the template.
                        Dim tileXOffset As Integer = (SelectedTile.X - 1) * tileSize.X
                        Dim tileYOffset As Integer = (SelectedTile.Y - 1) * tileSize.Y
                        g.FillRectangle(tileBackBrush, New Rectangle(kvp.Value.ScreenLocation.X + tileXOffset, kvp.Value.ScreenLocation.Y + tileYOffset, tileSize.X, tileSize.Y))
                        End Using
                    Else
                        Using backBrush As New SolidBrush(Color.FromArgb(128, 255, 192, 192))
                        g.FillRectangle(backBrush, New Rectangle(kvp.Value.ScreenLocation.X, kvp.Value.ScreenLocation.Y, templatePicture.Width, templatePicture.Height))
                        End Using
                    End If
                End If
                g.DrawImageUnscaled(templatePicture, kvp.Value.ScreenLocation.ToPoint())
            Next
        End Using
        DebugEnd("PreviewForm.GetPreviewStandardImage()", False)
        Return returnedImage
    End Function

    Public Function GetPreviewZoomedImage(standardImage As Bitmap) As Bitmap
        DebugStart("PreviewForm.GetPreviewZoomedImage()", False)
        ' Int floors the scaled size and Math.Max keeps each side at least 1 pixel: a 75-pixel
        ' width at zoom 0.55 gives 41.
        Dim targetWidth As Integer = Math.Max(1, Int(standardImage.Width * zoomLevel))
        Dim targetHeight As Integer = Math.Max(1, Int(standardImage.Height * zoomLevel))
        Dim returnedImage As New Bitmap(targetWidth, targetHeight)
        Using g As Graphics = Graphics.FromImage(returnedImage)
            ' At exactly 1 the image is copied at its origin; any other level is resampled
            ' bilinearly into the target rectangle.
            If zoomLevel <> 1 Then
                g.InterpolationMode = Drawing2D.InterpolationMode.Bilinear
                g.DrawImage(standardImage, New Rectangle(0, 0, targetWidth, targetHeight), New Rectangle(0, 0, standardImage.Width, standardImage.Height), GraphicsUnit.Pixel)
            Else
                g.DrawImage(standardImage, New Point(0, 0))
            End If
        End Using
        DebugEnd("PreviewForm.GetPreviewZoomedImage()", False)
        Return returnedImage
    End Function

    ''' <summary>
    ''' The returned bitmap stays owned by this form and is replaced on the next size change, so
    ''' callers must copy it rather than keep or dispose it.
    ''' </summary>
    Public Function GetPreviewCheckboardImage(width As Integer, height As Integer) As Bitmap
        DebugStart($"PreviewForm.GetPreviewCheckboardImage(width={width},height={height})", False)
        If CheckerBoardNeedsRefreshing(width, height) Then
            If checkerBoardPicture IsNot Nothing Then checkerBoardPicture.Dispose()
            checkerBoardPicture = ImageProcessor.CheckerBoard(width, height, Color.White, Color.LightGray, 16)
        End If
        DebugEnd($"PreviewForm.GetPreviewCheckboardImage(width={width},height={height})", False)
        Return checkerBoardPicture
    End Function

    Private Sub PreviewPanel_MouseWheel(sender As Object, e As MouseEventArgs) Handles PreviewPanel.MouseWheel
        ' Zoom by wheel only while Ctrl is held and the pointer is over the panel; the sign of
        ' e.Delta chooses the direction.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If PreviewPanel.ClientRectangle.Contains(PreviewPanel.PointToClient(MousePosition)) Then
                DebugStartHandler("PreviewForm.PreviewPanel_MouseWheel(CtrlKeyDown)", False)
                ChangeZoom(e.Delta)
                DebugEndHandler("PreviewForm.PreviewPanel_MouseWheel(CtrlKeyDown)", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Steps by 0.05, clamps to 0.5–2 and rounds to two decimals so repeated steps give exact keys
    ''' for zoomCache. At 2.00 a further step clamps back to 2.00, so nothing is re-rendered, but
    ''' the controls are still synced.
    ''' </summary>
    Private Sub ChangeZoom(delta As Integer)
        DebugStart($"PreviewForm.ChangeZoom(delta={delta})", False)
        Dim oldZoomLevel As Double = zoomLevel
        If delta > 0 Then
            zoomLevel += 0.05
        Else
            zoomLevel -= 0.05
        End If
        zoomLevel = Math.Round(Math.Max(0.5, Math.Min(zoomLevel, 2)), 2)
        If zoomLevel <> oldZoomLevel Then
            Debug($"Zoom has changed from {oldZoomLevel} to {zoomLevel}.")
            RefreshPreview(True)
        End If
        UpdateZoomControls()
        DebugEnd($"PreviewForm.ChangeZoom(delta={delta})", False)
    End Sub

    Private Sub UpdateZoomControls()
        DebugStart("PreviewForm.UpdateZoomControls()", False)
        isZooming = True
        ' Int truncates, so the track bar and label show whole percentages of zoomLevel.
        ZoomTrackBar.Value = Int(zoomLevel * 100)
        ZoomLevelLabel.Text = $"{ZoomTrackBar.Value} %"
        isZooming = False
        DebugEnd("PreviewForm.UpdateZoomControls()", False)
    End Sub

    ''' <summary>
    ''' Stores the index in SelectedTemplateConfigurationIndex and updates the tooltips. A valid
    ''' selection also refreshes the preview unless the GUI is locked; index -1 clears every
    ''' tooltip.
    ''' </summary>
    Private Sub TemplateConfigurationComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TemplateConfigurationComboBox.SelectedIndexChanged
        DebugStartHandler("PreviewForm.TemplateConfigurationComboBox_SelectedIndexChanged()", DebugTriggerFlagByCode_TemplateConfigurationComboBox)
        SelectedTemplateConfigurationIndex = TemplateConfigurationComboBox.SelectedIndex
        If TemplateConfigurationComboBox.SelectedIndex > -1 Then
            Dim selectedTemplateConfiguration As RMXGEN_TemplateConfiguration = TemplateConfigurationComboBox.SelectedItem
            TemplateConfigurationToolTip.SetToolTip(TemplateConfigurationLabel, selectedTemplateConfiguration.Description)
            TemplateConfigurationToolTip.SetToolTip(TemplateConfigurationComboBox, selectedTemplateConfiguration.Description)
            If Not GuiLocked Then RefreshPreview()
        Else
            TemplateConfigurationToolTip.RemoveAll()
        End If
        DebugEndHandler("PreviewForm.TemplateConfigurationComboBox_SelectedIndexChanged()", DebugTriggerFlagByCode_TemplateConfigurationComboBox)
        DebugTriggerFlagByCode_TemplateConfigurationComboBox = False
    End Sub

    ''' <summary>
    ''' Owner-drawn items show only the configuration's Name, vertically centred; a negative index
    ''' means there is no item to draw.
    ''' </summary>
    Private Sub TemplateConfigurationComboBox_DrawItem(sender As Object, e As DrawItemEventArgs) Handles TemplateConfigurationComboBox.DrawItem
        Dim combo As ComboBox = CType(sender, ComboBox)
        If e.Index < 0 Then
            Exit Sub
        End If
        Dim rmxgen_TemplateConfiguration As RMXGEN_TemplateConfiguration = CType(combo.Items(e.Index), RMXGEN_TemplateConfiguration)
        e.DrawBackground()
        Using foreBrush As SolidBrush = New SolidBrush(e.ForeColor)
            Using sf As StringFormat = New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Near
            e.Graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
            e.Graphics.DrawString(rmxgen_TemplateConfiguration.Name, e.Font, foreBrush, e.Bounds, sf)
            End Using
        End Using
        e.DrawFocusRectangle()
    End Sub

    Private Sub ZoomTrackBar_Scroll(sender As Object, e As EventArgs) Handles ZoomTrackBar.Scroll
        If isZooming Then Exit Sub
        DebugStartHandler("PreviewForm.ZoomTrackBar_Scroll()", False)
        Dim oldZoomLevel As Double = zoomLevel
        ' Maps the track bar's percentage back to a factor, e.g. 135 becomes 1.35, and re-renders
        ' only when the level actually changed.
        zoomLevel = Math.Round((ZoomTrackBar.Value / 100), 2)
        ZoomLevelLabel.Text = $"{ZoomTrackBar.Value} %"
        If zoomLevel <> oldZoomLevel Then RefreshPreview(True)
        DebugEndHandler("PreviewForm.ZoomTrackBar_Scroll()", False)
    End Sub

    ''' <summary>
    ''' Same clamp and rounding as ChangeZoom, but with a step of 0.1.
    ''' </summary>
    Private Sub ZoomInButton_Click(sender As Object, e As EventArgs) Handles ZoomInButton.Click
        DebugStartHandler("PreviewForm.ZoomInButton_Click()", False)
        Dim oldZoomLevel As Double = zoomLevel
        zoomLevel += 0.1
        zoomLevel = Math.Round(Math.Max(0.5, Math.Min(zoomLevel, 2)), 2)
        If zoomLevel <> oldZoomLevel Then RefreshPreview(True)
        UpdateZoomControls()
        DebugEndHandler("PreviewForm.ZoomInButton_Click()", False)
    End Sub

    Private Sub ZoomOutButton_Click(sender As Object, e As EventArgs) Handles ZoomOutButton.Click
        DebugStartHandler("PreviewForm.ZoomOutButton_Click()", False)
        Dim oldZoomLevel As Double = zoomLevel
        zoomLevel -= 0.1
        zoomLevel = Math.Round(Math.Max(0.5, Math.Min(zoomLevel, 2)), 2)
        If zoomLevel <> oldZoomLevel Then RefreshPreview(True)
        UpdateZoomControls()
        DebugEndHandler("PreviewForm.ZoomOutButton_Click()", False)
    End Sub

    Private Sub ResetZoomButton_Click(sender As Object, e As EventArgs) Handles ResetZoomButton.Click
        DebugStartHandler("PreviewForm.ResetZoomButton_Click()", False)
        ' UpdateZoomControls runs before the render so the track bar and label already show 100 %.
        If zoomLevel <> 1 Then
            zoomLevel = 1
            UpdateZoomControls()
            RefreshPreview(True)
        End If
        DebugEndHandler("PreviewForm.ResetZoomButton_Click()", False)
    End Sub

    ''' <summary>
    ''' Captures the selected template key and a copy of the tile first, because the selection calls
    ''' below may change SelectedTile in place; the preview is then recomposed only if either one
    ''' changed.
    ''' </summary>
    Private Sub PreviewPictureBox_MouseClick(sender As Object, e As MouseEventArgs) Handles PreviewPictureBox.MouseClick
        DebugStartHandler("PreviewForm.PreviewPictureBox_MouseClick()", False)
        Dim oldTemplateKey As String = SelectedTemplateKey
        Dim oldTile As New RMXGEN_XY(SelectedTile.X, SelectedTile.Y)
        If TemplateConfigurationComboBox.SelectedIndex > -1 Then
            ' Dividing by zoomLevel maps the click back to unzoomed preview coordinates: a click
            ' at x=150 at zoom 1.5 gives 100.
            Dim x As Integer = e.X / zoomLevel
            Dim y As Integer = e.Y / zoomLevel
            Debug($"Click on coordinates {x},{y}")
            PreviewPictureBox_TemplateSelection(x, y)
            If TileEdition Then
                PreviewPictureBox_TileSelection(x, y)
            Else
                ' Outside tile edition the stored tile is clamped down to the newly selected
                ' template's tile count so it stays in range.
                Dim template As RMXGEN_Template = database.Template(SelectedTemplateKey)
                SelectedTile.X = Math.Min(SelectedTile.X, template.Tiles.X)
                SelectedTile.Y = Math.Min(SelectedTile.Y, template.Tiles.Y)
            End If
            If SelectedTemplateKey <> oldTemplateKey OrElse oldTile.X <> SelectedTile.X OrElse oldTile.Y <> SelectedTile.Y Then RefreshPreview()
            ' A right click opens the export menu only when some template is selected.
            If e.Button = MouseButtons.Right Then
                If SelectedTemplateKey <> "" Then
                    ExportContextMenuStrip.Show(Cursor.Position)
                End If
            End If
        End If
        DebugEndHandler("PreviewForm.PreviewPictureBox_MouseClick()", False)
    End Sub

    ''' <summary>
    ''' Skips the template that is already selected, so a click on overlapping templates moves to
    ''' another one; the first other template whose bounds contain the point wins.
    ''' </summary>
    Private Sub PreviewPictureBox_TemplateSelection(x As Integer, y As Integer)
        DebugStart("PreviewForm.PreviewPictureBox_TemplateSelection()", False)
        Dim preselectedTemplateKey As String = SelectedTemplateKey
        Dim rmxgen_TemplateConfiguration As RMXGEN_TemplateConfiguration = TemplateConfigurationComboBox.SelectedItem
        For Each templateKey As String In rmxgen_TemplateConfiguration.Templates.Keys
            If templateKey = preselectedTemplateKey Then Continue For
            Dim dimension As RMXGEN_XY = database.Templates(templateKey).Dimension
            Dim location As RMXGEN_XY = rmxgen_TemplateConfiguration.Templates(templateKey).ScreenLocation
            ' Bounds are inclusive on both edges, so a point on the far edge still counts as
            ' inside.
            If x >= location.X AndAlso x <= location.X + dimension.X AndAlso y >= location.Y AndAlso y <= location.Y + dimension.Y Then
                SetSelectedTemplateKey(templateKey, Not TileEdition)
                Exit For
            End If
        Next
        DebugEnd("PreviewForm.PreviewPictureBox_TemplateSelection()", False)
    End Sub

    ''' <summary>
    ''' Converts the point to coordinates relative to the selected template and then to a 1-based
    ''' tile index, clamped to the template's tile grid.
    ''' </summary>
    Private Sub PreviewPictureBox_TileSelection(x As Integer, y As Integer)
        DebugStart("PreviewForm.PreviewPictureBox_TileSelection()", False)
        Dim preselectedTemplateKey As String = SelectedTemplateKey
        Dim template As RMXGEN_Template = database.Template(preselectedTemplateKey)
        Dim rmxgen_TemplateConfiguration As RMXGEN_TemplateConfiguration = TemplateConfigurationComboBox.SelectedItem
        Dim relX As Integer = x - rmxgen_TemplateConfiguration.Templates(preselectedTemplateKey).ScreenLocation.X
        Dim relY As Integer = y - rmxgen_TemplateConfiguration.Templates(preselectedTemplateKey).ScreenLocation.Y
        Debug($"Coordinates inside template {preselectedTemplateKey} : {relX};{relY}")
        Dim tileSize As RMXGEN_XY = template.TileSize()
        ' Int floors, so relX 70 with a 32-pixel tile gives tile 3, and a point left of the
        ' template gives 0, which the clamp below raises to 1.
        Dim tileX As Integer = 1 + Int(relX / tileSize.X)
        Dim tileY As Integer = 1 + Int(relY / tileSize.Y)
        tileX = Math.Max(1, Math.Min(tileX, template.Tiles.X))
        tileY = Math.Max(1, Math.Min(tileY, template.Tiles.Y))
        SetSelectedTile(tileX, tileY, True)
        DebugEnd("PreviewForm.PreviewPictureBox_TileSelection()", False)
    End Sub

    Private Sub PreviewPanel_DragEnter(sender As Object, e As DragEventArgs) Handles PreviewPanel.DragEnter
        DebugStartHandler("PreviewForm.PreviewPanel_DragEnter()", False)
        ' Only organized resources are accepted, as a copy; all other data is refused.
        If e.Data.GetDataPresent(GetType(RMXGEN_OrganizedResource)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
        DebugEndHandler("PreviewForm.PreviewPanel_DragEnter()", False)
    End Sub

    Private Sub PreviewPanel_DragDrop(sender As Object, e As DragEventArgs) Handles PreviewPanel.DragDrop
        DebugStartHandler("PreviewForm.PreviewPanel_DragDrop()", False)
        ' The drop is passed on to the elements form's AddElement; e.Data is not read here.
        MainFormManager.ElementsForm.AddElement()
        DebugEndHandler("PreviewForm.PreviewPanel_DragDrop()", False)
    End Sub

    Private Sub TileEditionCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles TileEditionCheckBox.CheckedChanged
        DebugStartHandler("PreviewForm.TileEditionCheckBox_CheckedChanged()", False)
        ' Acts only on a real change of mode; it then updates the rotate button's visibility and
        ' the offset display, and refreshes the preview through MainFormManager.
        If TileEdition <> TileEditionCheckBox.Checked Then
            TileEdition = TileEditionCheckBox.Checked
            UpdateRotateButtonVisibility()
            RefreshOffsetDisplay()
            MainFormManager.RefreshPreview()
        End If
        DebugEndHandler("PreviewForm.TileEditionCheckBox_CheckedChanged()", False)
    End Sub

    Private Sub ExportPicturesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportPicturesToolStripMenuItem.Click
        ' Opens a modal dialog owned by the main form with the selected configuration key and
        ' template key.
        Dim exportPicturesForm As New ExportPicturesForm(SelectedConfigurationKey(), SelectedTemplateKey)
        exportPicturesForm.ShowDialog(MainFormManager.MainForm)
    End Sub
End Class
