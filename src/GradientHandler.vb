' Turns gradient sources into RMXGEN_Gradient objects and writes them back out. Sources are strip
' images from MV or MZ project folders, a binary pack format and a JSON format. LoadGradientFile
' cuts an image into entries every four pixel rows. SetGradientData then gives each entry a
' category and a numbered name by index range, and the entries are finally added to the database.
' The JSON paths convert between RMXGEN_Gradient and its RMXGEN_Gradient_JSON form, matching what
' DatabaseHandler does for the store.
Imports System.IO

Module GradientHandler
    Public Sub LoadMVMZGradients(ByRef database As RMXGEN_Database, sourceMaker As String, folderPath As String)
        ' Any value other than "MV" or "MZ" loads nothing.
        Select Case sourceMaker
            Case "MV"
                LoadMVGradients(database, folderPath)
            Case "MZ"
                LoadMZGradients(database, folderPath)
        End Select
    End Sub

    ''' <summary>
    ''' Inclusive on both ends. Names count from 1 within the range; for example, with startIndex
    ''' 24, index 26 is named "RMMV Eye Color 3". When endIndex is below startIndex, nothing
    ''' changes.
    ''' </summary>
    Public Sub SetGradientData(ByRef gradients As List(Of RMXGEN_Gradient), startIndex As Integer, endIndex As Integer, category As String, prefix As String)
        For x As Integer = startIndex To endIndex
            gradients(x).Category = category
            gradients(x).Name = $"{prefix} {x - startIndex + 1}"
        Next
    End Sub

    Public Sub LoadMVGradients(ByRef database As RMXGEN_Database, folderPath As String)
        Dim gradientFilePath As String = Path.Combine(folderPath, "gradients.png")
        Dim gradients As List(Of RMXGEN_Gradient) = LoadGradientFile(gradientFilePath)

        ' The fixed ranges below reach index 69, so at least 70 entries are needed. By
        ' LoadGradientFile's stepping, that means an image at least 277 pixels tall. Shorter or
        ' missing images add nothing.
        If (gradients.Count < 70) Then
            Return
        End If

        'Set hair gradients
        SetGradientData(gradients, 0, 22, "Hair", "RMMV Hair Color")

        'Set unused gradient
        SetGradientData(gradients, 23, 23, "Other", "RMMV Unused Color")

        'Set eye gradients
        SetGradientData(gradients, 24, 35, "Eyes", "RMMV Eye Color")

        'Set skin gradients
        SetGradientData(gradients, 36, 52, "Skin", "RMMV Skin Color")

        'Set clothing gradients
        SetGradientData(gradients, 53, 69, "Clothes", "RMMV Clothing Color")

        'Set other gradients
        SetGradientData(gradients, 70, gradients.Count - 1, "Other", "RMMV Other Color")

        For Each gradient In gradients
            database.AddGradient(gradient)
        Next
    End Sub

    Public Sub LoadMZGradients(ByRef database As RMXGEN_Database, folderPath As String)
        Dim gradientHairFilePath As String = Path.Combine(folderPath, "grad_hair.png")
        Dim gradientEyesFilePath As String = Path.Combine(folderPath, "grad_eyes.png")
        Dim gradientSkinFilePath As String = Path.Combine(folderPath, "grad_skin.png")
        Dim gradientCommonFilePath As String = Path.Combine(folderPath, "grad_common.png")

        Dim hairGradients As List(Of RMXGEN_Gradient) = LoadGradientFile(gradientHairFilePath)
        Dim eyeGradients As List(Of RMXGEN_Gradient) = LoadGradientFile(gradientEyesFilePath)
        Dim skinGradients As List(Of RMXGEN_Gradient) = LoadGradientFile(gradientSkinFilePath)
        Dim commonGradients As List(Of RMXGEN_Gradient) = LoadGradientFile(gradientCommonFilePath)

        ' Each file's full length is used, so an empty list from a missing file simply adds
        ' nothing for that category.
        SetGradientData(hairGradients, 0, hairGradients.Count - 1, "Hair", "RMMZ Hair Color")
        SetGradientData(eyeGradients, 0, eyeGradients.Count - 1, "Eyes", "RMMZ Eye Color")
        SetGradientData(skinGradients, 0, skinGradients.Count - 1, "Skin", "RMMZ Skin Color")
        ' Index 0 of the common file is set apart as unused, and the rest are numbered from 1 as
        ' clothing. This needs at least one common gradient, because with an empty list the access
        ' to item 0 throws ArgumentOutOfRangeException.
        SetGradientData(commonGradients, 0, 0, "Other", "RMMZ Unused Color")
        SetGradientData(commonGradients, 1, commonGradients.Count - 1, "Clothes", "RMMZ Clothing Color")

        ' Added in hair, eyes, skin, common order, which is the order AddGradient receives them
        ' in.
        For Each gradient In hairGradients.Concat(eyeGradients).Concat(skinGradients).Concat(commonGradients)
            database.AddGradient(gradient)
        Next
    End Sub

    Public Function LoadGradientFile(filePath As String) As List(Of RMXGEN_Gradient)
        Dim gradients As New List(Of RMXGEN_Gradient)
        If (File.Exists(filePath)) Then
            Using bmpGradient As New Bitmap(filePath)
                ' One entry for each starting row 0, 4, 8 and so on; for example, a height of 280
                ' gives 70 entries and 282 gives 71, the last starting at row 280. A missing file
                ' returns an empty list.
                For i As Integer = 0 To bmpGradient.Height - 1 Step 4
                    gradients.Add(New RMXGEN_Gradient(bmpGradient, i))
                Next
            End Using
        End If
        Return gradients
    End Function

    Public Function LoadRXGG2File(filePath As String) As List(Of RMXGEN_Gradient)
        Dim gradients As New List(Of RMXGEN_Gradient)
        If (File.Exists(filePath)) Then
            ' Disposing the BinaryReader also closes the FileStream it wraps. Fields must be read
            ' in exactly this order, because the format has no markers between them.
            Using br As New BinaryReader(New FileStream(filePath, FileMode.Open))
                ' A leading string is read only to move past it.
                br.ReadString()
                Dim packName As String = br.ReadString()
                ' Number of gradient records that follow, each starting with category, name and
                ' path strings and a flag.
                Dim gradientCount As Integer = br.ReadInt32()
                For i = 1 To gradientCount
                    Dim gradientCategory As String = br.ReadString()
                    Dim gradientName As String = br.ReadString()
                    Dim gradientPath As String = br.ReadString()
                    Dim isGenerated As Boolean = br.ReadBoolean()
                    Dim gradientType As RMXGEN_Gradient.RMXGEN_GradientType
                    ' Generated records carry a count of byte/ARGB pairs; other records are built
                    ' from the stored path instead.
                    If (isGenerated) Then
                        gradientType = RMXGEN_Gradient.RMXGEN_GradientType.Generated
                        Dim gradientColorCount As Integer = br.ReadInt32()
                        Dim colors As New Dictionary(Of Byte, RMXGEN_Color)
                        For cnt = 1 To gradientColorCount
                            Dim pixelValue As Byte = br.ReadByte()
                            Dim pixelColorInt As Integer = br.ReadInt32()
                            Dim pixelColor As New RMXGEN_Color(Color.FromArgb(pixelColorInt))
                            ' When a byte key repeats, the first color read is kept and later ones
                            ' are ignored, although their bytes are still read to keep the stream
                            ' aligned.
                            If (Not colors.ContainsKey(pixelValue)) Then
                                colors.Add(pixelValue, pixelColor)
                            End If
                        Next
                        gradients.Add(New RMXGEN_Gradient(gradientName, gradientCategory, colors))
                    Else
                        gradientType = RMXGEN_Gradient.RMXGEN_GradientType.Imported
                        gradients.Add(New RMXGEN_Gradient(gradientName, gradientCategory, gradientPath))
                    End If
                Next
            End Using
        End If
        Return gradients
    End Function

    Public Function LoadRXGG3File(filePath As String) As List(Of RMXGEN_Gradient)
        Dim gradients As New List(Of RMXGEN_Gradient)
        Dim parsedGradients As Dictionary(Of String, RMXGEN_Gradient_JSON) = RMXGEN_Json.LoadJSONFile(Of Dictionary(Of String, RMXGEN_Gradient_JSON))(Path.GetDirectoryName(filePath), Path.GetFileName(filePath))
        ' Only the values are used, so the file's keys are dropped here.
        For Each val As RMXGEN_Gradient_JSON In parsedGradients.Values
            gradients.Add(New RMXGEN_Gradient(val))
        Next
        Return gradients
    End Function

    ''' <summary>
    ''' Keys are carried over unchanged into the JSON dictionary.
    ''' </summary>
    Public Sub SaveRXGG3File(filePath As String, gradients As Dictionary(Of String, RMXGEN_Gradient))
        Dim json_gradients As New Dictionary(Of String, RMXGEN_Gradient_JSON)
        For Each kvp In gradients
            json_gradients.Add(kvp.Key, New RMXGEN_Gradient_JSON(kvp.Value))
        Next
        RMXGEN_Json.SaveJSONFile(Path.GetDirectoryName(filePath), Path.GetFileName(filePath), json_gradients)
    End Sub
End Module
