''' <summary>
''' The import tests' own world: a small database with its pictures, the files that the tests write
''' for each reader, and the answers to the dialogs an import opens.
''' </summary>
Public Module ImportWorld

    ''' <summary>
    ''' Same RGB as the "#FCCB0A" key in the RMMZ test's Colors object, so that reader can match
    ''' this mask colour by its hex value. Skin below likewise matches "#F9C19D".
    ''' </summary>
    Public ReadOnly Hair As New RMXGEN_Color(&HFC, &HCB, &HA)
    Public ReadOnly Skin As New RMXGEN_Color(&HF9, &HC1, &H9D)

    ''' <summary>
    ''' Writes into data/ and resources/ of the current folder: parts Body and FrontHair in the
    ''' categories Male, Female and Kid; the 48×48 template FG (Files colouring, layers Hair over
    ''' Body) in the configuration Regular; mask colours Hair and Skin (propagated); four gradients;
    ''' the resources MV_&lt;Category&gt;_&lt;Part&gt;_p0N and MZ_&lt;Category&gt;_&lt;Part&gt;_N, N = 1 to 3,
    ''' each one grey picture whose file is coloured by mask Hair or Skin, and an icon picture (the
    ''' element list draws missing icons on several threads at once, which crashes libgdiplus).
    ''' </summary>
    Public Sub WriteImportDatabase()
        ' Built in memory and written only by the SaveDatabase call at the end. Parts are added
        ' before the categories that reference them.
        Dim db As New RMXGEN_Database()
        db.Parts.AddPart("Body", "Body")
        db.Parts.AddPart("FrontHair", "Front hair")
        For Each category In {"Male", "Female", "Kid"}
            db.AddCategory(category)
            db.AddPartToCategory(category, "Body")
            db.AddPartToCategory(category, "FrontHair")
        Next
        ' FG is 48 by 48, the same size as every picture WritePicture draws, so resource pictures
        ' fill the template exactly.
        Dim fg As New RMXGEN_Template("FG", "Face", 48, 48)
        fg.AddLayer("Hair", "Hair", "FrontHair")
        fg.AddLayer("Body", "Body", "Body")
        db.AddTemplate("FG", fg)
        db.AddTemplateConfiguration("Regular", "Regular", "Faces only")
        ' Places FG at 0,0 in Regular. The RXGD3 test later expects the main window to select this
        ' configuration and preview it at width 48.
        db.TemplateConfigurations("Regular").AddTemplate("FG", 0, 0, 1, 1)
        db.AddGradientCategory("Hair", "Hair colours")
        db.AddGradientCategory("Skin", "Skin colours")
        ' Hair omits the extra argument and Skin passes True, which the summary calls propagated.
        ' The tests then read Skin's gradient from the character's PropagatedMaskColors and Hair's
        ' from the element's MaskColors.
        db.AddMaskColor("Hair", New RMXGEN_MaskColor("Hair", "Hair", Hair), New List(Of String) From {"Hair"})
        db.AddMaskColor("Skin", New RMXGEN_MaskColor("Skin", "Skin", Skin, True), New List(Of String) From {"Skin"})
        ' The RXGC2 test finds a gradient by comparing colour strings, so it must call
        ' GradientString with these same colours to get the key "RMMV Hair Color 1".
        db.AddImportedGradient("RMMV Hair Color 1", "Hair", GradientString(Color.DarkRed, Color.Orange))
        db.AddImportedGradient("RMMZ Hair Color 3", "Hair", GradientString(Color.Navy, Color.LightBlue))
        db.AddImportedGradient("RMMV Skin Color 2", "Skin", GradientString(Color.SaddleBrown, Color.Wheat))
        db.AddImportedGradient("RMMZ Skin Color 1", "Skin", GradientString(Color.DarkOliveGreen, Color.PaleGreen))
        ' 2 makers × 3 categories × 2 parts × 3 numbers give 36 resources, each with its own
        ' folder holding two pictures.
        For Each prefix In {"MV", "MZ"}
            For Each category In {"Male", "Female", "Kid"}
                For Each part In {"Body", "FrontHair"}
                    For n = 1 To 3
                        ' With n = 2 this gives MV_Male_Body_p02 (D2 pads to two digits) and
                        ' MZ_Male_Body_2.
                        Dim name = If(prefix = "MV", $"MV_{category}_{part}_p{n:D2}", $"MZ_{category}_{part}_{n}")
                        Dim resource As New RMXGEN_Resource(name) With {.Part = part, .Categories = New List(Of String) From {category}}
                        ' Removing "Front" maps part FrontHair to FG's layer Hair and Body to
                        ' layer Body. Body files take mask Skin and hair files take mask Hair.
                        resource.Files.TryAdd(name, New RMXGEN_ResourceFile With {.Name = name, .Template = "FG", .Layer = part.Replace("Front", ""), .MaskID = If(part = "Body", "Skin", "Hair"), .FileNumber = 1})
                        ' The icon entry keeps Name equal to the resource name, but its key and
                        ' picture file carry "_icon". Template "icon" marks it as the resource's
                        ' icon.
                        resource.Files.TryAdd(name & "_icon", New RMXGEN_ResourceFile With {.Name = name, .Template = "icon"})
                        db.Resources.TryAdd(name, resource)
                        ' Both pictures of a resource are drawn the same way, so n alone sets
                        ' their grey and shape.
                        WritePicture(Path.Combine("resources", name, name & ".png"), part, n)
                        WritePicture(Path.Combine("resources", name, name & "_icon.png"), part, n)
                    Next
                Next
            Next
        Next
        ' SaveDatabase is given no path and writes to data/ under the current folder, which must
        ' exist first. LoadDatabase and the main window read it from there.
        Directory.CreateDirectory("data")
        DatabaseHandler.SaveDatabase(db)
    End Sub

    ''' <summary>
    ''' The 256 colours of a gradient from dark to light, in the "#argb#argb..." form that imported
    ''' gradients and RXGC2 files hold.
    ''' </summary>
    Public Function GradientString(dark As Color, light As Color) As String
        Dim text As New Text.StringBuilder
        For i = 0 To 255
            ' CInt makes each channel difference signed Integer maths, so a channel where light is
            ' below dark still works. Since * binds before \, i = 0 gives dark and i = 255 gives
            ' light exactly. Example, DarkRed (139,0,0) to Orange (255,165,0) at i = 127: R = 139
            ' + 116*127\255 = 196, G = 165*127\255 = 82, B = 0.
            Dim c = Color.FromArgb(dark.R + (CInt(light.R) - dark.R) * i \ 255, dark.G + (CInt(light.G) - dark.G) * i \ 255, dark.B + (CInt(light.B) - dark.B) * i \ 255)
            ' ToArgb is a signed Int32. With alpha 255 it is negative, so every entry is "#-"
            ' followed by decimal digits, 256 entries in all.
            text.Append("#"c).Append(c.ToArgb())
        Next
        Return text.ToString()
    End Function

    ''' <summary>
    ''' The grey level 80 + 50n is 130, 180 or 230 for n = 1 to 3. Body draws an ellipse whose top
    ''' moves down 2 pixels per n; FrontHair draws a rectangle 6 + 5n high (11, 16, 21). Each number
    ''' therefore gives a different picture.
    ''' </summary>
    Private Sub WritePicture(filePath As String, part As String, n As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        Using bmp As New Bitmap(48, 48), g = Graphics.FromImage(bmp), brush As New SolidBrush(Color.FromArgb(80 + 50 * n, 80 + 50 * n, 80 + 50 * n))
            If part = "Body" Then g.FillEllipse(brush, 10, 8 + 2 * n, 28, 34) Else g.FillRectangle(brush, 8, 4, 32, 6 + 5 * n)
            bmp.Save(filePath, Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the lines into the current folder and returns the absolute path, which the tests pass
    ''' to the import calls.
    ''' </summary>
    Public Function WriteText(fileName As String, ParamArray lines As String()) As String
        File.WriteAllLines(fileName, lines)
        Return Path.GetFullPath(fileName)
    End Function

    ''' <summary>
    ''' A 4×4 PNG, transparent except pixel (1, 1), whose bytes the package tests embed as icons,
    ''' pictures and mask pictures.
    ''' </summary>
    Public Function PngBytes(c As Color) As Byte()
        Using bmp As New Bitmap(4, 4), ms As New MemoryStream()
            bmp.SetPixel(1, 1, c)
            bmp.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Writes an Int32 length prefix (four bytes, little-endian, as BinaryWriter writes it) and
    ''' then the raw bytes. An empty array writes only the length 0.
    ''' </summary>
    Public Sub WriteBlock(w As BinaryWriter, data As Byte())
        w.Write(data.Length)
        w.Write(data)
    End Sub

    ''' <summary>
    ''' Runs the import, closing each OpenWarning and message box it opens; returns their texts.
    ''' </summary>
    Public Function ImportShowing(action As Action, Optional choice As String = Nothing) As List(Of String)
        ' Texts are kept in the order the dialogs appear. For RPGMakerCharacterForm, the choice
        ' names the button to click: "Kid" clicks KidButton and "CancelImport" clicks
        ' CancelImportButton. That form adds nothing to the list, and if no control has the name,
        ' indexing the Find result with (0) throws.
        Dim shown As New List(Of String)
        Answering(Sub(f)
                      If TypeOf f Is OpenWarning Then
                          shown.Add(DirectCast(f, OpenWarning).WarningsTextBox.Text)
                          f.Close()
                      ElseIf TypeOf f Is RPGMakerCharacterForm Then
                          DirectCast(f.Controls.Find(choice & "Button", True)(0), Button).PerformClick()
                      Else
                          ' Any other form is recorded as its title, a colon, then the texts of
                          ' its top-level controls joined by spaces.
                          shown.Add(f.Text & ": " & String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                          f.Close()
                      End If
                  End Sub, action)
        Return shown
    End Function

    Public Function Element(resourceName As String) As RMXGEN_CharacterElement
        ' Single throws if no element, or more than one, uses the resource, so each assert through
        ' this helper also checks that the resource was added exactly once.
        Return CharacterHandler.CurrentCharacter().Elements.Single(Function(e) e.Resource.Name = resourceName)
    End Function

    ''' <summary>
    ''' The resource names that the main window's character panel lists.
    ''' </summary>
    Public Function ListedElements() As List(Of String)
        ' Reads each item's ToolTipText as its resource name, in list order, so equality asserts
        ' on this list also check element order.
        Return MainFormManager.CharacterForm.ElementsListView.Items.Cast(Of ListViewItem).Select(Function(i) i.ToolTipText).ToList()
    End Function

    ''' <summary>
    ''' Runs File > Import > resource package on the file and hands the import window, once loaded,
    ''' to inspect; then closes it. Message boxes (the reader shows them from its loading thread)
    ''' are closed; their titles are returned.
    ''' </summary>
    Public Function ImportPackage(filePath As String, inspect As Action(Of ImportResourcePackageForm)) As List(Of String)
        ' Becomes True only when an import window with the full title reaches the handler. A
        ' window with any other title is passed over by the early Return.
        Dim inspected = False
        Dim messages As New List(Of String)
        Answering(Sub(f)
                      If TypeOf f Is ImportResourcePackageForm Then
                          If f.Text <> "RPG Maker Extended Generator - Import resource package" Then Return
                          inspected = True
                          Try
                              inspect(DirectCast(f, ImportResourcePackageForm))
                          Finally
                              f.Close()
                          End Try
                      ElseIf Not messages.Contains(f.Text) Then
                          ' Each title is recorded once. The close is posted with BeginInvoke to
                          ' the thread that owns the box, rather than done inside the handler.
                          messages.Add(f.Text)
                          f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                      End If
                  End Sub, Sub() MainFormManager.ImportRXGE(filePath))
        ' Fails the test if the import window never reached the handler with that title.
        Assert.True(inspected)
        Return messages
    End Function

End Module

''' <summary>
''' Each test starts in a new working folder holding WriteImportDatabase's data, runs one reader
''' through MainFormManager and closes the main window in Finally, so a failed assert still closes
''' it.
''' </summary>
Public Class ImportTests

    <Fact>
    Public Sub RXGC1RebuildsCharacterFromIndexesAndShowsWarnings()
        NewWorkingFolder()
        WriteImportDatabase()
        Dim form = StartMainForm()
        Try
            ' Header "v006", then 2 entries of nine lines each. The second entry uses category
            ' Elf, which the database lacks, so only that entry is skipped while the first still
            ' loads.
            Dim file = WriteText("old.rxgc", "v006", "2",
                                 "Male", "Body", "1", "1", "ignored mask", "1", "FG", "3", "-2",
                                 "Elf", "Body", "0", "1", "ignored mask", "1", "FG", "7", "7")
            Dim shown = ImportShowing(Sub() MainFormManager.ImportCharacterRXGC1(file))

            ' Old file index 1 is resource number p02 of the category and part.
            Assert.Equal({"MV_Male_Body_p02"}, ListedElements())
            ' The last two lines of the first entry, 3 and -2, become the element's offset for
            ' template FG.
            Assert.Equal(3, Element("MV_Male_Body_p02").Offsets("FG").X)
            Assert.Equal(-2, Element("MV_Male_Body_p02").Offsets("FG").Y)
            ' Both the reconstruction notice and the Elf line arrive in one warning text, so the
            ' list has one entry.
            Assert.Single(shown)
            Assert.Contains("no guarantee of proper reconstruction", shown(0))
            Assert.Contains("Category Elf is unknown. Data skipped.", shown(0))
            ' After the import the main window must be enabled again and its title must end with
            ' "*".
            Assert.True(form.Enabled)
            Assert.EndsWith("*", Title(form))
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RXGC2MatchesElementsOffsetsAndGradientColours()
        NewWorkingFolder()
        WriteImportDatabase()
        Dim form = StartMainForm()
        Try
            Dim hairGradient = GradientString(Color.DarkRed, Color.Orange)
            Dim skinGradient = GradientString(Color.SaddleBrown, Color.Wheat)
            ' Six header lines, then 3 elements. Each element gives its part and resource name,
            ' then "o" with an offset count and entries, then "c" with a colour count and
            ' mask/gradient entries. The second element names resource Cape 01, which the database
            ' lacks.
            Dim file = WriteText("old.rxgc2", "h1", "h2", "h3", "h4", "h5", "h6", "3",
                                 "e", "e", "FrontHair", "MV_Male_FrontHair_p02", "o", "1", "FG", "4", "5", "c", "2", "Hair", "Hair", hairGradient, "Skin", "-1",
                                 "e", "e", "Cloak", "Cape 01", "o", "1", "FG", "1", "1", "c", "1", "Hair", "Hair", hairGradient,
                                 "e", "e", "Body", "MV_Male_Body_p01", "o", "0", "c", "1", "Skin", "Skin", skinGradient)
            Dim shown = ImportShowing(Sub() MainFormManager.ImportCharacterRXGC2(file))

            Assert.Equal({"MV_Male_FrontHair_p02", "MV_Male_Body_p01"}, ListedElements())
            Assert.Equal(4, Element("MV_Male_FrontHair_p02").Offsets("FG").X)
            Assert.Equal(5, Element("MV_Male_FrontHair_p02").Offsets("FG").Y)
            ' The hair gradient string equals the one saved as "RMMV Hair Color 1", so the element
            ' gets that key.
            Assert.Equal("RMMV Hair Color 1", Element("MV_Male_FrontHair_p02").MaskColors("Hair"))
            ' Skin is propagated, so its matched gradient lands on the character rather than on
            ' the Body element.
            Assert.Equal("RMMV Skin Color 2", CharacterHandler.CurrentCharacter().PropagatedMaskColors("Skin"))
            ' Only the unknown resource is reported, and the listed elements skip it while keeping
            ' the file's order.
            Assert.Equal({"Unknown resource Cape 01. Data skipped."}, shown)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RMMVImportsTheChosenCharacterWithItsColours()
        NewWorkingFolder()
        WriteImportDatabase()
        Dim form = StartMainForm()
        Try
            ' Doubled braces are literal braces in the interpolated string, so each call yields
            ' one part object with Name, Variation, an empty Layer array and Gradient "1" holding
            ' Index and the colour's R, G and B.
            Dim part = Function(name As String, variation As Integer, index As Integer, c As RMXGEN_Color) _
                $"{{""Name"":""{name}"",""Variation"":{variation},""Layer"":[],""Gradient"":{{""1"":{{""Index"":{index},""R"":{c.R},""G"":{c.G},""B"":{c.B}}}}}}}"
            Dim file = WriteText("mv.json", "{""Identity"":""hand made"",""Version"":""1.0"",",
                                 $"""Male"":[{part("body", 0, 37, Skin)}],",
                                 $"""Female"":[{part("body", 1, 37, Skin)}],",
                                 $"""Kid"":[{part("body", 0, 37, Skin)},{part("frontHair", 2, 0, Hair)},{part("wing", 0, 0, Hair)}]}}")
            ' The file holds Male, Female and Kid lists, so the reader asks which one to import.
            ' "Kid" clicks KidButton, and only the Kid list is imported.
            Dim shown = ImportShowing(Sub() MainFormManager.ImportCharacterRMMV(file), "Kid")

            ' Kid front hair variations up to 13 keep their number, where Male and Female add one.
            Assert.Equal({"MV_Kid_Body_p01", "MV_Kid_FrontHair_p02"}, ListedElements())
            ' Per these asserts, Index 0 on the Hair colour resolves to RMMV Hair Color 1, and
            ' Index 37 on the Skin colour resolves to RMMV Skin Color 2.
            Assert.Equal("RMMV Hair Color 1", Element("MV_Kid_FrontHair_p02").MaskColors("Hair"))
            Assert.Equal("RMMV Skin Color 2", CharacterHandler.CurrentCharacter().PropagatedMaskColors("Skin"))
            ' No part is associated with "wing", so it is reported and left out while the two
            ' known parts load.
            Assert.Equal({"Part wing association not found inside the generator."}, shown)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RMMZImportsPatternsColoursAndFaceOffsets()
        NewWorkingFolder()
        WriteImportDatabase()
        Dim form = StartMainForm()
        Try
            ' Gender "female" selects category Female. Patterns give one number per part, and the
            ' empty beard pattern is dropped without any dialog. The Colors keys are the Hair and
            ' Skin RGB values in hex.
            Dim file = WriteText("mz.json", "{""Identity"":""hand made"",""Version"":""2.0.0"",""Gender"":""female"",",
                                 """Patterns"":{""body"":""1"",""fronthair"":""3"",""beard"":""""},",
                                 """Colors"":{""#FCCB0A"":2,""#F9C19D"":0},",
                                 """Offsets"":{""fronthair"":{""X"":2,""Y"":-1}}}")
            Dim shown = ImportShowing(Sub() MainFormManager.ImportCharacterRMMZ(file))

            Assert.Empty(shown)
            Assert.Equal({"MZ_Female_Body_1", "MZ_Female_FrontHair_3"}, ListedElements())
            ' The fronthair entry in Offsets becomes the element's FG offset.
            Assert.Equal(2, Element("MZ_Female_FrontHair_3").Offsets("FG").X)
            Assert.Equal(-1, Element("MZ_Female_FrontHair_3").Offsets("FG").Y)
            ' Per these asserts, Colors value 2 on the Hair colour gives RMMZ Hair Color 3, and 0
            ' on the Skin colour gives RMMZ Skin Color 1, one above the stored number.
            Assert.Equal("RMMZ Hair Color 3", Element("MZ_Female_FrontHair_3").MaskColors("Hair"))
            Assert.Equal("RMMZ Skin Color 1", CharacterHandler.CurrentCharacter().PropagatedMaskColors("Skin"))
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RXGE1PackageIsShownAndMaskIndexMapsToMaskColourByDoubleClick()
        NewWorkingFolder()
        WriteImportDatabase()
        Dim form = StartMainForm()
        Try
            Dim file = Path.GetFullPath("pack.rxge")
            Using w As New BinaryWriter(IO.File.Create(file))
                ' BinaryWriter writes each String with a length prefix, so the header is a UInt32
                ' marker, "RXGE", another marker and the version "1.00".
                w.Write(UInt32.MaxValue) : w.Write("RXGE") : w.Write(UInt32.MaxValue) : w.Write("1.00")
                w.Write(1) ' templates: key, path, offset, box, variations, columns, layers, mask keys
                w.Write("Face") : w.Write("FaceT") : w.Write(0) : w.Write(0) : w.Write(48) : w.Write(48) : w.Write(1) : w.Write(1)
                w.Write(1) : w.Write("Base")
                w.Write(1)
                w.Write(1) ' resources: category, flag, name, author, part
                w.Write("Male") : w.Write(True) : w.Write("Hat") : w.Write("Ann") : w.Write("Head")
                w.Write(1) : w.Write(0) : w.Write("Red") : w.Write(False) : w.Write(CByte(255)) : w.Write(CByte(0)) : w.Write(CByte(0))
                WriteBlock(w, PngBytes(Color.Gray)) ' icon
                w.Write(1) ' files of the one template: mask flag, mask index, name, layer, template, picture, mask picture
                ' The mask flag True with mask index 2 makes the reader add a Front_c mask file
                ' beside Front. That is why FaceT holds two bitmaps for Male_Hat below.
                w.Write(True) : w.Write(2) : w.Write("Front") : w.Write("Base") : w.Write("FaceT")
                WriteBlock(w, PngBytes(Color.Gray))
                WriteBlock(w, PngBytes(Color.Red))
            End Using

            ImportPackage(file, Sub(f)
                                    ' Field reads the form's private importedData once loading has
                                    ' finished.
                                    Dim package = Field(Of RXGEPackage)(f, "importedData")
                                    Assert.Equal("2", package.Resources("Male_Hat").Files("Front").MaskID)
                                    Assert.True(package.Resources("Male_Hat").Files("Front_c").IsMaskFile)
                                    Assert.Equal(2, package.ResourceBitmaps("FaceT")("Male_Hat").Count)
                                    Assert.Equal(48, package.Templates("FaceT").Dimension.X)
                                    ' The reader makes a configuration named RXGE1 that holds the
                                    ' package's template key Face.
                                    Assert.True(package.TemplateConfigurations("RXGE1").Templates.ContainsKey("Face"))

                                    Dim panel = DirectCast(f.RXGEPanel.Controls(0), ImportResourcePackageRXGE1Panel)
                                    Assert.Equal({"FaceT", "48;48", "Mask", "New template"}, panel.TemplateListView.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
                                    ' The resource row ends with mask index 2, which no mask
                                    ' colour uses yet, hence the label reporting a missing
                                    ' association.
                                    Assert.Equal({"Male_Hat", "Male", "Head", "Ann", "2"}, panel.ResourceListView.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
                                    Assert.Equal("Missing index association: 2", panel.MissingIndexAssociationLabel.Text)

                                    ' Double-click the index cell of mask colour Red, then choose index 2 of part Head.
                                    Dim red = panel.MaskColorListView.Items(0)
                                    Assert.Equal({"Red", "-- Unset --", "New mask color"}, red.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
                                    red.Selected = True
                                    Dim cell = red.SubItems(1).Bounds
                                    ' Calls the private double-click handler directly, passing a
                                    ' two-click event 2 pixels inside the index cell of row Red.
                                    CallPrivate(panel, "MaskColorListView_MouseDoubleClick", panel.MaskColorListView, New MouseEventArgs(MouseButtons.Left, 2, cell.X + 2, cell.Y + 2, 0))
                                    Assert.True(panel.MaskColorEditIndexComboBox.Visible)
                                    ' The combo offers Unset plus each part's index found in the
                                    ' package, here only index 2 of part Head.
                                    Assert.Equal({"-- Unset --", "Head - Index 2"}, panel.MaskColorEditIndexComboBox.Items.Cast(Of String))
                                    panel.MaskColorEditIndexComboBox.SelectedIndex = 1
                                    ' Choosing that index writes 2 into the cell, and with no
                                    ' index left unmatched the label clears.
                                    Assert.Equal("2", red.SubItems(1).Text)
                                    Assert.Equal("No missing index association", panel.MissingIndexAssociationLabel.Text)
                                End Sub)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RXGE2PackageIsLoaded()
        NewWorkingFolder()
        WriteImportDatabase()
        Dim form = StartMainForm()
        Try
            Dim file = Path.GetFullPath("pack.rxge2")
            Using w As New BinaryWriter(IO.File.Create(file))
                w.Write("Hand made pack") : w.Write("2.0")
                w.Write(1) ' templates: key, name, category, subcategory, size, sheet, colouring, layers
                ' Template FG2 with category Face, size 48×48 and a colouring byte of 1, which the
                ' asserts show becomes COLOR_MODE.Files.
                w.Write("FG2") : w.Write("Face") : w.Write(0) : w.Write(0) : w.Write(48) : w.Write(48) : w.Write(1) : w.Write(1) : w.Write(CByte(1))
                w.Write(1) : w.Write("Base") : w.Write("Base layer") : w.Write("FrontHair")
                w.Write(1) ' resources: type, name, icon flag, categories, part, authors, tags, icon, pictures
                w.Write("Hair") : w.Write("Long") : w.Write(True)
                w.Write(1) : w.Write("Female")
                w.Write("FrontHair")
                w.Write(1) : w.Write("Ann")
                w.Write(1) : w.Write("long")
                WriteBlock(w, PngBytes(Color.Gray))
                w.Write(2)
                ' Both files are named Front, so the second is stored under key Front_Copy1. The
                ' byte after each name becomes its FileNumber, 1 and 0.
                w.Write("Front") : w.Write(CByte(1)) : w.Write("FG2") : w.Write("Base") : w.Write("Hair")
                w.Write("Front") : w.Write(CByte(0)) : w.Write("FG2") : w.Write("Base") : w.Write(True)
            End Using

            ImportPackage(file, Sub(f)
                                    ' The loading label shows the full path of the file being
                                    ' read.
                                    Assert.Equal(file, f.LoadingLabel.Text)
                                    Dim package = Field(Of RXGEPackage)(f, "importedData")
                                    ' Resource keys join type and name with "|" and end with an
                                    ' empty third field.
                                    Dim hair = package.Resources("Hair|Long|")
                                    Assert.Equal({"Female"}, hair.Categories)
                                    Assert.Equal("FrontHair", hair.Part)
                                    Assert.Equal({"Ann"}, hair.Authors)
                                    Assert.Equal({"long"}, hair.Tags)
                                    Assert.Equal("Hair", hair.Files("Front").MaskID)
                                    Assert.Equal(1, hair.Files("Front").FileNumber)
                                    Assert.Equal(0, hair.Files("Front_Copy1").FileNumber)
                                    Assert.Equal(RMXGEN_Template.COLOR_MODE.Files, package.Templates("FG2").Coloring)
                                    Assert.Equal("FrontHair", package.Templates("FG2").Layers("Base").AssociatedPart)
                                    Assert.True(package.ResourceIcons.ContainsKey("Hair|Long|"))
                                End Sub)
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RXGD3RoundTripBetweenTwoFolders()
        NewWorkingFolder()
        WriteImportDatabase()
        Program.database = DatabaseHandler.LoadDatabase()
        ' The export is written to the temp folder, so it is still there after the test switches
        ' to another working folder.
        Dim file = Path.Combine(Path.GetTempPath(), "rxg-tests", Guid.NewGuid().ToString("N") & ".rxgd3")
        DatabaseHandler.ExportDatabaseRXGD3(file)

        ' The second folder's database holds only Cape, whose category Elf, part Cloak, mask Red
        ' and template SV are all missing from the export.
        Dim other = NewWorkingFolder()
        Dim db As New RMXGEN_Database()
        Dim cape As New RMXGEN_Resource("Cape") With {.Part = "Cloak", .Categories = New List(Of String) From {"Elf"}}
        cape.Files.TryAdd("Cape", New RMXGEN_ResourceFile With {.Name = "Cape", .Template = "SV", .Layer = "Base", .MaskID = "Red", .FileNumber = 1})
        db.Resources.TryAdd("Cape", cape)
        db.AddTemplate("SV", New RMXGEN_Template("SV", "Side view", 96, 96))
        Directory.CreateDirectory("data")
        DatabaseHandler.SaveDatabase(db)
        Dim form = StartMainForm()
        Try
            ' Cape is on the current character before the import, so the import has to carry the
            ' element over onto the new database.
            CharacterHandler.CurrentCharacter().AddElementFromResource(Program.database.OrganizedResources("Cape"))
            MainFormManager.RefreshCharacterPanel()
            Dim shown = ImportShowing(Sub() MainFormManager.ImportDatabaseRXGD3(file))

            Assert.Equal({"Male", "Female", "Kid"}, Program.database.Categories.Keys)
            Assert.Equal({"FG"}, Program.database.Templates.Keys)
            Assert.Equal(4, Program.database.Gradients.Count)
            ' Cape is kept, but its category list is emptied and its file's template is cleared.
            Assert.True(Program.database.Resources("Cape").Categories.Count = 0 AndAlso Program.database.Resources("Cape").Files("Cape").Template Is Nothing)
            ' A single message lists the four removals, joined by CRLF, in the order category,
            ' mask colour, part, template.
            Assert.Equal({String.Join(vbCrLf, "Category Elf doesn't exist inside the new database. Removed from any resource associated with it.",
                                      "Mask color Red doesn't exist inside the new database. Removed from any resource file associated with it.",
                                      "Part Cloak doesn't exist inside the new database. Removed from any resource associated with it.",
                                      "Template SV doesn't exist inside the new database. Removed from any resource file associated with it.")}, shown)
            ' Saved in the other folder, and shown by the main window.
            Assert.Equal({"Male", "Female", "Kid"}, DatabaseHandler.LoadDatabase().Categories.Keys)
            ' The new database's directory lies under the second folder, so the import is saved
            ' there and not beside the exported file.
            Assert.StartsWith(other, Program.database.DatabaseDirectory)
            Assert.Equal({"Male", "Female", "Kid"}, MainFormManager.CategoryPartFilterForm.CategoriesListBox.Items.Cast(Of String))
            Assert.Equal("Regular", DirectCast(MainFormManager.PreviewForm.TemplateConfigurationComboBox.SelectedItem, RMXGEN_TemplateConfiguration).Name)
            ' The preview is 48 wide because Regular now places the imported FG template.
            Assert.Equal(48, MainFormManager.PreviewForm.PreviewPictureBox.Image.Width)
            ' The character's element is rebuilt on the imported templates, which selecting it shows.
            MainFormManager.CharacterForm.ElementsListView.Items(0).Selected = True
            Assert.Same(Element("Cape"), MainFormManager.CharacterForm.SelectedElement)
            ' Once selected, the element carries an offset for the imported FG template.
            Assert.True(Element("Cape").Offsets.ContainsKey("FG"))
        Finally
            CloseMainForm(form)
        End Try
    End Sub

    <Fact>
    Public Sub RefusedOrCancelledImportKeepsTheCurrentCharacterAndWindow()
        NewWorkingFolder()
        WriteImportDatabase()
        Dim form = StartMainForm()
        Try
            Dim current = CharacterHandler.CurrentCharacter()
            current.AddElementFromResource(Program.database.OrganizedResources("MV_Male_Body_p01"))
            MainFormManager.RefreshCharacterPanel()
            ' Gender "elf" matches no category, so the RMMZ reader refuses the file with one
            ' message.
            Dim mz = WriteText("elf.json", "{""Version"":""2.0.0"",""Gender"":""elf"",""Patterns"":{},""Colors"":{},""Offsets"":{}}")
            Dim mv = WriteText("mv.json", "{""Version"":""1.0"",""Male"":[],""Female"":[],""Kid"":[]}")
            Dim old = WriteText("old.rxgc", "0.05", "1")

            Dim shown = ImportShowing(Sub() MainFormManager.ImportCharacterRMMZ(mz))
            Assert.Single(shown)
            Assert.StartsWith("Missing category to load character", shown(0))
            ' CancelImport answers the category choice, so nothing from the empty MV lists is
            ' loaded.
            ImportShowing(Sub() MainFormManager.ImportCharacterRMMV(mv), "CancelImport")
            ImportShowing(Sub() MainFormManager.ImportCharacterRXGC1(old))
            ' A plain text file given as a package makes the reader show "Error while reading
            ' RXGE1", and the panel stays empty.
            Dim messages = ImportPackage(WriteText("text.rxge", "Just a text file"), Sub(f) Assert.Empty(f.RXGEPanel.Controls))
            Assert.Equal({"Error while reading RXGE1"}, messages)
            Dim cut = Path.GetFullPath("cut.rxge")
            Using w As New BinaryWriter(IO.File.Create(cut))
                ' The file stops right after a template count of 1, so the reader fails partway
                ' through.
                w.Write(UInt32.MaxValue) : w.Write("RXGE") : w.Write(UInt32.MaxValue) : w.Write("1.00") : w.Write(1)
            End Using
            Dim titles As New List(Of String)
            Using package As New ImportResourcePackageForm(cut)
                ' Skips the package window itself. Other titles are recorded once and closed by
                ' posting, while Pump(1000) gives the reader time to run and fail.
                Answering(Sub(f)
                              If f IsNot package AndAlso Not titles.Contains(f.Text) Then
                                  titles.Add(f.Text)
                                  f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                              End If
                          End Sub, Sub()
                                       package.Show(form)
                                       Pump(1000)
                                   End Sub)
                ' After the reader fails, the package window must be enabled again.
                Assert.True(package.Enabled, "The window stays locked after the reader failed.")
            End Using
            Assert.Equal({"Unable to load package"}, titles)

            ' None of the refused, cancelled or failed imports may replace the character, change
            ' its elements, mark it modified or leave the window disabled. RefreshPreview must
            ' still run on the kept character.
            Assert.Same(current, CharacterHandler.CurrentCharacter())
            Assert.Equal({"MV_Male_Body_p01"}, ListedElements())
            Assert.True(form.Enabled)
            Assert.False(MainFormManager.CharacterModified)
            MainFormManager.RefreshPreview()
        Finally
            CloseMainForm(form)
        End Try
    End Sub

End Class
