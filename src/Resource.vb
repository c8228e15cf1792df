''' <summary>
''' Regroups a resource's files, in the constructor, into a tree of template, layer, file name and
''' file data; files lacking a template, a known template or a layer are skipped. Each file-data
''' node follows its template's color mode: Files mode keys files by number, with a later one
''' replacing an earlier one, and Mask mode keeps one regular and one mask file. Mask names are
''' gathered upward through HashSets, with each node computing its own once, from file MaskIDs or
''' from mask-image colors matched in the database. Masks keeps only names the database knows,
''' sorted, with propagating ones included optionally.
''' </summary>
Public Class RMXGEN_OrganizedResource
#Region "Properties"
    Public Property Templates As Dictionary(Of String, RMXGEN_OrganizedResourceTemplate)
    Public Property Authors As List(Of String)
    Public Property Notes As String
    Public Property Part As String
    Public Property IconBitmap As Bitmap
    Public Property IsIconLoaded As Boolean
    Public Property Name As String
    Private ResourceReference As RMXGEN_Resource
#End Region

#Region "Constructor"
    Public Sub New(resource As RMXGEN_Resource, resourceTemplates As Dictionary(Of String, RMXGEN_Template))
        ' Migrating resource attributes
        Name = resource.Name
        ResourceReference = resource
        Authors = resource.Authors
        Notes = resource.Notes
        Part = resource.Part
        IconBitmap = Nothing
        IsIconLoaded = False

        Templates = New Dictionary(Of String, RMXGEN_OrganizedResourceTemplate)
        ' Migrate Files and Template Associations
        For Each kvp In resource.Files
            Dim ct As String = kvp.Value.Template
            If ct Is Nothing Then Continue For
            If Not resourceTemplates.ContainsKey(ct) Then Continue For
            If Not Templates.ContainsKey(ct) Then Templates.Add(ct, New RMXGEN_OrganizedResourceTemplate(resourceTemplates(ct)))
            Templates(ct).AddFileToLayer(kvp.Key, kvp.Value)
        Next
    End Sub
#End Region

#Region "Icon Methods"
    Public Function Icon() As Bitmap
        If Not IsIconLoaded Then LoadIcon()
        Return IconBitmap
    End Function

    Private Sub LoadIcon()
        IconBitmap = ResourceReference.ResourceIcon()
    End Sub
#End Region

#Region "Masks Methods"
    Public Function Masks(Optional includesPropagated As Boolean = True) As List(Of String)
        Dim coloringMasks As New List(Of String)
        Dim propagatedMasks As New List(Of String)
        Dim uniqueMasks As New HashSet(Of String)

        ' Getting a list of unique Masks on each resource
        For Each template In Templates.Values
            uniqueMasks.UnionWith(template.Masks())
        Next

        For Each m In uniqueMasks
            If Not Program.database.MaskColors.ContainsKey(m) Then
                Continue For
            ElseIf Program.database.MaskColors(m).Propagates = True Then
                propagatedMasks.Add(m)
            Else
                coloringMasks.Add(m)
            End If
        Next

        ' If Needed, return the full list of masks
        If includesPropagated Then
            Dim output As List(Of String) = coloringMasks.Concat(propagatedMasks).ToList
            output.Sort()
            Return output
            ' Otherwise, return only the coloring masks
        Else
            coloringMasks.Sort()
            Return coloringMasks
        End If
    End Function
#End Region

#Region "Retrieval Methods"
    Public Function TemplateLayerFileData(templateKey As String, layerKey As String) As Dictionary(Of String, RMXGEN_OrganizedResourceFileData)
        Dim Output As New Dictionary(Of String, RMXGEN_OrganizedResourceFileData)
        If Templates.ContainsKey(templateKey) Then
            If Templates(templateKey).Layers.ContainsKey(layerKey) Then
                Output = Templates(templateKey).Layers(layerKey).FileData
            End If
        End If
        Return Output
    End Function

#End Region
End Class

Public Class RMXGEN_OrganizedResourceTemplate
#Region "Properties"
    Public Property Key As String
    Public Property Coloring As RMXGEN_Template.COLOR_MODE
    Public Property Dimension As Size
    Public Property Layers As Dictionary(Of String, RMXGEN_OrganizedResourceLayer)
#End Region

#Region "Constructor"
    Public Sub New(template As RMXGEN_Template)
        Key = template.Key
        Coloring = template.Coloring
        Dimension = template.Dimension.ToSize()
        Layers = New Dictionary(Of String, RMXGEN_OrganizedResourceLayer)
    End Sub
#End Region

#Region "File Methods"
    Public Sub AddFileToLayer(fileKey As String, resourceFile As RMXGEN_ResourceFile)
        Dim lyrk As String = resourceFile.Layer
        If lyrk Is Nothing Then Exit Sub
        If Not Layers.ContainsKey(lyrk) Then Layers.Add(lyrk, New RMXGEN_OrganizedResourceLayer(Coloring))
        Layers(lyrk).AddFileData(fileKey, resourceFile)
    End Sub
#End Region

#Region "Masks Methods"
    Public Function Masks() As List(Of String)
        Dim uniqueMasks As New HashSet(Of String)

        For Each layer In Layers.Values
            uniqueMasks.UnionWith(layer.Masks)
        Next

        Return uniqueMasks.ToList
    End Function
#End Region

End Class

Public Class RMXGEN_OrganizedResourceLayer
#Region "Properties"
    Public Property Coloring As RMXGEN_Template.COLOR_MODE
    Public Property FileData As Dictionary(Of String, RMXGEN_OrganizedResourceFileData)
#End Region

#Region "Constructors"
    Public Sub New(colorMode As RMXGEN_Template.COLOR_MODE)
        Coloring = colorMode
        FileData = New Dictionary(Of String, RMXGEN_OrganizedResourceFileData)
    End Sub
#End Region

#Region "File Methods"
    Public Sub AddFileData(fileKey As String, resourceFile As RMXGEN_ResourceFile)
        If Not FileData.ContainsKey(resourceFile.Name) Then FileData.Add(resourceFile.Name, New RMXGEN_OrganizedResourceFileData(Coloring))
        FileData(resourceFile.Name).AddResourceFile(fileKey, resourceFile)
    End Sub
#End Region

#Region "Masks Methods"
    Public Function Masks() As List(Of String)
        Dim uniqueMasks As New HashSet(Of String)

        For Each fileset In FileData.Values
            uniqueMasks.UnionWith(fileset.Masks)
        Next

        Return uniqueMasks.ToList
    End Function

#End Region

End Class

Public Class RMXGEN_OrganizedResourceFileData
#Region "Properties"
    Public Property Coloring As RMXGEN_Template.COLOR_MODE
    Public Property MaskModeRegularFile As RMXGEN_OrganizedResourceFile
    Public Property MaskModeMaskFile As RMXGEN_OrganizedResourceFile
    Public Property AreMaskFilesAnalyzed As Boolean
    Public Property FileModeFiles As Dictionary(Of Integer, RMXGEN_OrganizedResourceFile)
#End Region

#Region "Private Properties"
    Private MaskColors As HashSet(Of String)
#End Region

#Region "Constructor"
    Public Sub New(colorMode As RMXGEN_Template.COLOR_MODE)
        Coloring = colorMode
        FileModeFiles = New Dictionary(Of Integer, RMXGEN_OrganizedResourceFile)
        MaskModeRegularFile = Nothing
        MaskModeMaskFile = Nothing
        AreMaskFilesAnalyzed = False
    End Sub
#End Region

#Region "Resource File Methods"
    Public Sub AddResourceFile(fileKey As String, resourceFile As RMXGEN_ResourceFile)
        ' Appropriately placing the Resource File in the appropriate structure
        Select Case Coloring
            Case RMXGEN_Template.COLOR_MODE.Files
                If Not FileModeFiles.ContainsKey(resourceFile.FileNumber) Then
                    FileModeFiles.Add(resourceFile.FileNumber, New RMXGEN_OrganizedResourceFile(fileKey, resourceFile))
                Else
                    FileModeFiles(resourceFile.FileNumber) = New RMXGEN_OrganizedResourceFile(fileKey, resourceFile)
                End If
            Case RMXGEN_Template.COLOR_MODE.Mask
                If resourceFile.IsMaskFile Then MaskModeMaskFile = New RMXGEN_OrganizedResourceFile(fileKey, resourceFile) Else MaskModeRegularFile = New RMXGEN_OrganizedResourceFile(fileKey, resourceFile)
        End Select
    End Sub

#End Region

#Region "Masks Methods"
    Public Function Masks() As List(Of String)
        If Not AreMaskFilesAnalyzed Then AnalyseMaskColors()
        Return MaskColors.ToList
    End Function

    Private Sub AnalyseMaskColors()
        ' Create the Analysis HashList
        MaskColors = New HashSet(Of String)

        Select Case Coloring
            Case RMXGEN_Template.COLOR_MODE.Files
                ' Adding Mask ID from each file
                AnalyseMaskColorsForFileMode()
            Case RMXGEN_Template.COLOR_MODE.Mask
                ' Performing Mask Color analysis
                AnalyseMaskColorsForMaskMode()
        End Select

        ' Mask Colors Analysis completed
        AreMaskFilesAnalyzed = True
    End Sub

    Private Sub AnalyseMaskColorsForFileMode()
        For Each VARIABLE In FileModeFiles.Values
            MaskColors.Add(VARIABLE.FileInfo.MaskID)
        Next
    End Sub

    Private Sub AnalyseMaskColorsForMaskMode()

        ' Exits if the file doesn't exist... Should never happen though...
        If MaskModeMaskFile Is Nothing Then Exit Sub
        If Not IO.File.Exists(MaskModeMaskFile.FilePath) Then Exit Sub

        ' Retrieve the list of Mask Colors
        Dim ifMaskList As List(Of Color) = ImageProcessor.GetImageColors(MaskModeMaskFile.FilePath)

        ' Outputting the list of declared masks
        For Each k In ifMaskList
            Dim msk As RMXGEN_MaskColor = Program.database.GetMaskFromColor(k)
            If msk IsNot Nothing Then MaskColors.Add(msk.Key)
        Next

    End Sub
#End Region
End Class

Public Class RMXGEN_OrganizedResourceFile
#Region "Properties"
    Public Property FileInfo As RMXGEN_ResourceFile
    Public Property FilePath As String
#End Region

#Region "Constructor"
    Public Sub New(fileName As String, resourceFile As RMXGEN_ResourceFile)
        FileInfo = resourceFile
        FilePath = IO.Path.Combine(IO.Path.Combine(Program.database.ResourceDirectory, resourceFile.Name), $"{fileName}.png")
    End Sub
#End Region
End Class
