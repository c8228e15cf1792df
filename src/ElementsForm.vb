' Shows the resources that match the main form's selected category, part and tags as an icon list,
' and lets the user add the chosen resource to the current character, swap it into a selected
' character element of the same part, or drag it out. RefreshElements rebuilds the list and
' selects the first item, which runs the selection handler. That handler stores the choice in
' MainFormManager.SelectedResourceIndex and SelectedResource and updates the buttons. The flag
' field lets the handler tell code-driven selection changes from user ones. Adding and replacing
' pass the current character to MainFormManager.ExecuteAction before changing it, then refresh the
' main form's panels.
Imports System.Drawing.Drawing2D

Public Class ElementsForm
    ''' <summary>
    ''' Set to True by RefreshElements so that the next SelectedIndexChanged runs its full body even
    ''' with nothing selected, and is logged as code-triggered; the handler resets it to False when
    ''' it finishes.
    ''' </summary>
    Dim DebugTriggerFlagByCode_ElementsListView As Boolean = False

    ''' <summary>
    ''' Filled by the selection handler from Program.database.OrganizedResources using the item's
    ''' Tag key. It is Nothing when the selection count is not exactly one or the key is unknown,
    ''' and it is the payload of a drag.
    ''' </summary>
    Public SelectedResource As RMXGEN_OrganizedResource = Nothing

    Public Sub RefreshElements()
        Call Logger.DebugStart("ElementsForm.RefreshElements()")

        'Load elements corresponding to the selection
        Dim TargetCategory As RMXGEN_Category = MainFormManager.SelectedCategory()
        Dim TargetPart As String = MainFormManager.SelectedPart()
        Dim TargetTags As List(Of String) = MainFormManager.SelectedTags()

        ' Whichever SelectedIndexChanged comes next, from clearing or from selecting item 0,
        ' resets the stored selection instead of exiting early on an empty selection.
        DebugTriggerFlagByCode_ElementsListView = True 'Set the flag to mark the following call of selectedIndexChanged as triggered by code
        ElementsListView.BeginUpdate()
        ElementsListView.Items.Clear()
        ' Images are cleared together with the items, because each item's ImageIndex is a position
        ' in this image list.
        ElementsImageList.Images.Clear()

        ' With no category or part the list stays empty, EndUpdate is called at once and the form
        ' is disabled below.
        If TargetCategory IsNot Nothing AndAlso TargetPart IsNot Nothing Then
            'Add elements to the ListView
            Dim FilteredResources As Dictionary(Of String, RMXGEN_Resource) = Program.database.FilteredResources(TargetCategory.Name, TargetPart, TargetTags, MainFormManager.EmptyTagSelected)

            Dim IconTasksToComplete As New List(Of Task)
            Dim ImageIndex As Integer = -1
            ' Items are added in key order, so the list order does not depend on the dictionary's
            ' enumeration order.
            For Each kv As KeyValuePair(Of String, RMXGEN_Resource) In FilteredResources.OrderBy(Function(pair As KeyValuePair(Of String, RMXGEN_Resource)) pair.Key)
                ' The starting ImageIndex is the item's position (the third item gets 2). The
                ' continuation overwrites it with the index of the image actually added.
                ImageIndex += 1
                Dim CurrentItem As New ListViewItem("", ImageIndex)
                ' The Tag holds the resource key that the selection handler looks up.
                CurrentItem.Tag = kv.Key
                ElementsListView.Items.Add(CurrentItem)

                '-- TASK : Load and resize icon---------------------------
                Dim resourceIconPath As String = kv.Value.IconFilePath()
                ' Runs on the UI thread's scheduler: under Mono, libgdiplus crashes when several
                ' threads draw text at once (LoadEmptyIcon). Only the captured path, key and item
                ' are used here, never a control.
                Dim iconLoadingTask As Task = Task.Factory.StartNew(Function()
                                                           Dim localImage As Image
                                                           ' An empty path and a failed load (LoadIcon
                                                           ' returning Nothing) both give a placeholder icon
                                                           ' built from the key.
                                                           If resourceIconPath = "" Then
                                                               localImage = ImageProcessor.LoadEmptyIcon(kv.Key, True)
                                                           Else
                                                               localImage = ImageProcessor.LoadIcon(resourceIconPath, True)
                                                               If localImage Is Nothing Then localImage = ImageProcessor.LoadEmptyIcon(kv.Key, True)
                                                           End If
                                                           ' The item travels with its image, so the
                                                           ' continuation knows which item to update whatever
                                                           ' order the tasks finish in.
                                                           Return (localImage, CurrentItem) 'TASK : Returns data to load
                                                       End Function, Threading.CancellationToken.None, TaskCreationOptions.None, TaskScheduler.FromCurrentSynchronizationContext()).ContinueWith(Sub(t As Task(Of (Image, ListViewItem))) 'CONTINUE WITH : On completion, load the icon.
                                                                                      If t.Status = TaskStatus.RanToCompletion Then
                                                                                          ElementsListView.Invoke(Sub()
                                                                                                                      ElementsImageList.Images.Add(t.Result.Item1)
                                                                                                                      ' The image was just appended, so Count - 1 is its
                                                                                                                      ' index. If the second item's icon is the first one
                                                                                                                      ' added, that item gets 0.
                                                                                                                      t.Result.Item2.ImageIndex = ElementsImageList.Images.Count() - 1
                                                                                                                  End Sub)
                                                                                      End If
                                                                                  End Sub)
                ' The list holds the continuation tasks, so WhenAll waits until every icon is in
                ' the image list, not just loaded.
                IconTasksToComplete.Add(iconLoadingTask)
                '-- /TASK : Load and resize icon -------------------------
            Next

            ' The update started by BeginUpdate ends only after all icons are added. With no
            ' matching resources the task list is empty and WhenAll completes at once.
            Task.WhenAll(IconTasksToComplete).ContinueWith(Sub() ElementsListView.Invoke(Sub()
                                                                                             ElementsListView.EndUpdate()
                                                                                             ElementsListView.Refresh()
                                                                                         End Sub))
        Else
            ElementsListView.EndUpdate()
        End If

        ' The count is read right after the items are added, without waiting for icons. Selecting
        ' item 0 raises the handler with the flag still set.
        If ElementsListView.Items.Count > 0 Then
            Me.Enabled = True
            ElementsListView.Items(0).Selected = True
        Else
            Me.Enabled = False
        End If

        Call Logger.DebugEnd("ElementsForm.RefreshElements()")
    End Sub

    Private Sub ElementsListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ElementsListView.SelectedIndexChanged
        ' A user-driven change with an empty selection is ignored, so the previous resource stays
        ' selected.
        If DebugTriggerFlagByCode_ElementsListView = False AndAlso ElementsListView.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Call Logger.DebugStartHandler("ElementsForm.ElementsListView_SelectedIndexChanged()", DebugTriggerFlagByCode_ElementsListView)

        ' Only a single selection resolves to a resource. Zero or several give index -1 and
        ' Nothing.
        If ElementsListView.SelectedIndices.Count = 1 Then
            Dim selectedIndex As Integer = ElementsListView.SelectedIndices(0)
            MainFormManager.SelectedResourceIndex = ElementsListView.SelectedIndices(0)

            Dim selectedResourceKey As String = CType(ElementsListView.SelectedItems(0).Tag, String)
            ' An unknown key is logged and gives Nothing rather than an exception.
            If Program.database.OrganizedResources.ContainsKey(selectedResourceKey) Then
                SelectedResource = Program.database.OrganizedResources(selectedResourceKey)
            Else
                Call Logger.Warn($"Selected unknown resource {selectedResourceKey}")
                SelectedResource = Nothing
            End If
        Else
            MainFormManager.SelectedResourceIndex = -1
            SelectedResource = Nothing
        End If


        ' While the GUI is locked the buttons are left as they are. Add needs any selection, and
        ' Replace needs the part match checked by IsElementReplaceable.
        If MainFormManager.GuiLocked = False Then
            Me.AddButton.Enabled = (MainFormManager.SelectedResourceIndex > -1)
            Me.ReplaceButton.Enabled = IsElementReplaceable()
        End If

        Call Logger.DebugEndHandler("ElementsForm.ElementsListView_SelectedIndexChanged()", DebugTriggerFlagByCode_ElementsListView)

        ' Cleared last, so each code-triggered change is consumed by exactly one handler run.
        DebugTriggerFlagByCode_ElementsListView = False
    End Sub

    Private Sub ElementsListView_DoubleClick(sender As Object, e As EventArgs) Handles ElementsListView.DoubleClick
        Call Logger.DebugStartHandler("ElementsForm.ElementsListView_DoubleClick()")

        AddElement()

        Call Logger.DebugEndHandler("ElementsForm.ElementsListView_DoubleClick()")
    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Call Logger.DebugStartHandler("ElementsForm.AddButton_Click()")

        AddElement()

        Call Logger.DebugEndHandler("ElementsForm.AddButton_Click()")
    End Sub

    ''' <summary>
    ''' A right click replaces the selected character element instead of adding one.
    ''' </summary>
    Private Sub ElementsListView_MouseClick(sender As Object, e As MouseEventArgs) Handles ElementsListView.MouseClick
        If e.Button = MouseButtons.Right Then
            Call Logger.DebugStartHandler("ElementsForm.ElementsListView_MouseClick(e.Button=MouseButtons.Right)")

            ReplaceElement()

            Call Logger.DebugEndHandler("ElementsForm.ElementsListView_MouseClick(e.Button=MouseButtons.Right)")
        End If
    End Sub

    Private Sub ReplaceButton_Click(sender As Object, e As EventArgs) Handles ReplaceButton.Click
        Call Logger.DebugStartHandler("ElementsForm.ReplaceButton_Click()")

        ReplaceElement()

        Call Logger.DebugEndHandler("ElementsForm.ReplaceButton_Click()")
    End Sub

    ''' <summary>
    ''' The character is passed to ExecuteAction before AddElementFromResource changes it. The new
    ''' element is then selected as the last one.
    ''' </summary>
    Public Sub AddElement()
        Call Logger.DebugStart("ElementsForm.AddElement()")
        Dim currentResource As RMXGEN_OrganizedResource = MainFormManager.SelectedResource()
        If currentResource IsNot Nothing Then
            MainFormManager.ExecuteAction(CharacterHandler.CurrentCharacter())
            Call CharacterHandler.CurrentCharacter().AddElementFromResource(currentResource)

            MainFormManager.RefreshCharacterPanel()
            MainFormManager.SelectLastCharacterElement()
            MainFormManager.RefreshPreview()
        End If
        Call Logger.DebugEnd("ElementsForm.AddElement()")
    End Sub

    ''' <summary>
    ''' True only when a resource and a character element are both selected and they share the same
    ''' Part.
    ''' </summary>
    Private Function IsElementReplaceable() As Boolean
        Call Logger.DebugStart("ElementsForm.IsElementReplaceable()")
        Dim currentResource As RMXGEN_OrganizedResource = MainFormManager.SelectedResource()
        Dim selectedElement As RMXGEN_CharacterElement = MainFormManager.SelectedCharacterElement()

        Dim neededReturnValue As Boolean = (currentResource IsNot Nothing AndAlso selectedElement IsNot Nothing AndAlso currentResource.Part = selectedElement.Resource.Part)
        Call Logger.DebugEnd("ElementsForm.IsElementReplaceable()")
        Return neededReturnValue
    End Function

    Private Sub ReplaceElement()
        Call Logger.DebugStart("ElementsForm.ReplaceElement()")
        Dim currentResource As RMXGEN_OrganizedResource = MainFormManager.SelectedResource()
        Dim selectedElement As RMXGEN_CharacterElement = MainFormManager.SelectedCharacterElement()

        If currentResource IsNot Nothing AndAlso selectedElement IsNot Nothing AndAlso IsElementReplaceable() Then
            ' The index is captured before the character panel is rebuilt, so the same slot can be
            ' selected again afterwards.
            Dim selectedElementIndex As Integer = MainFormManager.SelectedCharacterElementIndex()
            MainFormManager.ExecuteAction(CharacterHandler.CurrentCharacter())
            Call CharacterHandler.CurrentCharacter().ReplaceElementFromResource(selectedElement, MainFormManager.SelectedResource())

            MainFormManager.RefreshCharacterPanel()
            MainFormManager.SelectCharacterElement(selectedElementIndex)
            ' Unlike adding, replacing also refreshes the offset display for the reselected
            ' element.
            MainFormManager.RefreshOffsetDisplay()
            MainFormManager.RefreshPreview()
        End If
        Call Logger.DebugEnd("ElementsForm.ReplaceElement()")
    End Sub

    Private Sub ElementsListView_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles ElementsListView.ItemDrag
        Call Logger.DebugStartHandler("PreviewForm.ElementsListView_ItemDrag()")

        ' SelectedResource is the object dragged, offered with the Copy effect.
        Me.ElementsListView.DoDragDrop(SelectedResource, DragDropEffects.Copy)

        Call Logger.DebugEndHandler("PreviewForm.ElementsListView_ItemDrag()")
    End Sub
End Class
