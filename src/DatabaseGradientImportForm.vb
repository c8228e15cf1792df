''' <summary>
''' Lets the user choose which gradients from an incoming list to add to an existing name-keyed
''' gradient dictionary, optionally putting a prefix before their names. On load it fills a checked
''' list view with one row per incoming gradient and compares each one's colors with every existing
''' gradient, so duplicates start unchecked and show the matching key. Edits to the prefix box
''' relabel the rows immediately. The import button adds each checked gradient under a free key, and
''' both buttons close the form. The dictionary and list are reference types held by the form, so
''' the caller sees their changes.
''' </summary>
Public Class DatabaseGradientImportForm

    ''''''''''''''''''
    ' Class variables
    ''''''''''''''''''

    Private myGradients As Dictionary(Of String, RMXGEN_Gradient)
    Private gradientList As List(Of RMXGEN_Gradient)

    Private prefix As String
    ''' <summary>
    ''' Set while the form writes the prefix itself, so the TextChanged handler ignores that write.
    ''' </summary>
    Private updatingPrefixTextBox As Boolean = False

    '''''''''''''''
    ' Initialization
    '''''''''''''''

    Public Sub New(ByVal prefix As String, ByVal myGradients As Dictionary(Of String, RMXGEN_Gradient), ByVal gradientList As List(Of RMXGEN_Gradient))
        InitializeComponent()
        Me.prefix = prefix
        Me.myGradients = myGradients
        Me.gradientList = gradientList
    End Sub

    Private Sub DatabaseGradientImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set prefix
        updatingPrefixTextBox = True
        PrefixTextBox.Text = prefix
        updatingPrefixTextBox = False

        ' Set breaks
        GradientListView.BeginUpdate()
        ' Rows are added in list order, so each row's index equals its gradientList index; the
        ' TextChanged and import handlers rely on this.
        GradientListView.Items.Clear()

        ' Import gradients
        Dim prefixName As String = If(prefix = "", "", String.Format("{0} ", prefix))
        For i As Integer = 0 To gradientList.Count - 1
            Dim gradient As RMXGEN_Gradient = gradientList(i)
            ' Blank names and categories are filled in on the incoming gradient itself, e.g. the
            ' third gradient with no name becomes "Gradient 3".
            If gradient.Name = "" Then gradient.Name = String.Format("Gradient {0}", i + 1)
            If gradient.Category = "" Then gradient.Category = "Other"

            Dim gradientColorList As List(Of RMXGEN_Color) = gradient.ColorArray()

            Dim prevBreakName As String = Nothing

            For Each prevGradientPair As KeyValuePair(Of String, RMXGEN_Gradient) In myGradients

                ' Prepare colors
                Dim prevGradientColorList As List(Of RMXGEN_Color) = prevGradientPair.Value.ColorArray()

                ' Two gradients match only when they have the same number of colors and equal R, G
                ' and B at every position; no other color fields are compared. The first matching
                ' key found ends the search.
                Dim match As Boolean = prevGradientColorList.Count = gradientColorList.Count
                If match Then
                    For j As Integer = 0 To prevGradientColorList.Count - 1
                        If prevGradientColorList(j).R <> gradientColorList(j).R OrElse prevGradientColorList(j).G <> gradientColorList(j).G OrElse prevGradientColorList(j).B <> gradientColorList(j).B Then
                            match = False
                            Exit For
                        End If
                    Next
                End If

                If match Then
                    prevBreakName = prevGradientPair.Key
                    Exit For
                End If
            Next

            ' Add resources
            GradientImageList.Images.Add(gradient.Icon(16, False))

            ' Add item to the listview
            Dim item As ListViewItem = GradientListView.Items.Add(String.Format("{0}{1}", prefixName, gradient.Name))
            item.ImageIndex = i
            item.SubItems.Add(gradient.Category)
            ' A gradient already present under some key shows that key and starts unchecked; a new
            ' one shows "---" and starts checked.
            If prevBreakName IsNot Nothing Then
                item.SubItems.Add(prevBreakName)
                item.Checked = False
            Else
                item.SubItems.Add("---")
                item.Checked = True
            End If
        Next

        GradientListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        GradientListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
        GradientListView.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.ColumnContent)
        GradientListView.EndUpdate()
    End Sub

    '''''''''''''
    ' Event Calls
    '''''''''''''
    Private Sub PrefixTextBox_TextChanged(sender As Object, e As EventArgs) Handles PrefixTextBox.TextChanged
        ' Do nothing if updating
        If updatingPrefixTextBox Then Exit Sub

        ' Get and update
        Dim _prefix As String = Trim(PrefixTextBox.Text)
        ' Whitespace is trimmed first; if the trimmed text equals the current prefix, the labels
        ' are left untouched.
        If _prefix <> prefix Then
            prefix = _prefix

            Dim prefixName As String = If(prefix = "", "", String.Format("{0} ", prefix))
            For i As Integer = 0 To gradientList.Count - 1
                ' Labels are rebuilt from the gradientList names, so repeated edits never stack
                ' prefixes.
                GradientListView.Items.Item(i).SubItems.Item(0).Text = String.Format("{0}{1}", prefixName, gradientList(i).Name)
            Next
        End If
    End Sub

    Private Sub ImportButton_Click(sender As Object, e As EventArgs) Handles ImportButton.Click
        ' Import gradients

        Dim prefixName As String = If(prefix = "", "", String.Format("{0} ", prefix))
        For i As Integer = 0 To gradientList.Count - 1
            If Not GradientListView.Items.Item(i).Checked Then
                Continue For
            End If

            ' The chosen key is written back to the list's gradient before Clone is called, so the
            ' added object is made from the renamed gradient.
            Dim key As String = GetAvailableGradientKey(String.Format("{0}{1}", prefixName, gradientList(i).Name))
            gradientList(i).Name = key
            myGradients.Add(key, CType(gradientList(i).Clone, RMXGEN_Gradient))
        Next

        ' Leave the dialog
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns baseKey if it is unused; otherwise it appends the lowest free number from 1 up, so
    ''' with "Db Blue" and "Db Blue 1" taken it returns "Db Blue 2".
    ''' </summary>
    Private Function GetAvailableGradientKey(ByVal baseKey As String) As String
        If Not myGradients.ContainsKey(baseKey) Then
            Return baseKey
        Else
            Dim id As Integer = 1
            While myGradients.ContainsKey(String.Format("{0} {1}", baseKey, id))
                id += 1
            End While

            Return String.Format("{0} {1}", baseKey, id)
        End If
    End Function

    ''' <summary>
    ''' Closes without changing the dictionary, but names and categories filled in during load stay
    ''' on the list's gradients.
    ''' </summary>
    Private Sub CancelImportButton_Click(sender As Object, e As EventArgs) Handles CancelImportButton.Click
        ' Leave the dialog
        Me.Close()
    End Sub
End Class
