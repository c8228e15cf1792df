''' <summary>
''' A small complete database that tests write into the current folder (data/ and resources/),
''' built with the program's own classes and saved with DatabaseHandler.SaveDatabase:
''' one template "body" (48x48, Files colouring, layer "base" for part "Hair"), a template
''' configuration "sheet" placing it at (0,0), part "Hair", category "Human" holding it, resource
''' "hair1" (part Hair, category Human, one 32x32 PNG on body/base with mask colour "hairColor"),
''' gradient category "HairColors" with gradients "Red" and "Blue", and the mask colour
''' "hairColor" (pure red, not propagated, in HairColors). The randomizer adds Hair always.
''' </summary>
Public Module SampleDatabase

    Public Const TemplateKey As String = "body"
    Public Const LayerKey As String = "base"
    Public Const ConfigurationKey As String = "sheet"
    Public Const PartName As String = "Hair"
    Public Const CategoryName As String = "Human"
    Public Const ResourceName As String = "hair1"
    Public Const ResourceFileKey As String = "hair1_body"
    Public Const GradientCategory As String = "HairColors"
    Public Const RedGradient As String = "Red"
    Public Const BlueGradient As String = "Blue"
    Public Const MaskKey As String = "hairColor"

    ''' <summary>
    ''' Builds the sample database in memory (its folders are those of the current folder), not
    ''' yet organized: DatabaseHandler.LoadDatabase does that when MainForm starts.
    ''' </summary>
    Public Function Build() As RMXGEN_Database
        Dim db As New RMXGEN_Database()

        Dim template As New RMXGEN_Template(TemplateKey, "Body", 48, 48)
        template.AddLayer(LayerKey, "Base", PartName)
        db.AddTemplate(TemplateKey, template)
        db.AddTemplateConfiguration(ConfigurationKey, "Sheet", "One body")
        db.TemplateConfigurations(ConfigurationKey).AddTemplate(TemplateKey, 0, 0, 1, 1)

        db.Parts.AddPart(PartName, "Hair")
        db.AddCategory(CategoryName)
        db.AddPartToCategory(CategoryName, PartName)

        db.AddGradientCategory(GradientCategory, "Hair colours")
        db.AddGeneratedGradient(RedGradient, GradientCategory, New Dictionary(Of Byte, Color) From {{0, Color.DarkRed}, {255, Color.Salmon}})
        db.AddGeneratedGradient(BlueGradient, GradientCategory, New Dictionary(Of Byte, Color) From {{0, Color.Navy}, {255, Color.LightBlue}})
        db.AddMaskColor(MaskKey, New RMXGEN_MaskColor(MaskKey, "Hair colour", New RMXGEN_Color(255, 0, 0)), New List(Of String) From {GradientCategory})

        Dim resource As New RMXGEN_Resource(ResourceName) With {.Part = PartName}
        resource.Categories.Add(CategoryName)
        resource.Authors.Add("Tester")
        resource.Files.TryAdd(ResourceFileKey, New RMXGEN_ResourceFile With {
            .Template = TemplateKey, .Layer = LayerKey, .Name = ResourceName, .MaskID = MaskKey, .FileNumber = 0})
        db.Resources.TryAdd(ResourceName, resource)

        db.SetPartToRandomizer(PartName, 100)
        Return db
    End Function

    ''' <summary>
    ''' Writes the sample database into data/ and its picture into resources/ of the current
    ''' folder, and returns the database built.
    ''' </summary>
    Public Function Write() As RMXGEN_Database
        Dim db = Build()
        Directory.CreateDirectory(db.DatabaseDirectory)
        DatabaseHandler.SaveDatabase(db)
        Dim pictureFolder = Path.Combine(db.ResourceDirectory, ResourceName)
        Directory.CreateDirectory(pictureFolder)
        Using picture As New Bitmap(32, 32)
            Using g = Graphics.FromImage(picture)
                g.Clear(Color.Transparent)
                g.FillEllipse(New SolidBrush(Color.Gray), 4, 4, 24, 24)
            End Using
            picture.Save(Path.Combine(pictureFolder, ResourceFileKey & ".png"), Imaging.ImageFormat.Png)
        End Using
        Return db
    End Function

End Module
