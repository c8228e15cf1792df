''' <summary>
''' A small database that holds a little of everything, written by the tests into data/ and
''' resources/ of the current folder: parts hair and body; categories Male (both parts) and Female
''' (body), each fixed for one part in the randomizer; a mask-coloured template "face" and a
''' file-coloured template "walk", each with a hair layer, and "face" placed in configuration "cfg";
''' gradients Red and Blue in gradient category Hair; mask colours HAIR (red, propagated) and EYES
''' (blue); resource hair01 with a picture and a mask on "face" and two numbered files on "walk"
''' that name the mask colours.
''' </summary>
Public Module DatabaseEditorSample

    Public Sub WriteFullDatabase()
        Directory.CreateDirectory("data")
        Dim db As New RMXGEN_Database()
        db.Parts.AddPart("hair", "Hair")
        db.Parts.AddPart("body", "Body")
        db.AddCategory("Male")
        db.AddPartToCategory("Male", "hair")
        db.AddPartToCategory("Male", "body")
        db.AddCategory("Female")
        db.AddPartToCategory("Female", "body")
        db.CleanRandomizer()
        db.Randomizer.PartCategories("hair") = "Male"
        db.Randomizer.PartCategories("body") = "Female"

        Dim face As New RMXGEN_Template("face", "Faceset", 48, 48) With {.Coloring = RMXGEN_Template.COLOR_MODE.Mask}
        face.Layers.Add("hairL", New RMXGEN_Layer("hairL", "Hair layer", "hair"))
        face.LayerOrder.Add("hairL")
        db.AddTemplate("face", face)
        Dim walk As New RMXGEN_Template("walk", "Walk", 48, 48)
        walk.Layers.Add("hairW", New RMXGEN_Layer("hairW", "Hair layer", "hair"))
        walk.LayerOrder.Add("hairW")
        db.AddTemplate("walk", walk)
        db.AddTemplateConfiguration("cfg", "Configuration", "Faces only")
        db.TemplateConfigurations("cfg").AddTemplate("face", 0, 0, 1, 1)

        db.AddGradientCategory("Hair", "Hair")
        db.AddGradientCategory("Other", "Other")
        db.AddGradient("Red", "Hair", New Dictionary(Of Byte, RMXGEN_Color) From {{0, New RMXGEN_Color(255, 220, 220)}, {255, New RMXGEN_Color(120, 0, 0)}})
        db.AddGradient("Blue", "Hair", New Dictionary(Of Byte, RMXGEN_Color) From {{0, New RMXGEN_Color(220, 220, 255)}, {255, New RMXGEN_Color(0, 0, 120)}})
        db.AddMaskColor("HAIR", New RMXGEN_MaskColor("HAIR", "Hair color", 255, 0, 0, True), New List(Of String) From {"Hair"})
        db.AddMaskColor("EYES", New RMXGEN_MaskColor("EYES", "Eye color", 0, 0, 255), New List(Of String) From {"Hair"})

        Dim hair As New RMXGEN_Resource("hair01") With {.Part = "hair"}
        hair.Categories.Add("Male")
        hair.Files.TryAdd("f1", New RMXGEN_ResourceFile With {.Name = "hair01", .Template = "face", .Layer = "hairL", .MaskID = "", .FileNumber = 1})
        hair.Files.TryAdd("f1m", New RMXGEN_ResourceFile With {.Name = "hair01", .Template = "face", .Layer = "hairL", .MaskID = "", .FileNumber = 1, .IsMaskFile = True})
        hair.Files.TryAdd("w1", New RMXGEN_ResourceFile With {.Name = "hair01", .Template = "walk", .Layer = "hairW", .MaskID = "HAIR", .FileNumber = 1})
        hair.Files.TryAdd("w2", New RMXGEN_ResourceFile With {.Name = "hair01", .Template = "walk", .Layer = "hairW", .MaskID = "EYES", .FileNumber = 2})
        db.Resources.TryAdd("hair01", hair)
        DatabaseHandler.SaveDatabase(db)

        Directory.CreateDirectory(Path.Combine("resources", "hair01"))
        DrawPicture(Path.Combine("resources", "hair01", "f1.png"), 48, 48, Color.Gray, Color.Transparent)
        DrawPicture(Path.Combine("resources", "hair01", "f1m.png"), 48, 48, Color.Red, Color.White, Color.Blue)
        DrawPicture(Path.Combine("resources", "hair01", "w1.png"), 48, 48, Color.Gray, Color.Transparent)
        DrawPicture(Path.Combine("resources", "hair01", "w2.png"), 48, 48, Color.DarkGray, Color.Transparent)
    End Sub

    ''' <summary>
    ''' Writes a PNG filled with background, with a centred square of shape and, when given, a
    ''' smaller square of second inside it.
    ''' </summary>
    Public Sub DrawPicture(filePath As String, width As Integer, height As Integer, shape As Color, background As Color, Optional second As Color = Nothing)
        Using bmp As New Bitmap(width, height)
            Using g = Graphics.FromImage(bmp)
                g.Clear(background)
                Using b As New SolidBrush(shape)
                    g.FillRectangle(b, width \ 4, height \ 4, width \ 2, height \ 2)
                End Using
                If second <> Nothing Then
                    Using b As New SolidBrush(second)
                        g.FillRectangle(b, width \ 3, height \ 3, width \ 6, height \ 6)
                    End Using
                End If
            End Using
            bmp.Save(filePath, Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' Puts hair01 on the current character, its propagated HAIR and its own EYES both coloured
    ''' Red.
    ''' </summary>
    Public Sub DressCharacterInRed()
        Dim character = CharacterHandler.CurrentCharacter()
        character.AddElementFromResource(Program.database.OrganizedResources("hair01"))
        character.PropagatedMaskColors("HAIR") = "Red"
        character.Elements(0).MaskColors("EYES") = "Red"
    End Sub

End Module
