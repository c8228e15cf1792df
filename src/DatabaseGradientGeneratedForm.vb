' Edits a gradient made of color points keyed by index 0 to 255, drawn as markers over a rendered
' strip in GradientPictureBox. Every edit goes to temporaryGradient, while originalGradient stays
' as the copy that Discard restores. Apply calls the parent form's UpdateManualGradient, and the
' Apply button's enabled state doubles as the modified flag. Mouse, menu and numeric input all set
' selectedPoint or cursorPoint, and the editing methods change Data and then call
' RefreshGradient(True) to rebuild the picture and the parent's preview. A drag runs through
' MouseDown, AllowDraggingTimer, MouseMove and MouseUp in that order, and the move or clone is
' committed only on release.
Imports System.Drawing.Drawing2D

Public Class DatabaseGradientGeneratedForm

    ''' <summary>
    ''' Parent form that is told to refresh its preview on every full rebuild and to take the
    ''' gradient on apply or mode switch.
    ''' </summary>
    Private parentGradientForm As DatabaseGradientsForm
    ''' <summary>
    ''' Clone left untouched so DiscardChangesButton_Click can restore it; only New and
    ''' RefreshWithNewGradient replace it.
    ''' </summary>
    Private originalGradient As RMXGEN_Gradient
    ''' <summary>
    ''' Working copy that every edit mutates; its Data keys are the point indices (0 to 255), each
    ''' mapped to that point's color.
    ''' </summary>
    Public temporaryGradient As RMXGEN_Gradient

    Private originalPicture As Bitmap
    ''' <summary>
    ''' Bitmap shown in the picture box; RefreshGradient disposes it as soon as it builds a
    ''' replacement, so no other holder may keep using it.
    ''' </summary>
    Private currentPicture As Bitmap

    ''' <summary>
    ''' Per-index colors, rebuilt together with the picture in RefreshGradient(True).
    ''' </summary>
    Private currentColorArray As List(Of RMXGEN_Color)

    ''' <summary>
    ''' Key of the highlighted point, or -1 when nothing is selected; editing, moving, removing and
    ''' neighbour navigation all act on it.
    ''' </summary>
    Private selectedPoint As Integer

    ''' <summary>
    ''' Index chosen by the last right-click (clamped to 0..255) or left double-click; it is the
    ''' target for AddNewPoint, the anchor for InsertEquidistantPoint and the reference RemovePoint
    ''' uses to choose the next selection; -1 until first set.
    ''' </summary>
    Private cursorPoint As Integer

    ''' <summary>
    ''' Drag state: draggingAllowed becomes True only when AllowDraggingTimer ticks, the start index
    ''' is fixed at that tick and the end index follows the mouse; both indices are -1 while no drag
    ''' is active, and MouseUp resets all four fields.
    ''' </summary>
    Private draggingAllowed As Boolean = False
    Private draggingStartIndex As Integer = -1
    Private draggingEndIndex As Integer = -1
    Private isDraggingCloning As Boolean = False

    ''' <summary>
    ''' Set by MouseEnter and MouseLeave so the key handlers only show the clone cursor while the
    ''' pointer is over the gradient.
    ''' </summary>
    Private insidePictureBox As Boolean = False

    ''' <summary>
    ''' Guard raised while code itself writes SelectedIndexNumericUpDown, so its TextChanged handler
    ''' does not treat the write as a user request to move the point.
    ''' </summary>
    Private autoTextIndexRefresh As Boolean = False

    ''' <summary>
    ''' Both gradient fields are separate clones of the argument, so edits never reach the caller's
    ''' object and Discard always has an unmodified copy; the picture box itself is first filled by
    ''' the Load handler.
    ''' </summary>
    Public Sub New(parentForm As DatabaseGradientsForm, gradientColor As RMXGEN_Gradient)
        Logger.DebugStart("DatabaseGradientGeneratedForm.New()", False)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        parentGradientForm = parentForm
        originalGradient = gradientColor.Clone
        temporaryGradient = gradientColor.Clone
        originalPicture = gradientColor.Picture(35)
        currentPicture = New Bitmap(originalPicture)
        selectedPoint = -1
        cursorPoint = -1
        Logger.DebugEnd("DatabaseGradientGeneratedForm.New()", False)
    End Sub

    ''' <summary>
    ''' Swaps in another gradient, clears the selection and cursor, then redraws and resyncs the
    ''' index box and neighbour buttons; any unsaved edits in temporaryGradient are dropped without
    ''' a prompt.
    ''' </summary>
    Public Sub RefreshWithNewGradient(gradientColor As RMXGEN_Gradient)
        originalGradient = gradientColor.Clone
        temporaryGradient = gradientColor.Clone()
        originalPicture = gradientColor.Picture(35)
        currentPicture = New Bitmap(originalPicture)
        selectedPoint = -1
        cursorPoint = -1
        RefreshGradient(True)
        UpdateSelectedIndexPositionInfo()
        UpdateSelectPointButtons()
    End Sub

#Region "Form functions"
    Private Sub DatabaseGradientGeneratedForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Logger.DebugStartHandler("DatabaseGradientGeneratedForm.DatabaseGradientGeneratedForm_Load()", False)
        ' There is no selection yet, so UpdateSelectedIndexPositionInfo empties and disables the
        ' index box before the first full render.
        autoTextIndexRefresh = False
        UpdateSelectedIndexPositionInfo()
        RefreshGradient(True)
        Logger.DebugEndHandler("DatabaseGradientGeneratedForm.DatabaseGradientGeneratedForm_Load()", False)
    End Sub

    ''' <summary>
    ''' With True, rebuilds the color array and bitmap from temporaryGradient and asks the parent to
    ''' refresh its preview; with False it only assigns the existing picture again, which makes the
    ''' PictureBox invalidate so the markers drawn in GradientPictureBox_Paint reflect a new
    ''' selection or drag target.
    ''' </summary>
    Private Sub RefreshGradient(refreshGradientPicture As Boolean)
        Logger.DebugStart($"RefreshGradient.New(refreshGradientPicture={refreshGradientPicture})", False)
        Dim oldPicture As Bitmap = currentPicture
        If refreshGradientPicture Then
            currentColorArray = temporaryGradient.ColorArray()
            currentPicture = temporaryGradient.Picture(35)
            parentGradientForm.RefreshPreview()
        End If
        GradientPictureBox.Image = currentPicture
        ' The old bitmap is disposed only after the picture box holds the new one; with False both
        ' references point to the same object, so nothing is disposed.
        If oldPicture IsNot currentPicture Then oldPicture.Dispose()
        Logger.DebugEnd($"RefreshGradient.New(refreshGradientPicture={refreshGradientPicture})", False)
    End Sub

    ''' <summary>
    ''' Maps each key to a pixel with the same width/256 ratio that RealX inverts; for example, a
    ''' 512-pixel-wide box puts key 100 at x = 200, vertically centered. The selected point gets
    ''' red, white and red rings beneath the standard black-and-white marker.
    ''' </summary>
    Private Sub GradientPictureBox_Paint(sender As Object, e As PaintEventArgs) Handles GradientPictureBox.Paint
        Logger.DebugStartHandler("DatabaseGradientGeneratedForm.GradientPictureBox_Paint()", True)
        For Each couple As KeyValuePair(Of Byte, RMXGEN_Color) In temporaryGradient.Data
            Dim ratio As Double = GradientPictureBox.Width / 256
            Dim x As Integer = CInt(Int(couple.Key * ratio))
            Dim y As Integer = CInt(Int(GradientPictureBox.Height / 2))
            e.Graphics.InterpolationMode = InterpolationMode.HighQualityBilinear
            If couple.Key = selectedPoint Then
                DrawPoint(e.Graphics, x, y, Brushes.Red, 11)
                DrawPoint(e.Graphics, x, y, Brushes.White, 10)
                DrawPoint(e.Graphics, x, y, Brushes.Red, 9)
                DrawPoint(e.Graphics, x, y, Brushes.Black, 7)
                DrawPoint(e.Graphics, x, y, Brushes.White, 5)
            Else
                DrawPoint(e.Graphics, x, y, Brushes.Black, 7)
                DrawPoint(e.Graphics, x, y, Brushes.White, 5)
            End If
        Next
        ' While a drag has a target different from its start, a half-transparent marker previews
        ' where the point will land; the Using block disposes the temporary brushes after drawing.
        If draggingStartIndex > -1 And draggingEndIndex > -1 And draggingStartIndex <> draggingEndIndex Then
            Dim ratio As Double = GradientPictureBox.Width / 256
            Dim y As Integer = CInt(Int(GradientPictureBox.Height / 2))
            Dim x1 As Integer = CInt(Int(draggingEndIndex * ratio))
            Using blackBrush As New SolidBrush(Color.FromArgb(128, Color.Black)), whiteBrush As New SolidBrush(Color.FromArgb(128, Color.White))
                DrawPoint(e.Graphics, x1, y, blackBrush, 7)
                DrawPoint(e.Graphics, x1, y, whiteBrush, 5)
            End Using
        End If
        Logger.DebugEndHandler("DatabaseGradientGeneratedForm.GradientPictureBox_Paint()", True)
    End Sub

    Private Sub DrawPoint(g As Graphics, x As Integer, y As Integer, brush As Brush, radius As Integer)
        ' Builds the bounding square of a circle centered on (x, y); callers stack decreasing
        ' radii to produce concentric rings.
        Dim rect As New Rectangle(x - radius, y - radius, radius * 2, radius * 2)
        g.FillEllipse(brush, rect)
    End Sub

    ''' <summary>
    ''' Selects the nearest point within radius index units, or clears the selection to -1 when none
    ''' is that close, then syncs the index box and neighbour buttons.
    ''' </summary>
    Private Sub SelectClosestPoint(x As Integer, radius As Integer)
        Logger.DebugStart($"DatabaseGradientGeneratedForm.SelectClosestPoint(x={x}, radius={radius})", False)
        selectedPoint = GetClosestPoint(x, radius)
        UpdateSelectedIndexPositionInfo()
        UpdateSelectPointButtons()
        Logger.DebugEnd($"DatabaseGradientGeneratedForm.SelectClosestPoint(x={x}, radius={radius})", False)
    End Sub

    ''' <summary>
    ''' Finds the largest key at or below x and the smallest key at or above x, then returns the
    ''' nearer one if it lies within radius, else -1. The defaults 0 and 255 may not be keys, hence
    ''' the ContainsKey checks. Right wins only when strictly nearer, so a tie picks the left point.
    ''' Example: keys 0, 100, 255 with x = 90 and radius 10 give left 0 and right 100; 90 &gt; 10 so
    ''' right is chosen, and 10 &lt;= 10 returns 100, while radius 5 would return -1.
    ''' </summary>
    Private Function GetClosestPoint(x As Integer, radius As Integer) As Integer
        Logger.DebugStart($"DatabaseGradientGeneratedForm.GetClosestPoint(x={x}, radius={radius})", False)
        Dim closestPoint As Integer = -1
        Dim closestLeftPoint As Byte = 0
        Dim closestrightPoint As Byte = 255
        Dim cleanTable As List(Of Byte) = temporaryGradient.Data.Keys.ToList
        cleanTable.Sort()
        ' Ascending pass: the last key not above x is kept, i.e. the largest such key.
        For Each t As Byte In cleanTable
            If x >= t Then
                closestLeftPoint = t
            End If
        Next
        ' Descending pass: the last key not below x is kept, i.e. the smallest such key.
        cleanTable.Reverse()
        For Each t As Byte In cleanTable
            If x <= t Then
                closestrightPoint = t
            End If
        Next
        Dim hasLeft As Boolean = temporaryGradient.Data.ContainsKey(closestLeftPoint)
        Dim hasRight As Boolean = temporaryGradient.Data.ContainsKey(closestrightPoint)
        If hasRight AndAlso (Not hasLeft OrElse x - closestLeftPoint > closestrightPoint - x) Then
            If closestrightPoint - x <= radius Then
                closestPoint = closestrightPoint
            End If
        ElseIf hasLeft Then
            If x - closestLeftPoint <= radius Then
                closestPoint = closestLeftPoint
            End If
        End If
        Logger.DebugEnd($"DatabaseGradientGeneratedForm.GetClosestPoint(x={x}, radius={radius}) -> {closestPoint}", False)
        Return closestPoint
    End Function
    ''' <summary>
    ''' Converts a pixel position to an index by dividing by width/256 and truncating; for example,
    ''' 300 px in a 512 px box gives 150. The result is not clamped and can fall outside 0 to 255 at
    ''' or beyond the box edges.
    ''' </summary>
    Private Function RealX(x As Integer) As Integer
        Dim ratio As Double = GradientPictureBox.Width / 256
        Return CInt(Int(x / ratio))
    End Function

    ''' <summary>
    ''' A right-click selects the nearest point within 10 indices, records the clamped cursor index
    ''' and enables each context menu item from the current state before showing the menu at the
    ''' pointer.
    ''' </summary>
    Private Sub GradientPictureBox_MouseClick(sender As Object, e As MouseEventArgs) Handles GradientPictureBox.MouseClick
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseClick(e.Button={e.Button}, e.X={e.X})", False)
        Dim x As Integer = RealX(e.X)
        If e.Button = MouseButtons.Right Then
            SelectClosestPoint(x, 10)
            RefreshGradient(False)
            ' Radius 0 only matches a point sitting exactly on the clicked index; adding or
            ' inserting is refused there, and also when all 256 indices are already used.
            Dim closestExactPoint As Integer = GetClosestPoint(x, 0)
            cursorPoint = Math.Max(0, Math.Min(x, 255))
            AddNewPointToolStripMenuItem.Text = $"Add new point at index {cursorPoint}"
            AddNewPointToolStripMenuItem.Enabled = temporaryGradient.Data.Count < 256 And closestExactPoint = -1
            EditSelectedPointToolStripMenuItem.Enabled = selectedPoint > -1
            ' Removal needs more than two points, so this menu never reduces a gradient below two
            ' points.
            RemoveSelectedPointToolStripMenuItem.Enabled = temporaryGradient.Data.Count > 2 And selectedPoint > -1

            ' The menu text shows the neighbouring key on each side of the cursor, with 0 or 255
            ' appearing when no key lies on that side.
            Dim p1 As Integer = GetClosestLeftIndex(cursorPoint)
            Dim p2 As Integer = GetClosestRightIndex(cursorPoint)
            InsertPointBetweenToolStripMenuItem.Text = $"Insert new point between index {p1} and {p2}"
            InsertPointBetweenToolStripMenuItem.Enabled = temporaryGradient.Data.Count < 256 And closestExactPoint = -1
            GradientContextMenuStrip.Show(Cursor.Position)
        End If
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseClick(e.Button={e.Button}, e.X={e.X})", False)
    End Sub

    ''' <summary>
    ''' MouseDown has already run SelectClosestPoint for this click, so selectedPoint reflects it. A
    ''' left double-click on a point opens the color dialog; elsewhere it adds a point at the
    ''' clicked index, or with Ctrl or Alt held it inserts one halfway between the neighbouring
    ''' points.
    ''' </summary>
    Private Sub GradientPictureBox_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GradientPictureBox.MouseDoubleClick
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseDoubleClick(e.Button={e.Button}, e.X={e.X})", False)
        Dim x As Integer = RealX(e.X)
        If e.Button = MouseButtons.Left Then
            If selectedPoint <> -1 Then
                EditPointColor()
            Else
                cursorPoint = x
                If My.Computer.Keyboard.CtrlKeyDown OrElse My.Computer.Keyboard.AltKeyDown Then
                    InsertEquidistantPoint()
                Else
                    AddNewPoint()
                End If
            End If
        End If
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseDoubleClick(e.Button={e.Button}, e.X={e.X})", False)
    End Sub

    ''' <summary>
    ''' A left press selects the nearest point within 10 indices and records whether Ctrl or Alt is
    ''' down. If a point is selected and a free index exists, the timer is started and the drag
    ''' becomes active only when it ticks, so a click released before then moves nothing.
    ''' </summary>
    Private Sub GradientPictureBox_MouseDown(sender As Object, e As MouseEventArgs) Handles GradientPictureBox.MouseDown
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseDown(e.Button={e.Button}, e.X={e.X})", False)
        If e.Button = MouseButtons.Left Then
            Dim x As Integer = RealX(e.X)
            SelectClosestPoint(x, 10)
            RefreshGradient(False)

            isDraggingCloning = My.Computer.Keyboard.CtrlKeyDown = True OrElse My.Computer.Keyboard.AltKeyDown = True

            If selectedPoint > -1 And temporaryGradient.Data.Count < 256 Then
                draggingAllowed = False
                AllowDraggingTimer.Start()
            End If
        End If
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseDown(e.Button={e.Button}, e.X={e.X})", False)
    End Sub

    ''' <summary>
    ''' Stops a pending drag timer and commits a drag whose target differs from its start, as a
    ''' clone or a move depending on the last Ctrl/Alt state. All drag state is then reset and the
    ''' picture fully rebuilt, even after a plain click.
    ''' </summary>
    Private Sub GradientPictureBox_MouseUp(sender As Object, e As MouseEventArgs) Handles GradientPictureBox.MouseUp
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseUp(e.Button={e.Button}, e.X={e.X})", False)
        AllowDraggingTimer.Stop()
        If draggingStartIndex > -1 And draggingEndIndex > -1 And draggingStartIndex <> draggingEndIndex Then
            If isDraggingCloning Then
                ClonePoint(draggingStartIndex, draggingEndIndex)
            Else
                MovePoint(draggingStartIndex, draggingEndIndex)
            End If
        End If
        draggingStartIndex = -1
        draggingEndIndex = -1
        draggingAllowed = False
        isDraggingCloning = False
        Cursor = Cursors.Default
        UpdateSelectedIndexPositionInfo()
        UpdateSelectPointButtons()
        RefreshGradient(True)
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseUp(e.Button={e.Button}, e.X={e.X})", False)
    End Sub

    ''' <summary>
    ''' The index is clamped to 0 to 255 for the readout and the drag target, because RealX can
    ''' leave that range at the box edges. Ctrl/Alt is re-read on every move, so pressing or
    ''' releasing it mid-drag switches between clone and move before release.
    ''' </summary>
    Private Sub GradientPictureBox_MouseMove(sender As Object, e As MouseEventArgs) Handles GradientPictureBox.MouseMove
        Dim x As Integer = Math.Max(0, Math.Min(255, RealX(e.X)))
        IndexLabel.Text = x
        If e.Button = MouseButtons.Left And draggingStartIndex > -1 And draggingAllowed Then
            isDraggingCloning = My.Computer.Keyboard.CtrlKeyDown = True OrElse My.Computer.Keyboard.AltKeyDown = True
            If isDraggingCloning Then
                Cursor = Cursors.Cross
            Else
                Cursor = Cursors.Hand
            End If
            draggingEndIndex = x
            RefreshGradient(False)
        End If
    End Sub

    ''' <summary>
    ''' Requires selectedPoint to be a key of Data. The dialog opens at the point's current color;
    ''' only OK replaces that color and marks the gradient modified, while the rebuild runs either
    ''' way.
    ''' </summary>
    Private Sub EditPointColor()
        Logger.DebugStart("DatabaseGradientGeneratedForm.EditPointColor()", False)
        IndexLabel.Text = "---"
        Using colorDialog1 As New ColorDialog() With {
            .AllowFullOpen = True,
            .Color = temporaryGradient.Data(selectedPoint).ToColor,
            .FullOpen = True
        }
        If colorDialog1.ShowDialog = DialogResult.OK Then
            Logger.Debug($"Selected color : ({colorDialog1.Color.R},{colorDialog1.Color.G},{colorDialog1.Color.B}")
            ApplyChangesButton.Enabled = True
            DiscardChangesButton.Enabled = True
            temporaryGradient.Data(selectedPoint) = New RMXGEN_Color(colorDialog1.Color)
        End If
        End Using
        RefreshGradient(True)
        Logger.DebugEnd("DatabaseGradientGeneratedForm.EditPointColor()", False)
    End Sub

    ''' <summary>
    ''' Writes the selection into the index box under the autoTextIndexRefresh guard, so the write
    ''' does not trigger a move. The box is disabled with no selection, and also when all 256
    ''' indices are taken, because a moved point would have no free index to land on.
    ''' </summary>
    Private Sub UpdateSelectedIndexPositionInfo()
        Logger.DebugStart("DatabaseGradientGeneratedForm.UpdateSelectedIndexPositionInfo()", False)
        autoTextIndexRefresh = True
        If selectedPoint = -1 Then
            SelectedIndexNumericUpDown.Text = ""
            SelectedIndexNumericUpDown.Enabled = False
        Else
            SelectedIndexNumericUpDown.Value = CType(selectedPoint, Decimal)
            SelectedIndexNumericUpDown.Enabled = temporaryGradient.Data.Count < 256
        End If
        autoTextIndexRefresh = False
        Logger.DebugEnd("DatabaseGradientGeneratedForm.UpdateSelectedIndexPositionInfo()", False)
    End Sub

    ''' <summary>
    ''' Each neighbour button is enabled only when a key exists on that side; the ContainsKey checks
    ''' are needed because GetClosestLeftIndex and GetClosestRightIndex fall back to 0 or 255, which
    ''' may not be keys.
    ''' </summary>
    Private Sub UpdateSelectPointButtons()
        Logger.DebugStart("DatabaseGradientGeneratedForm.UpdateSelectPointButtons()", False)
        If selectedPoint = -1 Then
            SelectLeftPointButton.Enabled = False
            SelectRightPointButton.Enabled = False
        Else
            If selectedPoint > 0 Then
                Dim index As Byte = GetClosestLeftIndex(selectedPoint)
                SelectLeftPointButton.Enabled = temporaryGradient.Data.ContainsKey(index)
            Else
                SelectLeftPointButton.Enabled = False
            End If
            If selectedPoint < 255 Then
                Dim index As Byte = GetClosestRightIndex(selectedPoint)
                SelectRightPointButton.Enabled = temporaryGradient.Data.ContainsKey(index)
            Else
                SelectRightPointButton.Enabled = False
            End If
        End If
        Logger.DebugEnd("DatabaseGradientGeneratedForm.UpdateSelectPointButtons()", False)
    End Sub

    ''' <summary>
    ''' Searches outward from index, testing the left candidate before the right at each distance,
    ''' so ties go left; candidates are clamped to 0 and 255, so the edge index repeats once the
    ''' search passes it. Example: with keys 49 to 52 and index 50, distance 1 tests 49 and 51 (both
    ''' taken) and distance 2 returns the free 48. Returns 0 when every index is taken.
    ''' </summary>
    Private Function GetClosestAvailableIndex(index As Byte) As Byte
        Logger.DebugStart($"DatabaseGradientGeneratedForm.GetClosestAvailableIndex(index={index})", False)
        For c As Integer = 1 To 255
            Dim leftIndex As Byte = CByte(Math.Max(0, index - c))
            Dim rightIndex As Byte = CByte(Math.Min(255, index + c))
            If Not temporaryGradient.Data.ContainsKey(leftIndex) Then
                Logger.DebugEnd($"DatabaseGradientGeneratedForm.GetClosestAvailableIndex(index={index}) -> Left {leftIndex}", False)
                Return leftIndex
            End If
            If Not temporaryGradient.Data.ContainsKey(rightIndex) Then
                Logger.DebugEnd($"DatabaseGradientGeneratedForm.GetClosestAvailableIndex(index={index}) -> Right {rightIndex}", False)
                Return rightIndex
            End If
        Next
        Logger.DebugEnd($"DatabaseGradientGeneratedForm.GetClosestAvailableIndex(index={index}) -> None 0", False)
        Return 0
    End Function

    ''' <summary>
    ''' Returns the nearest key strictly below index, or 0 when none exists; the loop stops as soon
    ''' as it has tested 0.
    ''' </summary>
    Private Function GetClosestLeftIndex(index As Byte) As Byte
        Logger.DebugStart($"DatabaseGradientGeneratedForm.GetClosestLeftIndex(index={index})", False)
        For c As Integer = 1 To 255
            Dim leftIndex As Byte = CByte(Math.Max(0, index - c))
            If temporaryGradient.Data.ContainsKey(leftIndex) Then
                Logger.DebugEnd($"DatabaseGradientGeneratedForm.GetClosestLeftIndex(index={index}) -> Left {leftIndex}", False)
                Return leftIndex
            Else
                If leftIndex = 0 Then
                    Exit For
                End If
            End If
        Next
        Logger.DebugEnd($"DatabaseGradientGeneratedForm.GetClosestLeftIndex(index={index})", False)
        Return 0
    End Function

    ''' <summary>
    ''' Mirror of GetClosestLeftIndex: returns the nearest key strictly above index, or 255 when
    ''' none exists.
    ''' </summary>
    Private Function GetClosestRightIndex(index As Byte) As Byte
        Logger.DebugStart($"DatabaseGradientGeneratedForm.GetClosestRightIndex(index={index})", False)
        For c As Integer = 1 To 255
            Dim rightIndex As Byte = CByte(Math.Min(255, index + c))
            If temporaryGradient.Data.ContainsKey(rightIndex) Then
                Logger.DebugEnd($"DatabaseGradientGeneratedForm.GetClosestRightIndex(index={index}) -> Right {rightIndex}", False)
                Return rightIndex
            Else
                If rightIndex = 255 Then
                    Exit For
                End If
            End If
        Next
        Logger.DebugEnd($"DatabaseGradientGeneratedForm.GetClosestRightIndex(index={index})", False)
        Return 255
    End Function

    ''' <summary>
    ''' User edits of the index box move the selected point, while programmatic writes are skipped
    ''' through autoTextIndexRefresh.
    ''' </summary>
    Private Sub SelectedIndexNumericUpDown_TextChanged(sender As Object, e As EventArgs) Handles SelectedIndexNumericUpDown.TextChanged
        If autoTextIndexRefresh Then
            Exit Sub
        End If

        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.SelectedIndexNumericUpDown_TextChanged(value={SelectedIndexNumericUpDown.Value})", False)
        If selectedPoint = -1 Then
            Exit Sub
        End If
        Dim index As Byte = CByte(Int(SelectedIndexNumericUpDown.Value))
        Dim index2 As Byte = CByte(selectedPoint)
        ' MovePoint may land on a different free index when the typed one is taken (typing 100
        ' while 100 is used can give 99), and the box is then corrected to that index under the
        ' same guard.
        Dim index3 As Byte = MovePoint(index2, index)
        If index3 <> index2 Then
            ApplyChangesButton.Enabled = True
            DiscardChangesButton.Enabled = True
            autoTextIndexRefresh = True
            SelectedIndexNumericUpDown.Value = CInt(index3)
            autoTextIndexRefresh = False
        End If
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.SelectedIndexNumericUpDown_TextChanged(value={SelectedIndexNumericUpDown.Value})", False)
    End Sub

    ''' <summary>
    ''' Adds a copy of the point at currentIndex at newIndex, or at the nearest free index if
    ''' newIndex is taken, and selects the copy; the source point stays. If both indices are equal,
    ''' it returns without editing.
    ''' </summary>
    Private Function ClonePoint(currentIndex As Byte, newIndex As Byte) As Byte
        Dim finalIndex As Byte = newIndex
        If newIndex <> currentIndex Then
            Logger.DebugStart($"DatabaseGradientGeneratedForm.ClonePoint(newIndex={newIndex})", False)
            If temporaryGradient.Data.ContainsKey(newIndex) Then
                finalIndex = GetClosestAvailableIndex(newIndex)
            End If
            Dim newColor As RMXGEN_Color = CType(temporaryGradient.Data(currentIndex).Clone, RMXGEN_Color)
            temporaryGradient.Data.Add(finalIndex, CType(newColor.Clone(), RMXGEN_Color))
            selectedPoint = finalIndex
            ApplyChangesButton.Enabled = True
            DiscardChangesButton.Enabled = True
            RefreshGradient(True)
            Logger.DebugEnd($"DatabaseGradientGeneratedForm.ClonePoint(newIndex={newIndex}) -> finalIndex={finalIndex}", False)
            Return finalIndex
        Else
            Return currentIndex
        End If
    End Function

    ''' <summary>
    ''' Requires currentIndex to be a key. The target is resolved before the old key is removed, so
    ''' the point's own index still counts as taken during the free-slot search. The color is cloned
    ''' before removal and re-added at the final index, which is returned so callers can show where
    ''' the point actually went.
    ''' </summary>
    Private Function MovePoint(currentIndex As Byte, newIndex As Byte) As Byte
        Dim finalIndex As Byte = newIndex
        If newIndex <> currentIndex Then
            Logger.DebugStart($"DatabaseGradientGeneratedForm.MovePoint(newIndex={newIndex})", False)
            If temporaryGradient.Data.ContainsKey(newIndex) Then
                finalIndex = GetClosestAvailableIndex(newIndex)
            End If
            Dim newColor As RMXGEN_Color = CType(temporaryGradient.Data(currentIndex).Clone, RMXGEN_Color)
            temporaryGradient.Data.Remove(currentIndex)
            temporaryGradient.Data.Add(finalIndex, CType(newColor.Clone(), RMXGEN_Color))
            selectedPoint = finalIndex
            ApplyChangesButton.Enabled = True
            DiscardChangesButton.Enabled = True
            RefreshGradient(True)
            Logger.DebugEnd($"DatabaseGradientGeneratedForm.MovePoint(newIndex={newIndex}) -> finalIndex={finalIndex}", False)
            Return finalIndex
        Else
            Return currentIndex
        End If
    End Function

    ''' <summary>
    ''' Stops itself, so it fires once per press; it enables dragging, fixes the start index at the
    ''' point MouseDown selected, and shows a cross cursor for cloning or a hand for moving.
    ''' </summary>
    Private Sub AllowDraggingTimer_Tick(sender As Object, e As EventArgs) Handles AllowDraggingTimer.Tick
        Logger.DebugStartHandler("DatabaseGradientGeneratedForm.AllowDraggingTimer_Tick()", True)
        AllowDraggingTimer.Stop()
        draggingAllowed = True

        If isDraggingCloning Then
            Cursor = Cursors.Cross
        Else
            Cursor = Cursors.Hand
        End If
        draggingStartIndex = selectedPoint
        Logger.DebugEndHandler("DatabaseGradientGeneratedForm.AllowDraggingTimer_Tick()", True)
    End Sub

    ''' <summary>
    ''' After confirmation, replaces the working copy with a fresh clone of originalGradient, so the
    ''' original stays intact for later discards, then clears the selection and the modified state.
    ''' </summary>
    Private Sub DiscardChangesButton_Click(sender As Object, e As EventArgs) Handles DiscardChangesButton.Click
        Logger.DebugStartHandler("DatabaseGradientGeneratedForm.DiscardChangesButton_Click()", False)
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to cancel all your changes on this gradient?", "Discard gradient changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            temporaryGradient = originalGradient.Clone
            selectedPoint = -1
            UpdateSelectedIndexPositionInfo()
            UpdateSelectPointButtons()
            RefreshGradient(True)
            ApplyChangesButton.Enabled = False
            DiscardChangesButton.Enabled = False
        End If
        Logger.DebugEndHandler("DatabaseGradientGeneratedForm.DiscardChangesButton_Click()", False)
    End Sub

    Private Sub ApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ApplyChangesButton.Click
        Logger.DebugStartHandler("DatabaseGradientGeneratedForm.ApplyChangesButton_Click()", False)
        ApplyChanges()
        Logger.DebugEndHandler("DatabaseGradientGeneratedForm.ApplyChangesButton_Click()", False)
    End Sub

    ''' <summary>
    ''' Asks the parent to update its gradient, then clears the modified state that
    ''' HasGradientBeenModified reports.
    ''' </summary>
    Private Sub ApplyChanges()
        Logger.DebugStart("DatabaseGradientGeneratedForm.ApplyChanges()", False)
        parentGradientForm.UpdateManualGradient()
        ApplyChangesButton.Enabled = False
        DiscardChangesButton.Enabled = False
        Logger.DebugEnd("DatabaseGradientGeneratedForm.ApplyChanges()", False)
    End Sub

    ''' <summary>
    ''' Moves the selection to the nearest key on the left (0 when there is none) and resyncs the
    ''' buttons, index box and markers.
    ''' </summary>
    Private Sub SelectLeftPointButton_Click(sender As Object, e As EventArgs) Handles SelectLeftPointButton.Click
        If selectedPoint > -1 Then
            Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.SelectLeftPointButton_Click(selectedPoint={selectedPoint})", False)
            selectedPoint = GetClosestLeftIndex(selectedPoint)
            UpdateSelectPointButtons()
            UpdateSelectedIndexPositionInfo()
            RefreshGradient(False)
            Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.SelectLeftPointButton_Click(selectedPoint={selectedPoint})", False)
        End If
    End Sub

    ''' <summary>
    ''' Moves the selection to the nearest key on the right (255 when there is none) and resyncs the
    ''' buttons, index box and markers.
    ''' </summary>
    Private Sub SelectRightPointButton_Click(sender As Object, e As EventArgs) Handles SelectRightPointButton.Click
        If selectedPoint > -1 Then
            Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.SelectRightPointButton_Click(selectedPoint={selectedPoint})", False)
            selectedPoint = GetClosestRightIndex(selectedPoint)
            UpdateSelectPointButtons()
            UpdateSelectedIndexPositionInfo()
            RefreshGradient(False)
            Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.SelectRightPointButton_Click(selectedPoint={selectedPoint})", False)
        End If
    End Sub

    Private Sub EditSelectedPointToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditSelectedPointToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.EditSelectedPointToolStripMenuItem_Click(selectedPoint={selectedPoint})", False)
        EditPointColor()
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.EditSelectedPointToolStripMenuItem_Click(selectedPoint={selectedPoint})", False)
    End Sub

    ''' <summary>
    ''' Adds at the cursorPoint recorded by the right-click that opened the menu.
    ''' </summary>
    Private Sub AddNewPointToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddNewPointToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.EditSelectedPointToolStripMenuItem_Click(cursorPoint={cursorPoint})", False)
        AddNewPoint()
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.EditSelectedPointToolStripMenuItem_Click(cursorPoint={cursorPoint})", False)
    End Sub

    Private Sub InsertPointBetweenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertPointBetweenToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.InsertPointBetweenToolStripMenuItem_Click(cursorPoint={cursorPoint})", False)
        InsertEquidistantPoint()
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.InsertPointBetweenToolStripMenuItem_Click(cursorPoint={cursorPoint})", False)
    End Sub

    ''' <summary>
    ''' Adds a point at cursorPoint, takes its color from the current ColorArray entry at that
    ''' index, and selects it; if that index is already a key, nothing changes.
    ''' </summary>
    Private Sub AddNewPoint()
        If cursorPoint > -1 Then
            Logger.DebugStart($"DatabaseGradientGeneratedForm.AddNewPoint(cursorPoint={cursorPoint})", False)
            Dim newIndex As Byte = CByte(cursorPoint)
            If Not temporaryGradient.Data.ContainsKey(newIndex) Then
                Dim newColor As RMXGEN_Color = temporaryGradient.ColorArray()(newIndex)
                temporaryGradient.Data.Add(newIndex, CType(newColor.Clone(), RMXGEN_Color))
                selectedPoint = newIndex
                ApplyChangesButton.Enabled = True
                DiscardChangesButton.Enabled = True
                RefreshGradient(True)
                UpdateSelectPointButtons()
                UpdateSelectedIndexPositionInfo()
            End If
            Logger.DebugEnd($"DatabaseGradientGeneratedForm.AddNewPoint(cursorPoint={cursorPoint})", False)
        End If
    End Sub

    ''' <summary>
    ''' Places a point halfway between the keys around cursorPoint, truncating the midpoint:
    ''' neighbours 100 and 151 give 125. With adjacent neighbours such as 100 and 101, the midpoint
    ''' 100 is already a key, so nothing is added. The new color comes from ColorArray at the new
    ''' index.
    ''' </summary>
    Private Sub InsertEquidistantPoint()
        Logger.DebugStart($"DatabaseGradientGeneratedForm.InsertEquidistantPoint(cursorPoint={cursorPoint})", False)

        Dim p1 As Integer = GetClosestLeftIndex(cursorPoint)
        Dim p2 As Integer = GetClosestRightIndex(cursorPoint)
        Logger.Debug($"Found nearest points: Left {p1}, Right {p2}")
        Dim newIndex2 = CInt(Int((p1 + p2) * 0.5))
        Dim newIndex As Byte = CByte(newIndex2)
        If Not temporaryGradient.Data.ContainsKey(newIndex) Then
            Dim newColor As RMXGEN_Color = temporaryGradient.ColorArray()(newIndex)
            temporaryGradient.Data.Add(newIndex, CType(newColor.Clone(), RMXGEN_Color))
            selectedPoint = newIndex
            ApplyChangesButton.Enabled = True
            DiscardChangesButton.Enabled = True
            RefreshGradient(True)
            UpdateSelectPointButtons()
            UpdateSelectedIndexPositionInfo()
        End If
        Logger.DebugEnd($"DatabaseGradientGeneratedForm.InsertEquidistantPoint(cursorPoint={cursorPoint})", False)
    End Sub

    Private Sub RemoveSelectedPointToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveSelectedPointToolStripMenuItem.Click
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.RemoveSelectedPointToolStripMenuItem_Click(cursorPoint={cursorPoint})", False)
        RemovePoint()
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.RemoveSelectedPointToolStripMenuItem_Click(cursorPoint={cursorPoint})", False)
    End Sub

    ''' <summary>
    ''' Deletes the selected point, then selects the remaining point nearest to cursorPoint; radius
    ''' 256 covers the whole 0 to 255 range, so distance never rules a point out.
    ''' </summary>
    Private Sub RemovePoint()
        If selectedPoint > -1 Then
            Logger.DebugStart($"DatabaseGradientGeneratedForm.RemovePoint(selectedPoint={selectedPoint})", False)
            Dim removeIndex As Byte = CByte(selectedPoint)
            If temporaryGradient.Data.ContainsKey(removeIndex) Then
                temporaryGradient.Data.Remove(removeIndex)
                selectedPoint = GetClosestPoint(cursorPoint, 256)
                ApplyChangesButton.Enabled = True
                DiscardChangesButton.Enabled = True
                RefreshGradient(True)
                UpdateSelectPointButtons()
                UpdateSelectedIndexPositionInfo()
            End If
            Logger.DebugEnd($"DatabaseGradientGeneratedForm.RemovePoint(selectedPoint={selectedPoint})", False)
        End If
    End Sub

    ''' <summary>
    ''' Reports unsaved edits through the Apply button, which every edit enables and which both
    ''' Apply and Discard disable.
    ''' </summary>
    Public Function HasGradientBeenModified() As Boolean
        Return ApplyChangesButton.Enabled
    End Function

    ''' <summary>
    ''' Clears the index readout; during an active drag the cursor is left as it is so the move or
    ''' clone cue stays visible.
    ''' </summary>
    Private Sub GradientPictureBox_MouseLeave(sender As Object, e As EventArgs) Handles GradientPictureBox.MouseLeave
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseLeave()", False)
        insidePictureBox = False
        IndexLabel.Text = "---"
        If Not draggingAllowed Then
            Cursor = Cursors.Default
        End If
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.GradientPictureBox_MouseLeave()", False)
    End Sub

    Private Sub DatabaseGradientGeneratedForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Ctrl (ControlKey) or Alt (Menu) pressed over the gradient shows the clone cursor before
        ' a drag starts.
        If insidePictureBox And (e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.Menu) Then
            Cursor = Cursors.Cross
        End If
    End Sub

    Private Sub DatabaseGradientGeneratedForm_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Any key release restores the default cursor, except during an active drag.
        If Not draggingAllowed Then
            Cursor = Cursors.Default
        End If
    End Sub

    Private Sub GradientPictureBox_MouseEnter(sender As Object, e As EventArgs) Handles GradientPictureBox.MouseEnter
        insidePictureBox = True
    End Sub

    Private Sub SwitchGradientModeButton_Click(sender As Object, e As EventArgs) Handles SwitchGradientModeButton.Click
        Logger.DebugStartHandler($"DatabaseGradientGeneratedForm.SwitchGradientModeButton_Click()", False)
        Dim message As String
        ' The warning text depends on whether there are unsaved edits, because switching applies
        ' them.
        If ApplyChangesButton.Enabled Then
            message = "By converting the gradient mode, you'll be able to alter the image hue, saturation, lightness, brightness and contrast,  but you won't be able to edit specific color points. Any changes you've made to the gradient until now will be applied. Are you sure you want to continue?"
        Else
            message = "By converting the gradient mode, you'll be able to alter the image hue, saturation, lightness, brightness and contrast,  but you won't be able to edit specific color points. Are you sure you want to continue?"
        End If

        Dim result As DialogResult = MessageBox.Show(message, "Switch gradient mode?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            SwitchGradientMode()
        End If
        Logger.DebugEndHandler($"DatabaseGradientGeneratedForm.SwitchGradientModeButton_Click()", False)
    End Sub

    ''' <summary>
    ''' Converts the working gradient first, so ApplyChanges runs on the converted gradient before
    ''' the parent refreshes its option window.
    ''' </summary>
    Private Sub SwitchGradientMode()
        temporaryGradient.SwitchToImportedType()
        ApplyChanges()
        parentGradientForm.RefreshOptionWindow()
    End Sub
#End Region
End Class
