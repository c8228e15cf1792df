' Holds the program's whole configuration in memory: parts, categories, templates, template
' configurations, gradients and their categories, mask colours, a randomizer, image resources, and
' icon bitmaps drawn from the gradients. Each collection has a Clone and Overwrite pair. Values
' pass through their own Clone both on the way out and on the way in, so a copy handed out is kept
' apart from the stored entries until it is written back through Overwrite. Add, Delete and lookup
' methods check the key first, log a Serilog warning on a missing or duplicate key, and never
' throw for that case. Two sets of data are derived and must be rebuilt after their sources
' change: OrganizedResources, built from Resources and Templates, and the two icon dictionaries,
' built from Gradients.
Imports System.IO
Imports Newtonsoft.Json
Imports Serilog

Public Class RMXGEN_Database
    'Constantes
    Public Property DatabaseDirectory As String = Path.Combine(Directory.GetCurrentDirectory(), "data")
    Public Property ResourceDirectory As String = Path.Combine(Directory.GetCurrentDirectory(), "resources")
    Public Property Version As Integer = 1
    'Fichiers de configuration 
    Public Property Parts As New RMXGEN_Parts()
    Public Property Categories As New Dictionary(Of String, RMXGEN_Category)
    Public Property TemplateConfigurations As New Dictionary(Of String, RMXGEN_TemplateConfiguration)
    Public Property Templates As New Dictionary(Of String, RMXGEN_Template)
    Public Property Gradients As New Dictionary(Of String, RMXGEN_Gradient)
    Public Property GradientCategories As New Dictionary(Of String, String)
    Public Property MaskColors As New Dictionary(Of String, RMXGEN_MaskColor)
    Public Property Randomizer As New RMXGEN_Randomizer()
    'Collection de ressources
    Public Property Resources As New Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource)
    Public Property OrganizedResources As New Dictionary(Of String, RMXGEN_OrganizedResource)
    'Collection in-memory de gradients générés par le module de modification de gradient et servant aux outils de fusion
    Public Property GeneratedBorderlessGradientIcons16 As New Dictionary(Of String, Bitmap)
    Public Property GeneratedBorderedGradientIcons24 As New Dictionary(Of String, Bitmap)

    Public Function CloneParts() As RMXGEN_Parts
        Return Parts.Clone()
    End Function
    Public Sub OverwriteParts(clone As RMXGEN_Parts)
        ' The argument is cloned again, so the caller can keep editing its copy without touching
        ' the stored parts.
        Parts = clone.Clone()
    End Sub

    Public Function CloneCategories() As Dictionary(Of String, RMXGEN_Category)
        Dim clone As New Dictionary(Of String, RMXGEN_Category)
        For Each kv In Categories
            clone.Add(kv.Key, kv.Value.Clone())
        Next
        Return clone
    End Function
    Public Sub OverwriteCategories(clone As Dictionary(Of String, RMXGEN_Category))
        ' A new dictionary replaces the old one rather than clearing it, so any reference taken
        ' earlier to the old Categories keeps its former contents.
        Categories = New Dictionary(Of String, RMXGEN_Category)
        For Each kv In clone
            Categories.Add(kv.Key, kv.Value.Clone())
        Next
    End Sub

    ''' <summary>
    ''' Returns the stored instance itself, not a clone, so changes made by the caller apply
    ''' directly. A missing key gives Nothing and a warning.
    ''' </summary>
    Public Function Category(key As String) As RMXGEN_Category
        If Categories.ContainsKey(key) Then
            Return Categories(key)
        Else
            Serilog.Log.Warning($"Cannot return category '{key}', as it doesn't exist.")
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Drops from every category each part name that is no longer in Parts.Order. It should be
    ''' called after parts are removed so categories do not point at parts that no longer exist.
    ''' </summary>
    Public Sub CleanCategories()
        For Each category As RMXGEN_Category In Categories.Values
            ' ToList takes a snapshot because RemovePart changes category.Parts while the loop
            ' runs.
            For Each partName In category.Parts.ToList()
                If Not Parts.Order.Contains(partName) Then
                    category.RemovePart(partName)
                End If
            Next
        Next
    End Sub

    Public Sub AddCategory(key As String)
        If Not Categories.ContainsKey(key) Then
            Serilog.Log.Debug($"Adding category '{key}' to the database.")
            Categories.Add(key, New RMXGEN_Category(key))
        Else
            Serilog.Log.Warning($"Cannot add category '{key}' to the database, as it already exists.")
        End If
    End Sub
    Public Sub DeleteCategory(key As String)
        If Categories.ContainsKey(key) Then
            Serilog.Log.Debug($"Deleting category '{key}' from the database.")
            Categories.Remove(key)
        Else
            Serilog.Log.Warning($"Cannot delete category '{key}' from the database, as it doesn't exist.")
        End If
    End Sub

    Public Sub AddPartToCategory(categoryKey As String, partName As String)
        If Categories.ContainsKey(categoryKey) Then
            Categories(categoryKey).AddPart(partName)
        Else
            Serilog.Log.Warning($"Cannot add part '{partName}' to category '{categoryKey}', as the category doesn't exist.")
        End If
    End Sub

    ''' <summary>
    ''' Maps each part name in the category to its entry in Parts.Details, falling back to the name
    ''' itself when there is no entry. For example, parts {"a","b"} with Details only for "a" give
    ''' {"a"→Details("a"), "b"→"b"}. An unknown category gives an empty dictionary, without a
    ''' warning.
    ''' </summary>
    Public Function CategoryParts(key As String) As Dictionary(Of String, String)
        Dim pool As New Dictionary(Of String, String)
        If Categories.ContainsKey(key) Then
            For Each partName In Categories(key).Parts
                If Parts.Details.ContainsKey(partName) Then
                    pool.Add(partName, Parts.Details(partName))
                Else
                    pool.Add(partName, partName)
                End If
            Next
        End If
        Return pool
    End Function

    Public Function CloneRandomizer() As RMXGEN_Randomizer
        Return Randomizer.Clone()
    End Function
    Public Sub OverwriteRandomizer(clone As RMXGEN_Randomizer)
        Randomizer = clone.Clone()
    End Sub

    ''' <summary>
    ''' No existence check is made here, so this both adds a part and updates one already present.
    ''' </summary>
    Public Sub SetPartToRandomizer(partName As String, probability As Integer)
        Serilog.Log.Debug($"Setting part '{partName}' with probability '{probability}' to the database randomize.")
        Randomizer.SetPartProbability(partName, probability)
    End Sub
    Public Sub RemovePartFromRandomizer(partName As String)
        If Randomizer.HasPart(partName) Then
            Serilog.Log.Debug($"Deleting part '{partName}' from the database randomize.")
            Randomizer.DeletePart(partName)
        Else
            Serilog.Log.Warning($"Cannot delete part '{partName}' to the database randomizer, as the part doesn't exist.")
        End If
    End Sub
    ''' <summary>
    ''' Brings the randomizer in line with Parts.Order in two passes. First, each part it lacks is
    ''' added with probability 0, so a new part is known but never picked. Then each part no longer
    ''' in the order is deleted. For example, order {A,B} and randomizer {B,C} end as {A:0,
    ''' B:unchanged}.
    ''' </summary>
    Public Sub CleanRandomizer()
        For Each partName In Parts.Order
            If Not Randomizer.HasPart(partName) Then
                Randomizer.SetPartProbability(partName, 0)
            End If
        Next
        ' ToList snapshots the keys, since DeletePart changes the collection being looped over.
        For Each partName In Randomizer.GetPartsKeys.ToList()
            If Not Parts.Order.Contains(partName) Then
                Randomizer.DeletePart(partName)
            End If
        Next
    End Sub

    Public Sub AddTemplateConfiguration(key As String, name As String, description As String)
        If Not TemplateConfigurations.ContainsKey(key) Then
            TemplateConfigurations.Add(key, New RMXGEN_TemplateConfiguration(name, description))
        Else
            Serilog.Log.Warning($"Cannot add template configuration '{key}' to the database, as it already exists.")
        End If
    End Sub
    Public Function CloneTemplateConfigurations() As Dictionary(Of String, RMXGEN_TemplateConfiguration)
        Dim clone As New Dictionary(Of String, RMXGEN_TemplateConfiguration)
        For Each kv In TemplateConfigurations
            clone.Add(kv.Key, kv.Value.Clone())
        Next
        Return clone
    End Function
    Public Sub OverwriteTemplateConfigurations(clone As Dictionary(Of String, RMXGEN_TemplateConfiguration))
        TemplateConfigurations = New Dictionary(Of String, RMXGEN_TemplateConfiguration)
        For Each kv In clone
            TemplateConfigurations.Add(kv.Key, kv.Value.Clone())
        Next
    End Sub

    Public Function CloneTemplates() As Dictionary(Of String, RMXGEN_Template)
        Dim clone As New Dictionary(Of String, RMXGEN_Template)
        For Each kv In Templates
            clone.Add(kv.Key, kv.Value.Clone())
        Next
        Return clone
    End Function
    Public Sub OverwriteTemplates(clone As Dictionary(Of String, RMXGEN_Template))
        Templates = New Dictionary(Of String, RMXGEN_Template)
        For Each kv In clone
            Templates.Add(kv.Key, kv.Value.Clone())
        Next
    End Sub

    Public Function Template(key As String) As RMXGEN_Template
        If Templates.ContainsKey(key) Then
            Return Templates(key)
        Else
            Serilog.Log.Warning($"Cannot return template '{key}', as it doesn't exist.")
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' A clone of the argument is stored, so later edits to the caller's template do not reach the
    ''' database.
    ''' </summary>
    Public Sub AddTemplate(key As String, template As RMXGEN_Template)
        If Not Templates.ContainsKey(key) Then
            Templates.Add(key, template.Clone)
        Else
            Serilog.Log.Warning($"Cannot add template '{key}' to the database, as it already exists.")
        End If
    End Sub
    ''' <summary>
    ''' Returns an empty string, not Nothing, when the template or its layer is missing, so callers
    ''' should test for the empty string.
    ''' </summary>
    Public Function PartAssociatedWithLayerTemplate(template As String, layer As String) As String
        If Templates.ContainsKey(template) AndAlso Templates(template).Layers.ContainsKey(layer) Then
            Return Templates(template).Layers(layer).AssociatedPart
        End If
        Return ""
    End Function

    Public Function CloneMaskColors() As Dictionary(Of String, RMXGEN_MaskColor)
        Dim clone As New Dictionary(Of String, RMXGEN_MaskColor)
        For Each kv In MaskColors
            clone.Add(kv.Key, kv.Value.Clone())
        Next
        Return clone
    End Function
    Public Sub OverwriteMaskColors(clone As Dictionary(Of String, RMXGEN_MaskColor))
        MaskColors = New Dictionary(Of String, RMXGEN_MaskColor)
        For Each kv In clone
            MaskColors.Add(kv.Key, kv.Value.Clone())
        Next
    End Sub
    ''' <summary>
    ''' Categories are added to the clone, never to maskdata, and the clone is stored only when the
    ''' key is free. A duplicate key leaves the existing entry unchanged.
    ''' </summary>
    Public Sub AddMaskColor(key As String, maskdata As RMXGEN_MaskColor, categories As List(Of String))
        Dim clone = maskdata.Clone
        If Not MaskColors.ContainsKey(key) Then
            For Each category As String In categories
                clone.AddCategory(category)
            Next
            MaskColors(key) = clone
        Else
            Serilog.Log.Warning($"Cannot add maskColor '{key}', as the key already exists.")
        End If
    End Sub
    ''' <summary>
    ''' Returns the first mask whose IsMyColor accepts the colour, in dictionary order. If none
    ''' does, the result is Nothing.
    ''' </summary>
    Public Function GetMaskFromColor(color As Color) As RMXGEN_MaskColor
        Return MaskColors.Values.FirstOrDefault(Function(mask) mask.IsMyColor(color))
    End Function
    ''' <summary>
    ''' A new list is built on each call, so later changes to MaskColors are not reflected in a list
    ''' already returned.
    ''' </summary>
    Public Function PropagatedMaskColorList() As List(Of RMXGEN_MaskColor)
        Return MaskColors.Values.Where(Function(mask) mask.Propagates).ToList
    End Function

    ''' <summary>
    ''' Values are strings, so they are copied directly without a Clone call.
    ''' </summary>
    Public Function CloneGradientCategories() As Dictionary(Of String, String)
        Dim clone As New Dictionary(Of String, String)
        For Each kv In GradientCategories
            clone.Add(kv.Key, kv.Value)
        Next
        Return clone
    End Function
    Public Sub OverwriteGradientCategories(clone As Dictionary(Of String, String))
        GradientCategories = New Dictionary(Of String, String)
        For Each kv In clone
            GradientCategories.Add(kv.Key, kv.Value)
        Next
    End Sub
    Public Sub AddGradientCategory(name As String, description As String)
        If Not GradientCategories.ContainsKey(name) Then
            GradientCategories.Add(name, description)
        Else
            Serilog.Log.Warning($"Cannot add Gradient Category '{name}', as it already exists.")
        End If
    End Sub

    Public Function CloneGradients() As Dictionary(Of String, RMXGEN_Gradient)
        Dim clone As New Dictionary(Of String, RMXGEN_Gradient)
        For Each kv In Gradients
            clone.Add(kv.Key, kv.Value.Clone())
        Next
        Return clone
    End Function
    Public Sub OverwriteGradients(clone As Dictionary(Of String, RMXGEN_Gradient))
        Gradients = New Dictionary(Of String, RMXGEN_Gradient)
        For Each kv In clone
            Gradients.Add(kv.Key, kv.Value.Clone())
        Next
    End Sub
    ''' <summary>
    ''' Two checks apply: the name must be free, and no stored gradient may be Equal to this one
    ''' under another name. This instance is stored as passed, without Clone, so later changes to it
    ''' show in the database.
    ''' </summary>
    Public Sub AddGradient(gradient As RMXGEN_Gradient)
        'On vérifie que le nom n'est pas déjà utilisé
        If Not Gradients.ContainsKey(gradient.Name) Then
            'On s'assure que le gradient n'est pas déjà présent dans la database
            If Not GradientExists(gradient) Then
                Gradients.Add(gradient.Name, gradient)
            Else
                Serilog.Log.Warning($"Cannot add Gradient '{gradient.Name}', as it already exists inside the database.")
            End If
        Else
            Serilog.Log.Warning($"Cannot add Gradient '{gradient.Name}', as the name already exists.")
        End If
    End Sub
    ''' <summary>
    ''' A linear scan using RMXGEN_Gradient.Equals, so the cost grows with the number of gradients.
    ''' </summary>
    Public Function GradientExists(gradient As RMXGEN_Gradient) As Boolean
        For Each kv In Gradients
            If kv.Value.Equals(gradient) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' These three overloads differ only in the source data given to the RMXGEN_Gradient
    ''' constructor. Unlike the overload above, they check only the name, not whether equal content
    ''' already exists.
    ''' </summary>
    Public Sub AddGradient(name As String, category As String, data As Dictionary(Of Byte, RMXGEN_Color))
        If Not Gradients.ContainsKey(name) Then
            Gradients.Add(name, New RMXGEN_Gradient(name, category, data))
        Else
            Serilog.Log.Warning($"Cannot add Gradient '{name}', as it already exists.")
        End If
    End Sub
    Public Sub AddImportedGradient(name As String, category As String, colorString As String)
        If Not Gradients.ContainsKey(name) Then
            Gradients.Add(name, New RMXGEN_Gradient(name, category, colorString))
        Else
            Serilog.Log.Warning($"Cannot add Gradient '{name}', as it already exists.")
        End If
    End Sub
    Public Sub AddGeneratedGradient(name As String, category As String, colorData As Dictionary(Of Byte, Color))
        If Not Gradients.ContainsKey(name) Then
            Gradients.Add(name, New RMXGEN_Gradient(name, category, colorData))
        Else
            Serilog.Log.Warning($"Cannot add Gradient '{name}', as it already exists.")
        End If
    End Sub
    ''' <summary>
    ''' Old bitmaps are disposed before the dictionaries are replaced, releasing their GDI
    ''' resources. Any bitmap a caller took from the old dictionaries is unusable after this call.
    ''' </summary>
    Public Sub RegenerateGradientIcons()
        DisposeIcons(GeneratedBorderlessGradientIcons16)
        DisposeIcons(GeneratedBorderedGradientIcons24)
        GeneratedBorderlessGradientIcons16 = New Dictionary(Of String, Bitmap)
        GeneratedBorderedGradientIcons24 = New Dictionary(Of String, Bitmap)
        For Each kv In Gradients
            GeneratedBorderlessGradientIcons16.Add(kv.Key, kv.Value.Icon(16, False))
            GeneratedBorderedGradientIcons24.Add(kv.Key, kv.Value.Icon(24, True))
        Next
    End Sub
    ''' <summary>
    ''' Skips null dictionaries and null entries, so this works before the first regeneration.
    ''' </summary>
    Private Shared Sub DisposeIcons(icons As Dictionary(Of String, Bitmap))
        If icons Is Nothing Then Return
        For Each bmp In icons.Values
            bmp?.Dispose()
        Next
    End Sub
    ''' <summary>
    ''' Picks a category uniformly from the list, then a gradient of that category. The pool starts
    ''' with an empty placeholder at index 0, and landing on it returns Nothing. With 3 matching
    ''' gradients the pool holds 4 slots, Int(Rnd()*4) gives 0 to 3, and the chance of Nothing is 1
    ''' in 4. An empty category list makes the first index 0 into an empty list, which throws.
    ''' </summary>
    Public Function GetRandomGradientAmongstCategories(gradientCategories As List(Of String)) As String
        Randomize()
        Dim randomCategory = gradientCategories(CInt(Int(Rnd() * gradientCategories.Count)))
        Dim pool As New List(Of String) From {""}
        ' Gradients come from Program.database, not from this instance's own Gradients property.
        For Each kv In Program.database.Gradients
            If kv.Value.Category = randomCategory Then pool.Add(kv.Key)
        Next
        Dim index As Integer = CInt(Int(Rnd() * pool.Count))
        If index > 0 Then Return pool(index)
        Return Nothing
    End Function

    Public Function CloneResources() As Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource)
        Dim clone As New Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource)
        For Each kv In Resources
            clone.TryAdd(kv.Key, kv.Value.Clone())
        Next
        Return clone
    End Function
    ''' <summary>
    ''' OrganizeResources is rerun at the end so OrganizedResources matches the resources just
    ''' loaded.
    ''' </summary>
    Public Sub OverwriteResources(clone As Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource))
        Resources = New Concurrent.ConcurrentDictionary(Of String, RMXGEN_Resource)
        For Each kv In clone
            Resources.TryAdd(kv.Key, kv.Value.Clone())
        Next
        OrganizeResources()
    End Sub
    ''' <summary>
    ''' Tags are trimmed, blank ones are dropped, and duplicates merge in the HashSet. The order of
    ''' the returned list is not defined.
    ''' </summary>
    Public Function FullTagList() As List(Of String)
        Dim imageTagList As New HashSet(Of String)
        For Each res In Resources.Values
            imageTagList.UnionWith(res.Tags.Select(Function(tag) tag.Trim()).Where(Function(tag) Not String.IsNullOrEmpty(tag)))
        Next
        Return imageTagList.ToList
    End Function
    ''' <summary>
    ''' Unlike tags, authors are neither trimmed nor filtered, so entries that differ only by spaces
    ''' stay separate.
    ''' </summary>
    Public Function FullAuthorList() As List(Of String)
        Dim imageAuthorList As New HashSet(Of String)
        For Each res In Resources.Values
            imageAuthorList.UnionWith(res.Authors)
        Next
        Return imageAuthorList.ToList
    End Function

    ''' <summary>
    ''' A resource must list the category and have exactly this part. It then passes if any of its
    ''' tags is in tags, or if emptyTagAllowed is set and it has no tags or holds an empty tag.
    ''' OrElse binds looser than AndAlso, which gives this grouping. For example, a resource with
    ''' tags {""} passes only when emptyTagAllowed is True, unless tags also contains "".
    ''' </summary>
    Public Function FilteredResources(category As String, part As String, tags As List(Of String), emptyTagAllowed As Boolean) As Dictionary(Of String, RMXGEN_Resource)
        Return Resources.Where(Function(kv)
                                   If kv.Value.Categories.Contains(category) AndAlso kv.Value.Part = part Then
                                       Return kv.Value.Tags.Any(Function(tag) tags.Contains(tag)) OrElse emptyTagAllowed AndAlso (kv.Value.Tags.Count = 0 OrElse kv.Value.Tags.Contains(""))
                                   End If
                                   Return False
                               End Function
               ).ToDictionary(
                   Function(kv) kv.Key,
                   Function(kv) kv.Value
               )
    End Function

    ''' <summary>
    ''' Rebuilt from scratch out of Resources and Templates. It must be called again after either
    ''' one changes, or OrganizedResources holds outdated data.
    ''' </summary>
    Public Sub OrganizeResources()
        OrganizedResources = New Dictionary(Of String, RMXGEN_OrganizedResource)
        For Each resource In Resources
            OrganizedResources.Add(resource.Key, New RMXGEN_OrganizedResource(resource.Value, Templates))
        Next
    End Sub

End Class
