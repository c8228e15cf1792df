' Lets the user place the templates of the selected template configuration on a preview sheet and
' set how many elements each one exports per sheet. Values typed into AvailableTemplateEditTextBox
' are parsed as "x;y" pairs and clamped. They are written into the configuration's Templates
' entry, and then the list view line, the preview and the warnings are refreshed. Adding and
' removing templates go through savedTemplateConfigurationData, which keeps a copy of each removed
' entry per configuration so that a later add can restore it. The preview is repainted from the
' configuration each time, and the mouse handlers share mouseOverPreviewTemplate,
' selectedPreviewTemplate, draggingPreviewTemplate and PreviewTimer.Tag to hover, select and drag
' templates, with a drag running from MouseDown to MouseUp.
Imports Microsoft
Imports Newtonsoft
Imports Serilog

Partial Public Class DatabaseTemplatesForm
    Inherits Form



    ''' <summary>
    ''' Pairs an edit kind string with the list view sub-item it applies to.
    ''' </summary>
    Private Structure EditedItem

        Public editType As String
        Public item As ListViewItem.ListViewSubItem

    End Structure


#Region "Event handlers"


    Private Sub TriggerEditAvailableTemplatePosition()

        If IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected() Then

            Logger.DebugStart("DatabaseTemplatesForm.TriggerEditAvailableTemplatePosition()", False)

            ' Column 1 of the first selected row holds the position. The typed value is read back
            ' from AvailableTemplateEditTextBox by ProcessAvailableTemplatePositionEdition.
            StartAvailableTemplatePositionEdition(AvailableTemplatesListView.SelectedItems(0).SubItems(1))

            Logger.DebugEnd("DatabaseTemplatesForm.TriggerEditAvailableTemplatePosition()", False)

        End If

    End Sub

    Private Sub TriggerEditAvailableTemplateExport()

        If IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected() Then

            Logger.DebugStart("DatabaseTemplatesForm.TriggerEditAvailableTemplateExport()", False)

            ' Column 2 of the first selected row holds the export count, committed later by
            ' ProcessAvailableTemplateExportEdition.
            StartAvailableTemplateExportEdition(AvailableTemplatesListView.SelectedItems(0).SubItems(2))

            Logger.DebugEnd("DatabaseTemplatesForm.TriggerEditAvailableTemplateExport()", False)

        End If

    End Sub

    Private Sub TriggerAutomaticAvailableTemplatePosition()

        If IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected() Then

            Logger.DebugStart("DatabaseTemplatesForm.TriggerAutomaticAvailableTemplatePosition()", False)

            Dim myTemplateConfiguration As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()
            Dim templateKey As String = SelectedAvailableTemplateKey()
            ' Asks for a free spot for the selected template. The position is written into the
            ' configuration before the list line, preview and warnings are refreshed, so each of
            ' them reads the new value.
            Dim automaticPosition As RMXGEN_XY = GetFreeTemplateLocation(myTemplateConfiguration, templateKey, True)
            myTemplateConfiguration.Templates(templateKey).ScreenLocation.X = automaticPosition.X
            myTemplateConfiguration.Templates(templateKey).ScreenLocation.Y = automaticPosition.Y
            hasAnythingChanged = True
            RefreshAvailableTemplateListViewLine(SelectedAvailableTemplateIndex())
            RefreshPreview()
            UpdateWarnings()

            Logger.DebugEnd("DatabaseTemplatesForm.TriggerAutomaticAvailableTemplatePosition()", False)

        End If

    End Sub

#End Region

#Region "Available Template Position Edition"


    Private Sub StartAvailableTemplatePositionEdition(item As ListViewItem.ListViewSubItem)

        Logger.DebugStart("DatabaseTemplatesForm.StartAvailableTemplatePositionEdition()", False)

        ' The column index and the edit kind travel together: 1 with "position" here, and 2 with
        ' "export" in StartAvailableTemplateExportEdition.
        DisplayAvailableTemplateEditionTextBox(item, 1, "position")

        Logger.DebugEnd("DatabaseTemplatesForm.StartAvailableTemplatePositionEdition()", False)

    End Sub


    Private Sub StartAvailableTemplateExportEdition(item As ListViewItem.ListViewSubItem)

        Logger.DebugStart("DatabaseTemplatesForm.StartAvailableTemplatePositionEdition()", False)

        DisplayAvailableTemplateEditionTextBox(item, 2, "export")

        Logger.DebugEnd("DatabaseTemplatesForm.StartAvailableTemplatePositionEdition()", False)

    End Sub


    Private Sub ProcessAvailableTemplatePositionEdition()

        If IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected() Then

            Logger.DebugStart("DatabaseTemplatesForm.ProcessAvailableTemplatePositionEdition()", False)

            Dim myTemplateConfiguration As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()
            Dim templateKey As String = SelectedAvailableTemplateKey()
            ' Trim makes a whitespace-only entry empty, so it gets the empty-value message rather
            ' than the format message.
            Dim newPositionValue As String = Trim(AvailableTemplateEditTextBox.Text)
            If String.IsNullOrEmpty(newPositionValue) Then
                MessageBox.Show("Template position cannot be left empty.", "Incorrect template position", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If IsValidXYFormat(newPositionValue) Then
                    Dim newPosition As RMXGEN_XY = GetXYValuesFromString(newPositionValue)
                    ' Negative coordinates are clamped to zero. For example, "12;-3" is stored as
                    ' X = 12, Y = 0.
                    newPosition.X = Math.Max(0, newPosition.X)
                    newPosition.Y = Math.Max(0, newPosition.Y)

                    myTemplateConfiguration.Templates(templateKey).ScreenLocation.X = newPosition.X
                    myTemplateConfiguration.Templates(templateKey).ScreenLocation.Y = newPosition.Y
                    RefreshAvailableTemplateListViewLine(SelectedAvailableTemplateIndex())
                    hasAnythingChanged = True
                    ' The position changes where the template is drawn, so the preview is
                    ' repainted here. The export edit below skips this step.
                    RefreshPreview()
                    UpdateWarnings()
                Else
                    MessageBox.Show("Template position must follow the format <x>;<y>.", "Incorrect template position format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            Logger.DebugEnd("DatabaseTemplatesForm.ProcessAvailableTemplatePositionEdition()", False)

        End If

    End Sub


    Private Sub ProcessAvailableTemplateExportEdition()

        If IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected() Then

            Logger.DebugStart("DatabaseTemplatesForm.ProcessAvailableTemplateExportEdition()", False)

            Dim myTemplateConfiguration As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()
            Dim templateKey As String = SelectedAvailableTemplateKey()
            Dim newExportValue As String = Trim(AvailableTemplateEditTextBox.Text)

            If String.IsNullOrEmpty(newExportValue) Then
                MessageBox.Show("Template spriteset export count cannot be left empty.", "Incorrect template spriteset export count", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If IsValidXYFormat(newExportValue) Then
                    Dim exportCount As RMXGEN_XY = GetXYValuesFromString(newExportValue)
                    ' Each count is at least 1. For example, "0;3" is stored as 1;3 and "-2;-2" as
                    ' 1;1.
                    exportCount.X = Math.Max(1, exportCount.X)
                    exportCount.Y = Math.Max(1, exportCount.Y)

                    myTemplateConfiguration.Templates(templateKey).ElementsPerSheet.X = exportCount.X
                    myTemplateConfiguration.Templates(templateKey).ElementsPerSheet.Y = exportCount.Y
                    ' Only the list line and the warnings are refreshed; the preview is not
                    ' redrawn for an export count change.
                    RefreshAvailableTemplateListViewLine(SelectedAvailableTemplateIndex())
                    hasAnythingChanged = True
                    UpdateWarnings()
                Else
                    MessageBox.Show("Template spriteset export count must follow the format <nx>;<ny>.", "Incorrect template spriteset export count format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            Logger.DebugEnd("DatabaseTemplatesForm.ProcessAvailableTemplateExportEdition()", False)

        End If

    End Sub

#End Region

#Region "Template configuration-related subs"


    Private Sub ProceedAddTemplateToConfiguration()

        If IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected() Then

            Dim templateConfigurationKey As String = templateConfigurationKeyList(SelectedTemplateConfigurationIndex())
            Dim myTemplateConfiguration As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()
            Dim templateKey As String = SelectedAvailableTemplateKey()
            ' A template removed earlier from this configuration has its last position and export
            ' count kept in savedTemplateConfigurationData, and adding it again restores them.
            If savedTemplateConfigurationData.ContainsKey(templateConfigurationKey) AndAlso savedTemplateConfigurationData(templateConfigurationKey).ContainsKey(templateKey) Then
                ' Clone keeps the stored copy separate from the entry that goes back into the
                ' configuration, so moving the template later does not alter the saved data.
                Dim savedData As RMXGEN_TemplateConfigurationData = savedTemplateConfigurationData(templateConfigurationKey)(templateKey).Clone()
                Dim otherTemplateOverlapping As Boolean = False
                ' The restored rectangle takes its position from the saved data and its size from
                ' the template's Dimension in myTemplates.
                Dim savedRectangle As Rectangle = New Rectangle(savedData.ScreenLocation.X, savedData.ScreenLocation.Y, myTemplates(templateKey).Dimension.X, myTemplates(templateKey).Dimension.Y)
                For Each otherKey As String In myTemplateConfiguration.Templates.Keys()
                    Dim otherRectangle As Rectangle = myTemplateConfiguration.TemplateRectangle(myTemplates, otherKey)
                    ' The flag is OR-ed over every template already in the configuration, so a
                    ' single overlap is enough to relocate the restored template.
                    otherTemplateOverlapping = otherTemplateOverlapping Or AreRectanglesOverlapping(savedRectangle, otherRectangle)
                Next otherKey
                If otherTemplateOverlapping Then
                    Dim newPosition As RMXGEN_XY = GetFreeTemplateLocation(myTemplateConfiguration, templateKey, False)
                    savedData.ScreenLocation.X = newPosition.X
                    savedData.ScreenLocation.Y = newPosition.Y
                End If
                myTemplateConfiguration.Templates.Add(templateKey, savedData)
            Else
                Dim newPosition As RMXGEN_XY = GetFreeTemplateLocation(myTemplateConfiguration, templateKey, False)
                ' A template with no saved data gets a free location and an export count of 1 by
                ' 1.
                Dim newData As New RMXGEN_TemplateConfigurationData(newPosition.X, newPosition.Y, 1, 1)
                myTemplateConfiguration.Templates.Add(templateKey, newData)
            End If
            hasAnythingChanged = True
            ' UpdateAvailableTemplateActions runs after the add, so the actions offered reflect
            ' that the template now belongs to the configuration.
            UpdateAvailableTemplateActions()
            RefreshAvailableTemplateListViewLine(SelectedAvailableTemplateIndex())
            RefreshPreview()
            UpdateWarnings()

        End If

    End Sub


    Private Sub ProceedRemoveTemplateFromConfiguration()

        If IsAnyTemplateConfigurationSelected() And IsAnyAvailableTemplateSelected() Then

            Dim templateConfigurationKey As String = templateConfigurationKeyList(SelectedTemplateConfigurationIndex())
            Dim myTemplateConfiguration As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()
            Dim templateKey As String = SelectedAvailableTemplateKey()
            ' The inner dictionary is created on the first removal from this configuration.
            If Not savedTemplateConfigurationData.ContainsKey(templateConfigurationKey) Then savedTemplateConfigurationData(templateConfigurationKey) = New Dictionary(Of String, RMXGEN_TemplateConfigurationData)
            ' The entry is copied before it is removed. A previously saved copy for the same
            ' template is overwritten, so only the most recent removal is restored.
            savedTemplateConfigurationData(templateConfigurationKey)(templateKey) = myTemplateConfigurations(templateConfigurationKey).Templates(templateKey).Clone()
            myTemplateConfigurations(templateConfigurationKey).Templates.Remove(templateKey)
            hasAnythingChanged = True
            UpdateAvailableTemplateActions()
            RefreshAvailableTemplateListViewLine(SelectedAvailableTemplateIndex())
            RefreshPreview()
            UpdateWarnings()

        End If

    End Sub

#End Region

#Region "Preview Paint"


    Private Sub RefreshPreview()

        ' Refresh invalidates the picture box and repaints it at once, which runs
        ' PreviewPictureBox_Paint.
        PreviewPictureBox.Refresh()

    End Sub


    Private Function GetMouseOverTemplate(location As Point) As String

        If IsAnyTemplateConfigurationSelected() Then

            Dim configuration As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()
            For Each templatePair As KeyValuePair(Of String, RMXGEN_TemplateConfigurationData) In configuration.Templates
                Dim myTemplate As Rectangle = configuration.TemplateRectangle(myTemplates, templatePair.Key)
                ' The test includes the right and bottom edges (<=). For a rectangle at X = 10
                ' with Width = 50, points from 10 to 60 match.
                If location.X >= myTemplate.X And location.X <= myTemplate.X + myTemplate.Width And location.Y >= myTemplate.Y And location.Y <= myTemplate.Y + myTemplate.Height Then
                    ' When rectangles overlap, the first key in the Templates enumeration order
                    ' wins.
                    Return templatePair.Key
                End If
            Next

            Return Nothing

        Else

            Return Nothing

        End If

    End Function


    Private Sub PreviewFillRectangle(g As Graphics, fillColor As Color, rect As Rectangle, Optional opacity As Byte = 255)

        ' The opacity argument replaces the color's own alpha. For example, 128 draws LightBlue at
        ' about half strength.
        Dim myColor As Color = Color.FromArgb(opacity, fillColor.R, fillColor.G, fillColor.B)
        Using myBrush As Brush = New SolidBrush(myColor)
            g.FillRectangle(myBrush, rect)
        End Using

    End Sub


    Private Sub PreviewDrawBorder(g As Graphics, borderColor As Color, rect As Rectangle, delta As Integer)

        Dim borderRectangle As Rectangle
        ' A positive delta shrinks the rectangle on every side and a negative one grows it. For
        ' (10,10,100,50), delta 2 gives (12,12,96,46) and delta -2 gives (8,8,104,54).
        borderRectangle.X = rect.X + delta
        borderRectangle.Y = rect.Y + delta
        borderRectangle.Width = rect.Width - 2 * delta
        borderRectangle.Height = rect.Height - 2 * delta
        Using myBorderBrush As New SolidBrush(borderColor), myPen As Pen = New Pen(myBorderBrush)
            g.DrawRectangle(myPen, borderRectangle)
        End Using

    End Sub


    Private Sub PreviewDrawSingleBorder(g As Graphics, borderColor As Color, rect As Rectangle)

        PreviewDrawBorder(g, borderColor, rect, 0)

    End Sub


    Private Sub PreviewDrawDoubleBorder(g As Graphics, borderColor As Color, fillColor As Color, rect As Rectangle)

        ' Five one-pixel outlines from delta -2 to 2 make a band five pixels wide centred on the
        ' edge: the border color on the outermost and innermost lines, and the fill color on the
        ' three between.
        PreviewDrawBorder(g, borderColor, rect, -2)
        PreviewDrawBorder(g, fillColor, rect, -1)
        PreviewDrawBorder(g, fillColor, rect, 0)
        PreviewDrawBorder(g, fillColor, rect, 1)
        PreviewDrawBorder(g, borderColor, rect, 2)

    End Sub


    Private Sub PreviewDrawText(g As Graphics, text As String, fontColor As Color, rect As Rectangle)

        Dim myStringSize As SizeF = g.MeasureString(text, Me.Font)
        Using myBrush As SolidBrush = New SolidBrush(fontColor)
            ' Centres the caption in the rectangle. With Width = 100 and a 40-pixel-wide string,
            ' the text starts 30 pixels in; text wider than the rectangle gets a negative offset
            ' and spills over both sides.
            Dim drawLocationX As Single = rect.X + (rect.Width - myStringSize.Width) / 2
            Dim drawLocationY As Single = rect.Y + (rect.Height - myStringSize.Height) / 2
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            g.DrawString(text, Me.Font, myBrush, drawLocationX, drawLocationY)
        End Using

    End Sub


    Private Sub PreviewTemplate(g As Graphics, key As String, location As Point)

        Dim myTemplate As RMXGEN_Template = myTemplates(key)
        Dim myRectangle As New Rectangle(location.X, location.Y, myTemplate.Dimension.X, myTemplate.Dimension.Y)
        Dim captionString As String = String.Format("[{0}] {1}", key, myTemplates(key).Name)
        ' The selected template is tinted light salmon and gets the red double border. Other
        ' templates are light blue with a single black border. Under the mouse, either kind gets
        ' an extra translucent black layer.
        If selectedPreviewTemplate = key Then
            PreviewFillRectangle(g, Color.LightSalmon, myRectangle, 128)
            If mouseOverPreviewTemplate IsNot Nothing AndAlso mouseOverPreviewTemplate = key Then
                PreviewFillRectangle(g, Color.Black, myRectangle, 32)
            End If
            PreviewDrawText(g, captionString, Color.Black, myRectangle)
            PreviewDrawDoubleBorder(g, Color.Black, Color.Red, myRectangle)
        Else
            PreviewFillRectangle(g, Color.LightBlue, myRectangle, 128)
            If mouseOverPreviewTemplate IsNot Nothing AndAlso mouseOverPreviewTemplate = key Then
                PreviewFillRectangle(g, Color.Black, myRectangle, 32)
            End If
            PreviewDrawText(g, captionString, Color.Black, myRectangle)
            PreviewDrawSingleBorder(g, Color.Black, myRectangle)
        End If

    End Sub


    Private Sub PreviewPictureBox_Paint(sender As Object, e As PaintEventArgs) Handles PreviewPictureBox.Paint

        If IsAnyTemplateConfigurationSelected() Then

            Dim myTemplateConfiguration As RMXGEN_TemplateConfiguration = SelectedTemplateConfiguration()
            Dim templateConfigurationRectangle As Rectangle = myTemplateConfiguration.Rectangle(myTemplates)
            ' The box is sized to the far edge of the configuration's bounding rectangle plus one
            ' pixel, because DrawRectangle paints its right and bottom line one pixel past Width
            ' and Height.
            PreviewPictureBox.Width = templateConfigurationRectangle.X + templateConfigurationRectangle.Width + 1
            PreviewPictureBox.Height = templateConfigurationRectangle.Y + templateConfigurationRectangle.Height + 1

            Dim g As Graphics = e.Graphics
            For Each templatePair As KeyValuePair(Of String, RMXGEN_TemplateConfigurationData) In myTemplateConfiguration.Templates
                If Not myTemplates.ContainsKey(templatePair.Key) Then
                    ' Error case
                Else
                    ' The selected template is skipped in the loop and painted after it.
                    If templatePair.Key = selectedPreviewTemplate Then
                        ' Draw last to be on top of everything
                    Else
                        PreviewTemplate(g, templatePair.Key, New Point(templatePair.Value.ScreenLocation.X, templatePair.Value.ScreenLocation.Y))
                    End If
                End If
            Next
            ' This checks that the selected key still belongs to the configuration, since it may
            ' have been removed since it was selected.
            If selectedPreviewTemplate IsNot Nothing AndAlso myTemplateConfiguration.Templates.ContainsKey(selectedPreviewTemplate) Then
                PreviewTemplate(g, selectedPreviewTemplate, New Point(myTemplateConfiguration.Templates(selectedPreviewTemplate).ScreenLocation.X, myTemplateConfiguration.Templates(selectedPreviewTemplate).ScreenLocation.Y))
            End If

        End If

    End Sub

#End Region

#Region "Preview Mouse"


    Private Sub PreviewPictureBox_MouseMove(sender As Object, e As MouseEventArgs) Handles PreviewPictureBox.MouseMove

        If IsAnyTemplateConfigurationSelected() Then

            ' A dragged template follows the pointer, never above or left of the sheet.
            If draggingPreviewTemplate IsNot Nothing Then
                Dim grab As Point = DirectCast(PreviewTimer.Tag, Point)
                Dim location As RMXGEN_XY = SelectedTemplateConfiguration().Templates(draggingPreviewTemplate).ScreenLocation
                ' The new position is the pointer minus the grab offset stored at MouseDown. With
                ' an offset of (10,5) and the pointer at (8,40), the template moves to (0,35).
                location.X = Math.Max(0, e.X - grab.X)
                location.Y = Math.Max(0, e.Y - grab.Y)
                hasAnythingChanged = True
                ' While dragging, only the preview is repainted; the list line and warnings wait
                ' until MouseUp.
                RefreshPreview()
            End If

            Dim needsRefresh As Boolean = False
            Dim oldMouseOverPointTemplate As String = mouseOverPreviewTemplate
            mouseOverPreviewTemplate = GetMouseOverTemplate(e.Location)

            ' The hover key is recomputed on every move, but the preview is repainted only when it
            ' changes, including a change to or from no template.
            If oldMouseOverPointTemplate Is Nothing And mouseOverPreviewTemplate IsNot Nothing Then
                RefreshPreview()
            ElseIf oldMouseOverPointTemplate IsNot Nothing And mouseOverPreviewTemplate Is Nothing Then
                RefreshPreview()
            ElseIf oldMouseOverPointTemplate <> mouseOverPreviewTemplate Then
                RefreshPreview()
            ElseIf needsRefresh Then
                RefreshPreview()
            End If

        Else
            ' With no configuration selected, any leftover hover state is cleared and repainted
            ' away.
            If mouseOverPreviewTemplate IsNot Nothing Then
                mouseOverPreviewTemplate = Nothing
                RefreshPreview()
            End If
        End If

    End Sub


    Private Sub PreviewPictureBox_MouseLeave(sender As Object, e As EventArgs) Handles PreviewPictureBox.MouseLeave

        If mouseOverPreviewTemplate IsNot Nothing Then
            ' Leaving the box ends the hover and any drag state together.
            mouseOverPreviewTemplate = Nothing
            PreviewTimer.Stop()
            PreviewTimer.Tag = Nothing
            draggingPreviewTemplate = Nothing
            RefreshPreview()
        End If

    End Sub


    Private Sub PreviewPictureBox_MouseDown(sender As Object, e As MouseEventArgs) Handles PreviewPictureBox.MouseDown

        If IsAnyTemplateConfigurationSelected() Then
            Dim myTemplate As String = GetMouseOverTemplate(e.Location)
            If myTemplate IsNot Nothing Then
                Dim templateIndex As Integer = availableTemplateKeyList.IndexOf(myTemplate)
                ' The Tag holds "refresh" only while the row is selected from code, so code that
                ' reacts to the selection change during that time sees it set.
                AvailableTemplatesListView.Tag = "refresh"
                AvailableTemplatesListView.Items(templateIndex).Selected = True
                AvailableTemplatesListView.Tag = Nothing
                UpdateAvailableTemplateActions()
                ' The template becomes the selection before the context menu opens, so the menu's
                ' actions apply to the template that was clicked.
                selectedPreviewTemplate = myTemplate
                RefreshPreview()
                If e.Button = MouseButtons.Left Then
                    ' Dragging starts here. The timer's Tag keeps where in the template it was
                    ' grabbed, and is cleared with the drag.
                    Dim grabbed As RMXGEN_XY = SelectedTemplateConfiguration().Templates(myTemplate).ScreenLocation
                    draggingPreviewTemplate = myTemplate
                    ' The offset between the pointer and the template's top-left corner is kept,
                    ' so the template does not jump to the pointer when the drag starts.
                    PreviewTimer.Tag = New Point(e.X - grabbed.X, e.Y - grabbed.Y)
                ElseIf e.Button = MouseButtons.Right Then
                    AvailableTemplateContextMenuStrip.Show(Cursor.Position)
                End If
            End If
        End If

    End Sub


    Private Sub PreviewPictureBox_MouseUp(sender As Object, e As MouseEventArgs) Handles PreviewPictureBox.MouseUp
        If draggingPreviewTemplate IsNot Nothing Then
            draggingPreviewTemplate = Nothing
            PreviewTimer.Tag = Nothing
            ' The list line and the warnings are brought up to date once, at the drop, with the
            ' final position.
            RefreshAvailableTemplateListViewLine(SelectedAvailableTemplateIndex())
            UpdateWarnings()
        End If
    End Sub


    Private Sub PreviewTimer_Tick(sender As Object, e As EventArgs) Handles PreviewTimer.Tick
    End Sub


#End Region

End Class
