''' <summary>
''' A small database written into data/ and resources/ of the current folder, through the
''' program's own classes:
''' - parts Body, Hair and Hat; categories Male (Body, Hair) and Female (Body, Hat);
''' - templates "chara" (48x48, 2x2 tiles) and "face" (32x32), Mask colouring, each placed in a
'''   configuration of its own: "sheet" (chara, 4x2 per sheet) and "faces" (face, 4x2 per sheet);
''' - mask colours "skin" (green, not propagated) and "hair" (blue, propagated);
''' - gradients Peach and Olive (category skin) and Azure (category hair);
''' - resources body_a and body_b (Body; Male and Female; tags human / elf), hair_a (Hair; Male;
'''   tag short) and hat_a (Hat; Female; no tags). Each picture is a Grey rectangle per tile; its
'''   mask covers the rectangle less a 2-pixel border in the resource's mask colour.
''' </summary>
Public Module CharacterSampleDatabase

    Public ReadOnly Grey As Color = Color.FromArgb(255, 200, 200, 200)
    Public ReadOnly SkinMask As Color = Color.FromArgb(255, 0, 255, 0)
    Public ReadOnly HairMask As Color = Color.FromArgb(255, 0, 0, 255)

    ''' <summary>
    ''' The rectangle of each resource inside a 24x24 tile of "chara" and inside "face".
    ''' </summary>
    Public ReadOnly BodyBox As New Rectangle(6, 10, 12, 12)
    Public ReadOnly HairBox As New Rectangle(6, 2, 12, 7)
    Public ReadOnly HatBox As New Rectangle(4, 0, 16, 4)

    Public Sub WriteSampleDatabase()
        Dim db As New RMXGEN_Database()
        db.Parts.AddPart("Body", "Body")
        db.Parts.AddPart("Hair", "Hair")
        db.Parts.AddPart("Hat", "Hat")
        db.AddCategory("Male")
        db.AddPartToCategory("Male", "Body")
        db.AddPartToCategory("Male", "Hair")
        db.AddCategory("Female")
        db.AddPartToCategory("Female", "Body")
        db.AddPartToCategory("Female", "Hat")

        Dim chara As New RMXGEN_Template("chara", "Charset", 48, 48) With {.Tiles = New RMXGEN_XY(2, 2), .Coloring = RMXGEN_Template.COLOR_MODE.Mask}
        Dim face As New RMXGEN_Template("face", "Faceset", 32, 32) With {.Coloring = RMXGEN_Template.COLOR_MODE.Mask}
        For Each template In {chara, face}
            template.AddLayer("hat", "Hat", "Hat")
            template.AddLayer("hair", "Hair", "Hair")
            template.AddLayer("body", "Body", "Body")
            db.AddTemplate(template.Key, template)
        Next
        db.AddTemplateConfiguration("sheet", "Charset sheet", "The charset")
        db.TemplateConfigurations("sheet").AddTemplate("chara", 0, 0, 4, 2)
        db.AddTemplateConfiguration("faces", "Faceset sheet", "The faceset")
        db.TemplateConfigurations("faces").AddTemplate("face", 0, 0, 4, 2)

        db.AddGradientCategory("skin", "Skin")
        db.AddGradientCategory("hair", "Hair")
        db.AddGradient("Peach", "skin", Stops(Color.FromArgb(255, 215, 180), Color.FromArgb(120, 60, 30)))
        db.AddGradient("Olive", "skin", Stops(Color.FromArgb(200, 210, 120), Color.FromArgb(60, 70, 20)))
        db.AddGradient("Azure", "hair", Stops(Color.FromArgb(150, 200, 255), Color.FromArgb(20, 40, 120)))
        db.AddMaskColor("skin", New RMXGEN_MaskColor("skin", "Skin", SkinMask.R, SkinMask.G, SkinMask.B), New List(Of String) From {"skin"})
        db.AddMaskColor("hair", New RMXGEN_MaskColor("hair", "Hair", HairMask.R, HairMask.G, HairMask.B, True), New List(Of String) From {"hair"})

        AddResource(db, "body_a", "Body", {"Male", "Female"}, {"human"}, "Alice", BodyBox, SkinMask)
        AddResource(db, "body_b", "Body", {"Male", "Female"}, {"elf"}, "Alice", New Rectangle(BodyBox.X - 2, BodyBox.Y, BodyBox.Width + 4, BodyBox.Height), SkinMask)
        AddResource(db, "hair_a", "Hair", {"Male"}, {"short"}, "Bob", HairBox, HairMask)
        AddResource(db, "hat_a", "Hat", {"Female"}, {}, "Carol", HatBox, HairMask)

        Directory.CreateDirectory("data")
        DatabaseHandler.SaveDatabase(db)
    End Sub

    Private Function Stops(light As Color, dark As Color) As Dictionary(Of Byte, RMXGEN_Color)
        Return New Dictionary(Of Byte, RMXGEN_Color) From {{0, New RMXGEN_Color(light)}, {255, New RMXGEN_Color(dark)}}
    End Function

    ''' <summary>
    ''' Draws the regular picture and the mask of the resource for both templates, in
    ''' resources/name/, and adds the resource.
    ''' </summary>
    Private Sub AddResource(db As RMXGEN_Database, name As String, part As String, categories As String(), tags As String(), author As String, box As Rectangle, maskColor As Color)
        Dim resource As New RMXGEN_Resource(name) With {.Part = part, .Notes = $"Drawn for the tests: {name}."}
        resource.Categories.AddRange(categories)
        resource.Tags.AddRange(tags)
        resource.Authors.Add(author)
        Directory.CreateDirectory(Path.Combine(db.ResourceDirectory, name))
        For Each template In db.Templates.Values
            Dim layer = template.LayerKeysForPart(part).First()
            Dim tileSize = template.TileSize()
            For Each isMask In {False, True}
                Dim key = $"{name}_{template.Key}" & If(isMask, "_mask", "")
                Using bmp As New Bitmap(template.Dimension.X, template.Dimension.Y)
                    Using g = Graphics.FromImage(bmp)
                        For tileY = 0 To template.Tiles.Y - 1
                            For tileX = 0 To template.Tiles.X - 1
                                Dim r As New Rectangle(box.X + tileX * tileSize.X, box.Y + tileY * tileSize.Y, box.Width, box.Height)
                                If isMask Then
                                    r.Inflate(-2, -2)
                                    g.FillRectangle(New SolidBrush(maskColor), r)
                                Else
                                    g.FillRectangle(New SolidBrush(Grey), r)
                                End If
                            Next
                        Next
                    End Using
                    bmp.Save(Path.Combine(db.ResourceDirectory, name, key & ".png"), Imaging.ImageFormat.Png)
                End Using
                resource.Files.TryAdd(key, New RMXGEN_ResourceFile With {.Template = template.Key, .Layer = layer, .Name = name, .MaskID = "", .IsMaskFile = isMask})
            Next
        Next
        db.Resources.TryAdd(name, resource)
    End Sub

End Module
