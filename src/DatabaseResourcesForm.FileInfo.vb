' Shows and edits the files of one resource in the form's file list and preview.
' RefreshResourceFileList fills FilesListView and fileKeyList in step, so row i and fileKeyList(i)
' name the same file. RefreshFileInfo draws the selected file's preview and notes, taking the
' picture from LoadFilePicture: a pending in-memory picture, or else the file on disk under the
' original keys. The Start...Edition methods place FileEditTextBox or FileEditComboBox over a cell
' and store the target in its Tag. For combo edits they also fill fileEditComboBoxKeyList in step
' with the combo items, which the Process...Edition methods read back when the edit is committed.
Imports System.Collections.Concurrent
Imports System.Drawing.Drawing2D

Partial Public Class DatabaseResourcesForm
    Inherits System.Windows.Forms.Form

#Region "Class Variables"

#End Region

#Region "Resource Files Methods"

    ''' <summary>
    ''' Rebuilds the file rows for one resource and resets fileKeyList to match them row for row.
    ''' Cells go in the order key, template, layer, type, number, mask color, and then an optional
    ''' picture warning.
    ''' </summary>
    Private Sub RefreshResourceFileList(ByVal resourceKey As String)

        Logger.DebugStart("DatabaseResourcesForm.RefreshResourceFileList()")

        fileKeyList = New List(Of String)()

        FilesListView.BeginUpdate()
        FilesListView.Items.Clear()

        ' Skips "icon" files, then sorts by template and then layer. The last sort key is
        ' FileNumber when the template uses Files coloring, and otherwise 0 for a regular file and
        ' 1 for a mask file, so on equal template and layer a regular file comes before its mask.
        For Each kvp As KeyValuePair(Of String, RMXGEN_ResourceFile) In myResources(resourceKey).Files.Where(Function(f) f.Value.Template <> "icon").OrderBy(Function(f) f.Value.Template).ThenBy(Function(f) f.Value.Layer).ThenBy(Function(f) If(Program.database.Templates.ContainsKey(If(f.Value.Template, "")) AndAlso Program.database.Templates(f.Value.Template).Coloring = RMXGEN_Template.COLOR_MODE.Files, f.Value.FileNumber, If(f.Value.IsMaskFile, 1, 0))).ToList()

            ' fileKeyList is filled in row order, so SelectedFileIndex can be used to index it, as
            ' ProcessFileKeyEdition does.
            fileKeyList.Add(kvp.Key)
            Dim item As ListViewItem = FilesListView.Items.Add(kvp.Key)
            ' If(..., "") keeps a Nothing template from being used as a lookup key; such a file
            ' shows as "[Missing] " followed by an empty name.
            If Program.database.Templates.ContainsKey(If(kvp.Value.Template, "")) Then
                item.SubItems.Add(Program.database.Templates(kvp.Value.Template).Name)
            Else
                item.SubItems.Add($"[Missing] {kvp.Value.Template}")
            End If
            If String.IsNullOrEmpty(kvp.Value.Layer) Then
                item.SubItems.Add("/!\ None")
            Else
                item.SubItems.Add(kvp.Value.Layer)
            End If
            ' In Files coloring, the number and mask cells are meaningful and the type cell is
            ' greyed. Otherwise the type comes from IsMaskFile, and the number and mask cells hold
            ' "---" and are greyed.
            If Program.database.Templates.ContainsKey(If(kvp.Value.Template, "")) AndAlso Program.database.Templates(kvp.Value.Template).Coloring = RMXGEN_Template.COLOR_MODE.Files Then
                item.SubItems.Add("Subfile")
                item.SubItems.Add($"{kvp.Value.FileNumber}")
                If String.IsNullOrEmpty(kvp.Value.MaskID) Then
                    item.SubItems.Add("-- No mask color --")
                Else
                    If Program.database.MaskColors.ContainsKey(kvp.Value.MaskID) Then
                        item.SubItems.Add(Program.database.MaskColors(kvp.Value.MaskID).Name)
                    Else
                        item.SubItems.Add($"[Missing] {kvp.Value.MaskID}")
                    End If
                End If
                ' Without this, the row's own style would override the per-cell ForeColor values
                ' set below.
                item.UseItemStyleForSubItems = False
                item.SubItems(0).ForeColor = SystemColors.ControlText
                item.SubItems(1).ForeColor = SystemColors.ControlText
                item.SubItems(2).ForeColor = SystemColors.ControlText
                item.SubItems(3).ForeColor = SystemColors.GrayText
                item.SubItems(4).ForeColor = SystemColors.ControlText
                item.SubItems(5).ForeColor = SystemColors.ControlText
            Else
                If kvp.Value.IsMaskFile Then
                    item.SubItems.Add("Mask file")
                    item.SubItems.Add("---")
                    item.SubItems.Add("---")
                Else
                    item.SubItems.Add("Regular file")
                    item.SubItems.Add("---")
                    item.SubItems.Add("---")
                End If
                item.UseItemStyleForSubItems = False
                item.SubItems(0).ForeColor = SystemColors.ControlText
                item.SubItems(1).ForeColor = SystemColors.ControlText
                item.SubItems(2).ForeColor = SystemColors.ControlText
                item.SubItems(3).ForeColor = SystemColors.ControlText
                item.SubItems(4).ForeColor = SystemColors.GrayText
                item.SubItems(5).ForeColor = SystemColors.GrayText
            End If

            ' A file with pending edits is judged by its in-memory picture, else, as any other
            ' file, by its path on disk, which stays under the original keys until saved. The
            ' warning cell is only added when the picture is missing, so such rows have a seventh
            ' subitem.
            If editedResources.ContainsKey(resourceKey) AndAlso editedResources(resourceKey).EditedFiles.ContainsKey(kvp.Key) Then
                If editedResources(resourceKey).EditedFiles(kvp.Key).NewPicture Is Nothing AndAlso Not IO.File.Exists(GetEditedResourceFilePath(editedResources(resourceKey).OriginalKey, editedResources(resourceKey).EditedFiles(kvp.Key).OriginalKey)) Then
                    item.SubItems.Add("/!\ No picture.")
                End If
            Else
                ' A file with no pending edit is looked up on disk under its current file key, but
                ' under the resource's original key if the resource itself has pending edits.
                Dim filepath As String = GetEditedResourceFilePath(If(editedResources.ContainsKey(resourceKey), editedResources(resourceKey).OriginalKey, resourceKey), kvp.Key)
                If Not IO.File.Exists(filepath) Then
                    item.SubItems.Add("/!\ No picture.")
                End If
            End If

        Next

        ' Seven columns are sized, including the warning column, which only some rows fill.
        ' minimumFilesColumnSizes must hold at least seven widths, and a column never shrinks
        ' below its minimum.
        For i As Integer = 0 To 6
            FilesListView.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
            If FilesListView.Columns(i).Width < minimumFilesColumnSizes(i) Then
                FilesListView.Columns(i).Width = minimumFilesColumnSizes(i)
            End If
        Next
        ' EndUpdate comes after the column resizing, so the list repaints once for both the rows
        ' and the widths.
        FilesListView.EndUpdate()

        Logger.DebugEnd("DatabaseResourcesForm.RefreshResourceFileList()")

    End Sub

    ''' <summary>
    ''' Updates the preview and the notes box for the selected row, or clears both when no resource
    ''' or file is selected.
    ''' </summary>
    Private Sub RefreshFileInfo()

        Logger.DebugStart("DatabaseResourcesForm.RefreshFileInfo()")

        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()
        If resourceKey IsNot Nothing AndAlso fileKey IsNot Nothing Then

            Dim file As RMXGEN_ResourceFile = myResources(resourceKey).Files(fileKey)

            Dim log As New Text.StringBuilder
            ' Can return Nothing when there is no pending picture and the file is missing or fails
            ' to load; that case is handled at the end of this branch.
            Dim picture As Bitmap = LoadFilePicture(resourceKey, fileKey)

            If picture IsNot Nothing Then

                Dim final_width As Integer = picture.Width
                Dim final_height As Integer = picture.Height

                ' A file whose template was removed (key Nothing) is shown at its own size.
                Dim template As RMXGEN_Template = If(Program.database.Templates.ContainsKey(If(file.Template, "")), Program.database.Templates(file.Template), New RMXGEN_Template("", "", picture.Width, picture.Height))
                ' On a size mismatch, the canvas takes the larger size in each direction. Example:
                ' a 32x48 picture with a 64x32 template gives a 64x48 canvas, with the picture at
                ' (16,0) and the template frame at (0,8).
                If picture.Width <> template.Dimension.X Or picture.Height <> template.Dimension.Y Then
                    log.AppendLine($"File dimension {picture.Width}x{picture.Height} differs from template dimension {template.Dimension.X}x{template.Dimension.Y}")

                    If template.Dimension.X > final_width Then
                        final_width = template.Dimension.X
                    End If
                    If template.Dimension.Y > final_height Then
                        final_height = template.Dimension.Y
                    End If

                    Dim mini_preview As New Bitmap(final_width, final_height)
                    Using g As Graphics = Graphics.FromImage(mini_preview)
                        Dim background As Bitmap = ImageProcessor.CheckerBoard(mini_preview.Width, mini_preview.Height, Color.White, Color.LightGray, 16)
                        g.DrawImage(background, New Point(0, 0))

                        ' The subtraction is halved as a fraction and the Integer assignment
                        ' rounds it, so an odd gap such as 33 gives 16.5, which rounds to 16.
                        Dim imageX As Integer = Int(final_width - picture.Width) / 2
                        Dim imageY As Integer = Int(final_height - picture.Height) / 2

                        Dim rect As Rectangle = New Rectangle(imageX, imageY, picture.Width, picture.Height)
                        ' Clipping out the picture's rectangle limits the grey hatch to canvas
                        ' area the picture does not cover.
                        g.ExcludeClip(New Region(rect))
                        g.FillRectangle(New HatchBrush(HatchStyle.DarkDownwardDiagonal, Color.DarkGray, Color.Transparent), New Rectangle(0, 0, final_width, final_height))
                        g.ResetClip()

                        g.DrawImage(picture, New Point(imageX, imageY))

                        ' The template frame is centred the same way as the picture, so the two
                        ' rectangles share a centre.
                        imageX = Int(final_width - template.Dimension.X) / 2
                        imageY = Int(final_height - template.Dimension.Y) / 2

                        rect = New Rectangle(imageX, imageY, template.Dimension.X, template.Dimension.Y)
                        ' The red cross-hatch covers everything outside the template frame,
                        ' including any picture pixels that spill beyond it.
                        g.ExcludeClip(New Region(rect))
                        g.FillRectangle(New HatchBrush(HatchStyle.DiagonalCross, Color.Red, Color.Transparent), New Rectangle(0, 0, final_width, final_height))
                        g.ResetClip()

                    End Using
                    PreviewPictureBox.Image = mini_preview
                Else
                    ' When the sizes match, the checkerboard is drawn under the picture so its
                    ' transparent pixels stay visible.
                    Dim mini_preview As New Bitmap(picture.Width, picture.Height)
                    Using g As Graphics = Graphics.FromImage(mini_preview)
                        Dim background As Bitmap = ImageProcessor.CheckerBoard(mini_preview.Width, mini_preview.Height, Color.White, Color.LightGray, 16)
                        g.DrawImage(background, New Point(0, 0))
                        g.DrawImage(picture, New Point(0, 0))
                    End Using
                    PreviewPictureBox.Image = mini_preview
                End If

                ' For mask files, each distinct colour other than opaque-or-not pure white is
                ' listed. A colour is shown by its mask colour name when GetMaskFromColor finds
                ' one, and otherwise by its raw RGBA values.
                If file.IsMaskFile Then
                    Dim maskColors As List(Of Color) = ImageProcessor.GetImageColors(picture)

                    Dim maskCount As Integer = 0
                    For Each color As Color In maskColors
                        If color.R = 255 AndAlso color.G = 255 AndAlso color.B = 255 Then
                            ' Mask are always white
                        Else
                            maskCount += 1
                            ' The heading is written just once, before the first non-white colour.
                            If maskCount = 1 Then
                                log.AppendLine("Identified mask colors : ")
                            End If

                            Dim maskColor As RMXGEN_MaskColor = Program.database.GetMaskFromColor(color)
                            If maskColor IsNot Nothing Then
                                log.AppendLine($"- {maskColor.Name}")
                            Else
                                log.AppendLine($"- /!\ RGBA {color.R},{color.G},{color.B},{color.A}")
                            End If
                        End If
                    Next

                    If maskCount > 0 Then
                        log.AppendLine()
                    Else
                        log.AppendLine("No mask color identified.")
                    End If

                End If

            Else
                log.AppendLine("Picture doesn't exist.")
                PreviewPictureBox.Image = Nothing
            End If


            ' The notes can be empty when the sizes match and the file is not a mask file.
            FileNotesTextBox.Text = log.ToString()

        Else
            PreviewPictureBox.Image = Nothing
            FileNotesTextBox.Text = ""
        End If

        Logger.DebugEnd("DatabaseResourcesForm.RefreshFileInfo()")

    End Sub

    ''' <summary>
    ''' Returns the pending in-memory picture object itself when one is set. Otherwise it loads from
    ''' disk, using the resource's and the file's original keys, because renamed entries keep their
    ''' files under the old names until saved.
    ''' </summary>
    Private Function LoadFilePicture(ByVal resourceKey As String, ByVal fileKey As String) As Bitmap

        If resourceKey IsNot Nothing And fileKey IsNot Nothing Then
            If editedResources.ContainsKey(resourceKey) AndAlso editedResources(resourceKey).EditedFiles.ContainsKey(fileKey) Then
                If editedResources(resourceKey).EditedFiles(fileKey).NewPicture IsNot Nothing Then
                    Return editedResources(resourceKey).EditedFiles(fileKey).NewPicture
                Else
                    Return LoadFilePictureFromFile(editedResources(resourceKey).OriginalKey, editedResources(resourceKey).EditedFiles(fileKey).OriginalKey)
                End If
            Else
                ' A renamed resource's pictures are still under its original key until saved.
                Return LoadFilePictureFromFile(If(editedResources.ContainsKey(resourceKey), editedResources(resourceKey).OriginalKey, resourceKey), fileKey)
            End If
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns Nothing when the path does not exist, or when loading throws; a load failure is
    ''' logged as a warning and not raised.
    ''' </summary>
    Private Function LoadFilePictureFromFile(ByVal resourceKey As String, ByVal fileKey As String) As Bitmap

        Dim filepath As String = GetEditedResourceFilePath(resourceKey, fileKey)

        Dim picture As Bitmap = Nothing
        If IO.File.Exists(filepath) Then
            Try
                picture = ImageProcessor.LoadImage(filepath)
            Catch ex As Exception
                Logger.Warn($"Failed loading of picture {filepath}")
            End Try
        End If

        Return picture

    End Function

    ''' <summary>
    ''' Puts FileEditTextBox over a list cell and records which cell and edit kind it targets. A row
    ''' must be selected, since SelectedIndices(0) is read.
    ''' </summary>
    Private Sub DisplayFileEditionTextBox(ByVal item As ListViewItem.ListViewSubItem, ByVal columnIndex As Integer, ByVal editType As String)
        Logger.DebugStart("DatabaseResourcesForm.DisplayFileEditionTextBox()")

        FilesListView.EnsureVisible(FilesListView.SelectedIndices(0))

        Dim absoluteRectangle As Rectangle = item.Bounds
        ' Cell bounds are relative to the list view, so the list's location, plus 2, is added to
        ' place the box in the list's parent.
        absoluteRectangle.X += FilesListView.Location.X + 2
        absoluteRectangle.Y += FilesListView.Location.Y + 2
        ' The width comes from the column, because the bounds of a row's first cell cover the
        ' whole row.
        absoluteRectangle.Width = FilesListView.Columns(columnIndex).Width
        FileEditTextBox.Bounds = absoluteRectangle
        FileEditTextBox.Text = item.Text

        Dim edited_item As EditedItem
        edited_item.item = item
        edited_item.editType = editType
        ' The Tag carries the target cell and the edit kind ("key" or "number") for the matching
        ' Process method.
        FileEditTextBox.Tag = edited_item

        FileEditTextBox.Visible = True
        FileEditTextBox.BringToFront()
        FileEditTextBox.Focus()

        Logger.DebugEnd("DatabaseResourcesForm.DisplayFileEditionTextBox()")
    End Sub

    ''' <summary>
    ''' Places the already filled FileEditComboBox over a cell, at least as wide as its longest item
    ''' text, and opens its drop-down.
    ''' </summary>
    Private Sub DisplayFileEditionComboBox(ByVal item As ListViewItem.ListViewSubItem, ByVal editType As String)

        FilesListView.EnsureVisible(FilesListView.SelectedIndices(0))

        Dim absoluteRectangle As Rectangle = item.Bounds
        absoluteRectangle.X += FilesListView.Location.X + 2
        absoluteRectangle.Y += FilesListView.Location.Y + 2

        Dim width As Integer = absoluteRectangle.Width
        Using g As Graphics = FileEditComboBox.CreateGraphics()
            For Each comboItem In FileEditComboBox.Items
                Dim textWidth As Integer = Math.Round(g.MeasureString(comboItem.ToString(), FileEditComboBox.Font).Width)
                If textWidth > width Then
                    width = textWidth
                End If
            Next
        End Using
        absoluteRectangle.Width = width

        FileEditComboBox.Bounds = absoluteRectangle

        ' Tag is Nothing while the selection is set, so the combo is not yet linked to a target
        ' cell when its index changes.
        FileEditComboBox.Tag = Nothing
        ' Cell text that matches no item, such as "[Missing] ..." or "/!\ None", gives index -1
        ' and leaves nothing selected.
        FileEditComboBox.SelectedIndex = FileEditComboBox.Items.IndexOf(item.Text)

        Dim edited_item As EditedItem
        edited_item.item = item
        edited_item.editType = editType
        FileEditComboBox.Tag = edited_item

        FileEditComboBox.Visible = True
        FileEditComboBox.BringToFront()
        FileEditComboBox.Focus()
        FileEditComboBox.DroppedDown = True
    End Sub

    ''' <summary>
    ''' The key is edited in column 0, through the text box.
    ''' </summary>
    Private Sub StartFileKeyEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseResourcesForm.StartFileKeyEdition()")
        DisplayFileEditionTextBox(item, 0, "key")
        Logger.DebugEnd("DatabaseResourcesForm.StartFileKeyEdition()")
    End Sub

    Private Sub StartFileTemplateEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseResourcesForm.StartFileTemplateEdition()")

        Dim file As RMXGEN_ResourceFile = SelectedFile()

        If file IsNot Nothing Then
            FileEditComboBox.Tag = Nothing
            FileEditComboBox.BeginUpdate()
            FileEditComboBox.Items.Clear()
            ' Template keys are sorted and their display names are added in that order, so combo
            ' index i maps back to fileEditComboBoxKeyList(i). The list is therefore ordered by
            ' key, not by name.
            fileEditComboBoxKeyList = Program.database.Templates.Keys.ToList()
            fileEditComboBoxKeyList.Sort()
            For Each key As String In fileEditComboBoxKeyList
                FileEditComboBox.Items.Add(Program.database.Templates(key).Name)
            Next
            FileEditComboBox.EndUpdate()
            DisplayFileEditionComboBox(item, "template")
        End If
        Logger.DebugEnd("DatabaseResourcesForm.StartFileTemplateEdition()")
    End Sub

    Private Sub StartFileLayerEdition(ByVal item As ListViewItem.ListViewSubItem)
        Logger.DebugStart("DatabaseResourcesForm.StartFileLayerEdition()")
        Dim resourceKey As String = SelectedResourceKey()
        Dim file As RMXGEN_ResourceFile = SelectedFile()
        If resourceKey IsNot Nothing And file IsNot Nothing Then
            FileEditComboBox.Tag = Nothing
            FileEditComboBox.BeginUpdate()
            FileEditComboBox.Items.Clear()
            Dim resourcePart As String = myResources(resourceKey).Part
            fileEditComboBoxKeyList = New List(Of String)
            ' Only layers of the file's template whose AssociatedPart equals the resource's Part
            ' are offered, and each key is shown as is.
            For Each kvp As KeyValuePair(Of String, RMXGEN_Layer) In Program.database.Templates(file.Template).Layers
                If kvp.Value.AssociatedPart = resourcePart Then
                    fileEditComboBoxKeyList.Add(kvp.Key)
                End If
            Next
            fileEditComboBoxKeyList.Sort()
            For Each key As String In fileEditComboBoxKeyList
                FileEditComboBox.Items.Add(key)
            Next
            FileEditComboBox.EndUpdate()
            DisplayFileEditionComboBox(item, "layer")
        End If
        Logger.DebugEnd("DatabaseResourcesForm.StartFileLayerEdition()")
    End Sub

    Private Sub StartFileNumberEdition(ByVal item As ListViewItem.ListViewSubItem)
        Dim file As RMXGEN_ResourceFile = SelectedFile()
        If file IsNot Nothing Then
            Logger.DebugStart("DatabaseResourcesForm.StartFileNumberEdition()")
            ' The number is only editable for templates with Files coloring, where column 4 holds
            ' it; otherwise nothing opens.
            If Program.database.Templates(file.Template).Coloring = RMXGEN_Template.COLOR_MODE.Files Then
                DisplayFileEditionTextBox(item, 4, "number")
            End If
            Logger.DebugEnd("DatabaseResourcesForm.StartFileNumberEdition()")
        End If
    End Sub

    Private Sub StartFileTypeEdition(ByVal item As ListViewItem.ListViewSubItem)
        Dim file As RMXGEN_ResourceFile = SelectedFile()
        If file IsNot Nothing Then
            Logger.DebugStart("DatabaseResourcesForm.StartFileTypeEdition()")
            ' The type choice is offered only for Mask coloring. Items and keys are added in
            ' pairs, so index 0 is "Regular" and index 1 is "Mask".
            If Program.database.Templates(file.Template).Coloring = RMXGEN_Template.COLOR_MODE.Mask Then
                FileEditComboBox.Tag = Nothing
                FileEditComboBox.BeginUpdate()
                FileEditComboBox.Items.Clear()
                fileEditComboBoxKeyList = New List(Of String)
                FileEditComboBox.Items.Add("Regular file")
                FileEditComboBox.Items.Add("Mask file")
                fileEditComboBoxKeyList.Add("Regular")
                fileEditComboBoxKeyList.Add("Mask")
                FileEditComboBox.EndUpdate()
                DisplayFileEditionComboBox(item, "type")
                Logger.DebugEnd("DatabaseResourcesForm.StartFileTypeEdition()")
            End If
        End If
    End Sub

    Private Sub StartFileMaskColorEdition(ByVal item As ListViewItem.ListViewSubItem)
        Dim file As RMXGEN_ResourceFile = SelectedFile()
        If file IsNot Nothing Then
            Logger.DebugStart("DatabaseResourcesForm.StartFileMaskColorEdition()")
            ' The mask colour is editable only in Files coloring.
            If Program.database.Templates(file.Template).Coloring = RMXGEN_Template.COLOR_MODE.Files Then
                FileEditComboBox.Tag = Nothing
                FileEditComboBox.BeginUpdate()
                FileEditComboBox.Items.Clear()
                fileEditComboBoxKeyList = Program.database.MaskColors.Keys.ToList()
                fileEditComboBoxKeyList.Sort()
                FileEditComboBox.Items.Add("-- No mask color --")
                For Each key As String In fileEditComboBoxKeyList
                    FileEditComboBox.Items.Add(Program.database.MaskColors(key).Name)
                Next
                ' The key "" is inserted at the front after the loop, to match the "-- No mask
                ' color --" item. Example: keys a and b give the items none, A, B and the keys "",
                ' a, b.
                fileEditComboBoxKeyList.Insert(0, "")
                FileEditComboBox.EndUpdate()
                DisplayFileEditionComboBox(item, "mask")
                Logger.DebugEnd("DatabaseResourcesForm.StartFileMaskColorEdition()")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits the text box as the selected file's new key. A new key equal to the old one returns
    ''' without logging; an empty or already used key is refused with a message, and nothing
    ''' changes.
    ''' </summary>
    Private Sub ProcessFileKeyEdition()

        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()
        If resourceKey IsNot Nothing And fileKey IsNot Nothing Then

            Dim newKey As String = Trim(FileEditTextBox.Text)
            If newKey = fileKey Then
                Return
            End If

            Logger.DebugStart("DatabaseResourcesForm.ProcessFileKeyEdition()")

            If String.IsNullOrEmpty(newKey) Then
                MessageBox.Show("File key cannot be left empty.", "Incorrect resource key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Logger.DebugEnd("DatabaseResourcesForm.ProcessFileKeyEdition()")
                Return
            End If

            If myResources(resourceKey).Files.ContainsKey(newKey) Then
                MessageBox.Show($"File key {newKey} is already in use.", "Cannot edit file key", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Logger.DebugEnd("DatabaseResourcesForm.ProcessFileKeyEdition()")
                Return
            End If

            Dim editedItem As EditedItem = CType(FileEditTextBox.Tag, EditedItem)
            editedItem.item.Text = newKey
            ' The entry is cloned under the new key before the old key is removed, so the file is
            ' always present under one of them.
            myResources(resourceKey).Files.TryAdd(newKey, myResources(resourceKey).Files(fileKey).Clone())

            myResources(resourceKey).Files.TryRemove(fileKey, Nothing)

            Dim selectedIndex As Integer = SelectedFileIndex()
            ' Keeps fileKeyList in line with the renamed row, so later lookups by row index find
            ' the new key.
            fileKeyList(selectedIndex) = newKey

            ' The next line reads the edit record under the old key, so this call comes first. The
            ' record is then moved to the new key, where lookups by current key find it, and it
            ' keeps its OriginalKey for the file on disk.
            AddEditedFileResourceIfRequired(resourceKey, fileKey)
            Dim editedFile As FileEdit = editedResources(resourceKey).EditedFiles(fileKey)
            editedFile.NewKey = newKey
            editedResources(resourceKey).EditedFiles.Remove(fileKey)
            editedResources(resourceKey).EditedFiles.Add(newKey, editedFile)
            ActChange()

            Logger.DebugEnd("DatabaseResourcesForm.ProcessFileKeyEdition()")

        End If

    End Sub

    ''' <summary>
    ''' Commits the text box as the selected file's number. Val reads only a leading number, so
    ''' "12abc" gives 12 and text with no leading number gives 0, which the check below refuses. A
    ''' fraction is rounded on assignment, so "3.7" gives 4.
    ''' </summary>
    Private Sub ProcessFileNumberEdition()

        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()
        If resourceKey IsNot Nothing And fileKey IsNot Nothing Then

            Logger.DebugStart("DatabaseResourcesForm.ProcessFileNumberEdition()")
            Dim file As RMXGEN_ResourceFile = myResources(resourceKey).Files(fileKey)
            Dim newFileNumber As Integer = Val(Trim(FileEditTextBox.Text))

            If newFileNumber < 1 Then
                MessageBox.Show("File number value cannot be below 1.", "Incorrect value", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Logger.DebugEnd("DatabaseResourcesForm.ProcessFileNumberEdition()")
                Return
            End If

            If file.FileNumber = newFileNumber Then
                Logger.DebugEnd("DatabaseResourcesForm.ProcessFileNumberEdition()")
                Return
            End If

            Dim editedItem As EditedItem = CType(FileEditTextBox.Tag, EditedItem)
            editedItem.item.Text = newFileNumber.ToString()
            ' The file object in myResources is changed in place; unlike a key rename, no edit
            ' record is added.
            file.FileNumber = newFileNumber
            ActChange()
            Logger.DebugEnd("DatabaseResourcesForm.ProcessFileNumberEdition()")

        End If

    End Sub

    ''' <summary>
    ''' Commits the chosen template by mapping the combo index back through fileEditComboBoxKeyList,
    ''' and returns early if nothing is selected or the template is unchanged.
    ''' </summary>
    Private Sub ProcessFileTemplateEdition()

        Dim resourceKey As String = SelectedResourceKey()
        Dim fileKey As String = SelectedFileKey()
        If resourceKey IsNot Nothing And fileKey IsNot Nothing And FileEditComboBox.SelectedIndex > -1 Then

            Dim newTemplateKey As String = fileEditComboBoxKeyList(FileEditComboBox.SelectedIndex)
            If newTemplateKey = myResources(resourceKey).Files(fileKey).Template Then
                Return
            End If

            Logger.DebugStart("DatabaseResourcesForm.ProcessFileTemplateEdition()")

            Dim editedItem As EditedItem = CType(FileEditComboBox.Tag, EditedItem)
            editedItem.item.Text = Program.database.Templates(newTemplateKey).Name

            Dim file As RMXGEN_ResourceFile = myResources(resourceKey).Files(fileKey)
            file.Template = newTemplateKey

            ' A layer that the new template does not define is cleared, and its cell shows "/!\
            ' None". The type, number and mask cells, and the row's sort position, keep their old
            ' values until the list is rebuilt.
            If Not String.IsNullOrEmpty(file.Layer) AndAlso Not Program.database.Templates(newTemplateKey).Layers.ContainsKey(file.Layer) Then
                file.Layer = ""
                FilesListView.Items(SelectedFileIndex()).SubItems(2).Text = $"/!\ None"
            End If

            ' The preview is redrawn so the picture is compared with the new template's dimension.
            RefreshFileInfo()
            ActChange()

            Logger.DebugEnd("DatabaseResourcesForm.ProcessFileTemplateEdition()")
        End If

    End Sub

#End Region

End Class
