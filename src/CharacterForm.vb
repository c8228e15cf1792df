''' <summary>
''' Shows the current character's elements as an icon list and lets the user remove an element, open
''' its resource, and nudge its offset or rotation for the selected template or tile.
''' `RefreshCharacter` rebuilds the list from `CharacterHandler.CurrentCharacter`. Each selection
''' change then flows through `ElementsListView_SelectedIndexChanged`, which sets `SelectedElement`,
''' mirrors the index into `MainFormManager` and refreshes the offset panel and related lists.
''' Editing methods call `MainFormManager.ExecuteAction` with the character before changing it, then
''' redraw the offset label and preview. Holding an offset or rotation button is driven by
''' `MouseTimer`, whose `Tag` holds the pressed button, so one press applies a single step while a
''' longer hold keeps repeating it.
''' </summary>
Public Class CharacterForm

    ''' <summary>
    ''' Set to True by `RefreshCharacter` before it rebuilds the list. While True, the selection
    ''' handler runs its full path even with nothing selected, and logs the event as triggered by
    ''' code. The handler resets it to False.
    ''' </summary>
    Private DebugTriggerFlagByCode_ElementsListView As Boolean = False

    ''' <summary>
    ''' Number of timer ticks since the current press, capped at MaxMouseTimerCounter + 1 once a
    ''' repeat has fired. It is reset on each new press.
    ''' </summary>
    Private MouseTimerCounter As Integer = 0
    ''' <summary>
    ''' Number of ticks counted before repeating starts. With 2, ticks one and two only count, and
    ''' the third tick applies the first repeated step.
    ''' </summary>
    Private Const MaxMouseTimerCounter As Integer = 2

    ' Public variables

    Public SelectedElement As RMXGEN_CharacterElement


    ' Constructor method

    Public Sub New()
        InitializeComponent()
    End Sub


    ' Class methods


    ' ----------- -----------
    ' Methods for overall form and character management

    Public Sub SelectLastElement()
        Logger.DebugStart("CharacterForm.SelectLastElement()")
        ' For an empty list the index is -1, so nothing is selected. Otherwise, setting `Selected`
        ' raises the selection handler, which fills `SelectedElement`.
        Dim lastIndex As Integer = ElementsListView.Items.Count - 1
        If lastIndex > -1 Then
            ElementsListView.Items(lastIndex).Selected = True
        End If
        Logger.DebugEnd("CharacterForm.SelectLastElement()")
    End Sub

    ''' <summary>
    ''' Rebuilds the list and image list from the current character. With `keepSelection`, it
    ''' reselects the same index, or the last item if the list got shorter.
    ''' </summary>
    Public Sub RefreshCharacter(Optional keepSelection As Boolean = False)

        Logger.DebugStart("CharacterForm.RefreshCharacter(keepSelection=" & keepSelection & ")")

        ' Retrieve index for keeping selection if asked
        Dim index As Integer = -1
        ' Captured before `Items.Clear`, which empties `SelectedIndices`.
        If ElementsListView.SelectedIndices.Count > 0 Then
            index = ElementsListView.SelectedIndices(0)
        End If

        ' Init and clear
        DebugTriggerFlagByCode_ElementsListView = True
        ' Selection state is cleared before `RefreshOffsetDisplay`, so the offset controls are
        ' disabled while the list is empty.
        SelectedElement = Nothing
        MainFormManager.SelectedCharacterElementIndex = -1
        UpdateElementActionsState(False)
        RefreshOffsetDisplay()
        ElementsListView.BeginUpdate()
        ElementsListView.Items.Clear()
        ' Items refer to their icons by resource name, so the image list is emptied together with
        ' the items.
        ElementsImageList.Images.Clear()

        ' Fill list blindly
        If CharacterHandler.CurrentCharacter IsNot Nothing Then

            Dim elements As List(Of RMXGEN_CharacterElement) = CharacterHandler.CurrentCharacter.Elements

            For Each element As RMXGEN_CharacterElement In CharacterHandler.CurrentCharacter.Elements

                Dim item As ListViewItem = ElementsListView.Items.Add("", element.Resource.Name)
                item.Tag = element
                item.ToolTipText = element.Resource.Name
                ElementsImageList.Images.Add(element.Resource.Name, element.Resource.Icon)

            Next
        End If

        ' End list filling
        ElementsListView.EndUpdate()

        ' Restore selection if asked
        If keepSelection Then
            ' Example: with index 3 selected and the rebuilt list holding 2 items, item 1 (the
            ' last) is selected instead. With an empty list nothing is selected.
            If index > -1 Then

                If ElementsListView.Items.Count > index Then

                    ' If item still exists with the same index, restore selection
                    ElementsListView.Items(index).Selected = True
                    UpdateElementActionsState(True)

                ElseIf ElementsListView.Items.Count > 0 Then

                    ' If item doesn't exists, try to restore with the last item if it exists
                    ElementsListView.Items(ElementsListView.Items.Count - 1).Selected = True
                    UpdateElementActionsState(True)

                End If
            End If
        End If

        Logger.DebugEnd("CharacterForm.RefreshCharacter()")

    End Sub

    Private Sub ElementsListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ElementsListView.SelectedIndexChanged
        ' A user-driven deselection only disables the element actions and returns.
        ' `SelectedElement`, the stored index and the other panels are left untouched.
        If Not DebugTriggerFlagByCode_ElementsListView AndAlso ElementsListView.SelectedItems.Count = 0 Then
            UpdateElementActionsState(False)
            Exit Sub
        End If
        Logger.DebugStartHandler("CharacterForm.ElementsListView_SelectedIndexChanged()", DebugTriggerFlagByCode_ElementsListView)
        If ElementsListView.SelectedItems.Count > 0 Then
            ' The index is mirrored into `MainFormManager` so the rest of the program can follow
            ' the selected element.
            MainFormManager.SelectedCharacterElementIndex = ElementsListView.SelectedIndices(0)
            SelectedElement = CType(ElementsListView.SelectedItems(0).Tag, RMXGEN_CharacterElement)
            UpdateElementActionsState(True)
            ' Runs only when an element is selected. Deselection skips it.
            MainFormManager.SelectElementRelatedCategoryPart()
        Else
            MainFormManager.SelectedCharacterElementIndex = -1
            SelectedElement = Nothing
            UpdateElementActionsState(False)
        End If
        ' Runs for selection and deselection alike, so the offset panel, gradient mask list and
        ' color selection always follow the current element.
        RefreshOffsetDisplay()
        MainFormManager.RefreshGradientMaskColorList()
        MainFormManager.DeselectColorList()
        Logger.DebugEndHandler("CharacterForm.ElementsListView_SelectedIndexChange()", DebugTriggerFlagByCode_ElementsListView)
        ' Later events count as user-driven until the next `RefreshCharacter` sets the flag again.
        DebugTriggerFlagByCode_ElementsListView = False
    End Sub

    ''' <summary>
    ''' Negative or out-of-range indexes are ignored. A valid index raises the selection handler,
    ''' which does the rest.
    ''' </summary>
    Public Sub SelectCharacterElement(index As Integer)
        Logger.DebugStart("CharacterForm.SelectCharacterElement()")
        If index > -1 Then
            If ElementsListView.Items.Count > index Then
                ElementsListView.Items(index).Selected = True
            End If
        End If
        Logger.DebugEnd("CharacterForm.SelectCharacterElement()")
    End Sub

    Private Sub RemoveElementButton_Click(sender As Object, e As EventArgs) Handles RemoveElementButton.Click
        Logger.DebugStartHandler("CharacterForm.RemoveElementButton_Click()")
        RemoveElement()
        Logger.DebugEndHandler("CharacterForm.RemoveElementButton_Click()")
    End Sub

    Private Sub RemoveElement()
        If SelectedElement IsNot Nothing Then
            Logger.DebugStart("CharacterForm.RemoveElement()")

            ' Taken before the list is rebuilt, since the rebuild clears the selection.
            Dim previousIndex As Integer = ElementsListView.SelectedIndices(0)

            ' Called with the character before the element is removed from it.
            MainFormManager.ExecuteAction(CharacterHandler.CurrentCharacter)
            CharacterHandler.CurrentCharacter.RemoveElement(SelectedElement)
            SelectedElement = Nothing
            MainFormManager.SelectedCharacterElementIndex = -1
            ' Called without `keepSelection`, because the selection is restored below from
            ' `previousIndex`.
            RefreshCharacter()

            ' Processes pending window messages before the item is reselected.
            Application.DoEvents()
            ' Example: removing item 2 of 3 leaves 2 items, so index 2 no longer exists and item 1
            ' is selected. Removing the only item leaves nothing to select, so the actions are
            ' disabled.
            If ElementsListView.Items.Count > previousIndex Then
                ElementsListView.Items(previousIndex).Selected = True
            ElseIf ElementsListView.Items.Count > 0 Then
                ElementsListView.Items(previousIndex - 1).Selected = True
            Else
                UpdateElementActionsState(False)
            End If

            RefreshOffsetDisplay()
            MainFormManager.RefreshPreview()
            MainFormManager.ColorForm.RefreshMaskColorList()

            Logger.DebugEnd("CharacterForm.RemoveElement()")
        End If
    End Sub

    Private Sub ShowCreditsButton_Click(sender As Object, e As EventArgs) Handles ShowCreditsButton.Click
        Logger.DebugStartHandler("CharacterForm.ShowCreditsButton_Click()")
        ' Opens a modal dialog owned by the main form, showing the character's credits and notes,
        ' and disposes it once the dialog closes.
        Dim form As New CreditsForm(CharacterHandler.CurrentCharacter.Credits, CharacterHandler.CurrentCharacter.Notes)
        form.ShowDialog(MainFormManager.MainForm)
        form.Dispose()
        Logger.DebugEndHandler("CharacterForm.ShowCreditsButton_Click()")
    End Sub

    ''' <summary>
    ''' Only visibility is set here. Whether the rotation buttons are enabled is decided by
    ''' `RefreshOffsetDisplay`.
    ''' </summary>
    Public Sub UpdateRotateButtonVisibility(state As Boolean)
        Logger.DebugStart("CharacterForm.UpdateRotateButtonVisibility(state=" & state & ")")
        RotationLeftButton.Visible = state
        RotationRightButton.Visible = state
        Logger.DebugEnd("CharacterForm.UpdateRotateButtonVisibility(state=" & state & ")")
    End Sub

    ''' <summary>
    ''' Enables or disables the button and the three menu entries that need a selected element, all
    ''' together.
    ''' </summary>
    Public Sub UpdateElementActionsState(state As Boolean)
        Logger.DebugStart("CharacterForm.UpdateElementActionsState(state=" & state & ")")
        RemoveElementButton.Enabled = state
        DeleteElementToolStripMenuItem.Enabled = state
        BrowseResourceDirectoryToolStripMenuItem.Enabled = state
        EditResourceToolStripMenuItem.Enabled = state
        Logger.DebugEnd("CharacterForm.UpdateElementActionsState(state=" & state & ")")
    End Sub

    ''' <summary>
    ''' Offsets are shown only when an element, a non-empty template key and a tile are all present;
    ''' the tile is required even outside tile editing. In every other case the label is hidden and
    ''' all six offset and rotation buttons are disabled.
    ''' </summary>
    Public Sub RefreshOffsetDisplay()
        Logger.DebugStart("CharacterForm.RefreshOffsetDisplay()")

        Dim showOffsets As Boolean = False
        Dim templateKey As String = MainFormManager.SelectedTemplateKey
        Dim tile As RMXGEN_XY = MainFormManager.SelectedTile

        If SelectedElement IsNot Nothing AndAlso
        Not String.IsNullOrEmpty(templateKey) AndAlso tile IsNot Nothing Then

            ' Tile editing shows the base offset together with the tile's own offset and rotation.
            ' Otherwise only the template offset is shown.
            If MainFormManager.TileEdition Then
                RefreshOffsetDisplayTileMode(templateKey, tile)

            Else
                RefreshOffsetDisplayTemplateMode(templateKey)
            End If

            showOffsets = True
        End If

        ' Set specific for others things than tile edit and element template edit
        OffsetLabel.Visible = showOffsets
        OffsetLeftButton.Enabled = showOffsets
        OffsetRightButton.Enabled = showOffsets
        OffsetUpButton.Enabled = showOffsets
        OffsetDownButton.Enabled = showOffsets
        RotationLeftButton.Enabled = showOffsets
        RotationRightButton.Enabled = showOffsets

        Logger.DebugEnd("CharacterForm.RefreshOffsetDisplay()")
    End Sub

    Public Sub RefreshOffsetDisplayTemplateMode(templateKey As String)
        Logger.DebugStart("CharacterForm.RefreshOffsetDisplayTemplateMode()")

        ' Title
        If Program.database.Templates.ContainsKey(templateKey) Then
            ' The title falls back to the raw key when the database has no template for it.
            OffsetGroupBox.Text = "Offsets - " & Program.database.Templates(templateKey).Name
        Else
            OffsetGroupBox.Text = "Offsets - " & templateKey
        End If

        'Offset label
        OffsetLabel.Text = "X : " & SelectedElement.Offsets(templateKey).X & vbCrLf & "Y : " & SelectedElement.Offsets(templateKey).Y

        Logger.DebugEnd("CharacterForm.RefreshOffsetDisplayTemplateMode()")
    End Sub

    ''' <summary>
    ''' Shows the template offset followed by the tile's signed extra offset, and the tile's
    ''' rotation. Tile data is looked up under a key of the form "X,Y".
    ''' </summary>
    Public Sub RefreshOffsetDisplayTileMode(templateKey As String, tile As RMXGEN_XY)
        Logger.DebugStart("CharacterForm.RefreshOffsetDisplayTileMode()")

        ' Template name
        Dim templateDisplayName As String = If(
            Program.database.Templates.ContainsKey(templateKey),
            Program.database.Templates(templateKey).Name,
            templateKey
        )

        ' Title
        OffsetGroupBox.Text = "Offsets - " & templateDisplayName & " - Tile (" & tile.X & "," & tile.Y & ")"

        'Offset label
        Dim tileKey As String = tile.X & "," & tile.Y

        'Compute displayed values
        Dim xDisplay As String = SelectedElement.Offsets(templateKey).X.ToString()
        ' Example: a base X of 4 with a tile offset of -3 shows "4 - 3", a tile offset of 2 shows
        ' "4 + 2", and 0 shows just "4".
        Dim tileOffsetX As Integer = SelectedElement.TileOffsets(templateKey)(tileKey).X
        If tileOffsetX > 0 Then
            xDisplay = xDisplay & " + " & tileOffsetX
        ElseIf tileOffsetX < 0 Then
            xDisplay = xDisplay & " - " & Math.Abs(tileOffsetX)
        End If

        Dim yDisplay As String = SelectedElement.Offsets(templateKey).Y.ToString()
        Dim tileOffsetY As Integer = SelectedElement.TileOffsets(templateKey)(tileKey).Y
        If tileOffsetY > 0 Then
            yDisplay = yDisplay & " + " & tileOffsetY
        ElseIf tileOffsetY < 0 Then
            yDisplay = yDisplay & " - " & Math.Abs(tileOffsetY)
        End If

        ' Rotation stored for this template and tile, shown in degrees.
        Dim rotationAngle As Integer = SelectedElement.TileRotation(templateKey)(tileKey)

        OffsetLabel.Text = "X : " & xDisplay & vbCrLf & "Y : " & yDisplay & vbCrLf & "Rotate : " & rotationAngle & "°"

        Logger.DebugEnd("CharacterForm.RefreshOffsetDisplayTileMode()")
    End Sub

    Private Sub OffsetRotationButton_MouseDown(sender As Object, e As MouseEventArgs) Handles OffsetUpButton.MouseDown, OffsetRightButton.MouseDown, OffsetLeftButton.MouseDown, OffsetDownButton.MouseDown, RotationLeftButton.MouseDown, RotationRightButton.MouseDown
        Logger.DebugStartHandler("CharacterForm.OffsetRotationButton_MouseDown(" & DirectCast(sender, Button).Name & ")")
        ' A `Nothing` `Tag` means no press is active, so pressing a second button while one is
        ' held is ignored. The `Tag` keeps the pressed button for
        ' `ProceedOffsetRotationButtonEffect`.
        If MouseTimer.Tag Is Nothing Then
            MouseTimerCounter = 0
            MouseTimer.Tag = sender
            MouseTimer.Start()
        End If
        Logger.DebugEndHandler("CharacterForm.OffsetRotationButton_MouseDown(" & DirectCast(sender, Button).Name & ")")
    End Sub

    Private Sub OffsetRotationButton_MouseUp(sender As Object, e As MouseEventArgs) Handles OffsetUpButton.MouseUp, OffsetRightButton.MouseUp, OffsetLeftButton.MouseUp, OffsetDownButton.MouseUp, RotationLeftButton.MouseUp, RotationRightButton.MouseUp
        Logger.DebugStartHandler("CharacterForm.OffsetRotationButton_MouseUp(" & DirectCast(sender, Button).Name & ")")

        ' A release before any repeat has fired counts as a single click and
        ' applies exactly one step. Once the timer has started repeating, the release adds
        ' nothing.
        If MouseTimerCounter <= MaxMouseTimerCounter Then
            ProceedOffsetRotationButtonEffect()
        End If

        ' Stopping the timer and clearing the `Tag` lets the next press start a fresh count.
        MouseTimer.Stop()
        MouseTimer.Tag = Nothing

        Logger.DebugEndHandler("CharacterForm.OffsetRotationButton_MouseUp(" & DirectCast(sender, Button).Name & ")")
    End Sub

    Private Sub MouseTimer_Tick(sender As Object, e As EventArgs) Handles MouseTimer.Tick
        Logger.DebugStartHandler("MouseTimer_Tick()", True)

        ' Example: after a press, the first tick sets the counter to 1 and the second to 2. The
        ' third tick sets it to 3 and applies a step, as does every later tick. A release after
        ' the third tick therefore adds no extra step.
        If MouseTimerCounter < MaxMouseTimerCounter Then
            MouseTimerCounter += 1

        Else
            MouseTimerCounter = MaxMouseTimerCounter + 1
            ProceedOffsetRotationButtonEffect()
        End If

        Logger.DebugEndHandler("MouseTimer_Tick()", True)
    End Sub

    Private Sub ProceedOffsetRotationButtonEffect()
        Logger.DebugStart("ProceedOffsetRotationButtonEffect()")

        ' Chooses the action from the `Name` of the button stored in `MouseTimer.Tag`. Any other
        ' name does nothing.
        Select Case DirectCast(MouseTimer.Tag, Button).Name

            Case "OffsetLeftButton"
                ChangeOffset(-1, 0)

            Case "OffsetRightButton"
                ChangeOffset(1, 0)

            ' Up is negative Y and down is positive Y.
            Case "OffsetUpButton"
                ChangeOffset(0, -1)

            Case "OffsetDownButton"
                ChangeOffset(0, 1)

            Case "RotationLeftButton"
                ' Each step rotates by 5 degrees.
                ChangeRotation(-5)

            Case "RotationRightButton"
                ChangeRotation(5)

        End Select

        Logger.DebugEnd("ProceedOffsetRotationButtonEffect()")
    End Sub

    ''' <summary>
    ''' Does nothing unless the selected template key exists in the database.
    ''' </summary>
    Private Sub ChangeOffset(x As Integer, y As Integer)
        Logger.DebugStart("ChangeOffset(x=" & x & ",y=" & y & ")")

        If MainFormManager.SelectedTemplateKey IsNot Nothing AndAlso ' Can be very empty
        Program.database.Templates.ContainsKey(MainFormManager.SelectedTemplateKey) Then

            MainFormManager.ExecuteAction(CharacterHandler.CurrentCharacter)

            ' Outside tile editing, the template-level offset changes. In tile editing, the
            ' selected tile's own offset changes instead.
            If Not MainFormManager.TileEdition Then


                SelectedElement.ChangeOffset(
                    MainFormManager.SelectedTemplateKey,
                    New RMXGEN_XY(x, y)
                )

            ElseIf MainFormManager.SelectedTile IsNot Nothing Then

                SelectedElement.ChangeTileOffset(
                    MainFormManager.SelectedTemplateKey,
                    MainFormManager.SelectedTile,
                    New RMXGEN_XY(x, y)
                )

            Else

                ' Reached only in tile editing with no tile selected. No offset is changed, though
                ' the displays are still refreshed below.
                Logger.Warn("No selected tile for edition.")

            End If

            RefreshOffsetDisplay()
            MainFormManager.RefreshPreview()
        End If

        Logger.DebugEnd("ChangeOffset(x=" & x & ",y=" & y & ")")
    End Sub

    ''' <summary>
    ''' Rotation is stored per tile only, so a selected tile is required whether or not tile editing
    ''' is on.
    ''' </summary>
    Private Sub ChangeRotation(deltaAngle As Integer)
        Logger.DebugStart("ChangeRotation(deltaAngle=" & deltaAngle & ")")

        If MainFormManager.SelectedTemplateKey IsNot Nothing AndAlso ' Can be very empty
        MainFormManager.SelectedTile IsNot Nothing AndAlso
        Program.database.Templates.ContainsKey(MainFormManager.SelectedTemplateKey) Then

            MainFormManager.ExecuteAction(CharacterHandler.CurrentCharacter)

            SelectedElement.ChangeTileRotation(
                MainFormManager.SelectedTemplateKey,
                MainFormManager.SelectedTile,
                deltaAngle
            )

            RefreshOffsetDisplay()
            MainFormManager.RefreshPreview()
        End If

        Logger.DebugEnd("ChangeRotation(deltaAngle=" & deltaAngle & ")")
    End Sub

    Private Sub DeleteElementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteElementToolStripMenuItem.Click
        Logger.DebugStartHandler("CharacterForm.DeleteElementToolStripMenuItem_Click()")
        RemoveElement()
        Logger.DebugEndHandler("CharacterForm.DeleteElementToolStripMenuItem_Click()")
    End Sub

    Private Sub BrowseResourceDirectoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BrowseResourceDirectoryToolStripMenuItem.Click
        Logger.DebugStartHandler("CharacterForm.BrowseResourceDirectoryToolStripMenuItem_Click()")
        If SelectedElement IsNot Nothing Then
            Dim databaseResourceDirectoryPath As String = Program.database.ResourceDirectory
            Dim elementResourceDirectoryName As String = SelectedElement.Resource.Name
            ' The element's directory is the database resource directory combined with the
            ' resource name. Explorer is opened there only if that directory exists; otherwise a
            ' warning box is shown.
            Dim resourcePath As String = System.IO.Path.Combine(databaseResourceDirectoryPath, elementResourceDirectoryName)
            If System.IO.Directory.Exists(resourcePath) Then
                Process.Start("explorer.exe", resourcePath)
            Else
                MessageBox.Show(
                    "Impossible to open resource directory, as it doesn't exist.",
                    "Impossible to open resource directory",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning
                )
            End If


        End If
        Logger.DebugEndHandler("CharacterForm.BrowseResourceDirectoryToolStripMenuItem_Click()")
    End Sub

    Private Sub EditResourceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditResourceToolStripMenuItem.Click
        Logger.DebugStartHandler("CharacterForm.EditResourceToolStripMenuItem_Click()")

        ' Opens the resources dialog, modal to the main form, on the selected element's resource,
        ' and disposes it once the dialog closes.
        Dim form As New DatabaseResourcesForm(SelectedElement.Resource.Name)
        form.ShowDialog(MainFormManager.MainForm)
        form.Dispose()

        Logger.DebugEndHandler("CharacterForm.EditResourceToolStripMenuItem_Click()")
    End Sub
End Class
