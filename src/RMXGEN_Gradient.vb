Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
''' <summary>
''' Represents a gradient that is stored so it can be applied to certain parts of an image.
''' </summary>
Public Class RMXGEN_Gradient
    Implements ICloneable
    'Refers to how the color data is stored in the program. Generated gradients only store the points at which they change, while imported ones store every 256 colors.
    Public Enum RMXGEN_GradientType
        ''' <summary>
        ''' These numbers are saved as the JSON Type byte and cast back by the JSON constructor, so
        ''' renumbering them changes how saved gradients load.
        ''' </summary>
        Imported = 1
        Generated = 2
    End Enum

    'Which category the color belongs to. 
    Public Property Category As String
    'Name that will show up on-screen for the user.
    Public Property Name As String
    'Refer to above explanation.
    Public Property Type As RMXGEN_GradientType
    'The dictionary containing the gradient's color data. How it's treated differs based on the type of the gradient.
    Public Property Data As Dictionary(Of Byte, RMXGEN_Color)

    'Builds a gradient with no set data.
    Public Sub New()
        Category = ""
        Name = ""
        Type = RMXGEN_GradientType.Imported
        Data = New Dictionary(Of Byte, RMXGEN_Color)
    End Sub

    ''' <summary>
    ''' Builds an imported gradient by importing data from an image file.
    ''' </summary>
    ''' <param name="bmp">The image file containing the data to be imported. The colors are read along a horizontal line.</param>
    ''' <param name="y">The Y coordinate of the horizontal line to import from.</param>
    Public Sub New(ByVal bmp As Bitmap, ByVal y As Integer)
        'Define the name of the resource.
        Category = ""
        Name = ""
        'Set the gradient to imported so all the data can be added to it.
        Type = RMXGEN_GradientType.Imported
        'Prepare the gradient's Data dictionary.
        Data = New Dictionary(Of Byte, RMXGEN_Color)
        'Take every point on the line and add each of their colors as RMXGEN_Color to the Data variable.
        For i = 0 To bmp.Width - 1
            ' One entry per pixel column, keyed by the column index. Keys are Bytes, so only
            ' widths up to 256 give each column its own key.
            Dim pointColor = bmp.GetPixel(i, y)
            Data.Add(i, New RMXGEN_Color(pointColor))
        Next
    End Sub

    ''' <summary>
    ''' Builds an imported gradient by interpreting its color data based on a color data string when loading from an ini file.
    ''' </summary>
    ''' <param name="name">The name of the imported gradient.</param>
    ''' <param name="category">The category to which the gradient belongs.</param>
    ''' <param name="colorString">An ini file-based string containing all the color data.</param>
    Public Sub New(ByVal name As String, ByVal category As String, ByVal colorString As String)
        Me.Category = category
        Me.Name = name
        Type = RMXGEN_GradientType.Imported
        Data = New Dictionary(Of Byte, RMXGEN_Color)
        ' Everything before the first "#" is skipped. Each later piece is one ARGB integer, and
        ' its position gives the key. Example: "#-16777216#-1" yields 0 = opaque black and 1 =
        ' opaque white. This form has no written keys, unlike the "key#argb|" form built by
        ' EncodeData.
        Dim allColorsSorted = colorString.Split("#")
        For i = 1 To allColorsSorted.Length - 1
            ' Val reads only the leading number of a piece and gives 0 for an empty one. The
            ' Double is narrowed to Integer for FromArgb.
            Data(i - 1) = New RMXGEN_Color(Color.FromArgb(Val(allColorsSorted(i))))
        Next
    End Sub

    ''' <summary>
    ''' Builds a generated gradient using a user-created color data dictionary.
    ''' </summary>
    ''' <param name="name">The name of the gradient.</param>
    ''' <param name="category">The category to which the gradient belongs.</param>
    ''' <param name="colorData">A dictionary containing all the colors that make up this gradient.</param>
    Public Sub New(ByVal name As String, ByVal category As String, ByVal colorData As Dictionary(Of Byte, Color))
        Me.Category = category
        Me.Name = name
        Type = RMXGEN_GradientType.Generated
        Data = New Dictionary(Of Byte, RMXGEN_Color)
        For Each item In colorData
            Dim key = item.Key
            Dim value = item.Value
            ' Each System.Drawing.Color is wrapped in a new RMXGEN_Color.
            Data(key) = New RMXGEN_Color(value)
        Next
    End Sub

    ''' <summary>
    ''' Builds a generated gradient using an exported color data dictionary.
    ''' </summary>
    ''' <param name="name">The name of the gradient.</param>
    ''' <param name="category">The category to which the gradient belongs.</param>
    ''' <param name="colorData">A dictionary containing all the colors that make up this gradient.</param>
    Public Sub New(ByVal name As String, ByVal category As String, ByVal colorData As Dictionary(Of Byte, RMXGEN_Color))
        Me.Category = category
        Me.Name = name
        Type = RMXGEN_GradientType.Generated
        ' The caller's dictionary is stored as is, not copied, so later changes made through
        ' either reference show up in both.
        Data = colorData
    End Sub

    ''' <summary>
    ''' Builds a gradient using a JSON data version of that gradient.
    ''' </summary>
    ''' <param name="jsonData"></param>
    Public Sub New(ByVal jsonData As RMXGEN_Gradient_JSON)
        Category = jsonData.Category
        Name = jsonData.Name
        ' The Byte is cast straight to the enum, where 1 is Imported and 2 is Generated.
        Type = jsonData.Type
        Data = jsonData.DecodeData()
    End Sub

    'Creates a replica of the gradient with a different memory reference.
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The dictionary is rebuilt and each color passes through Clone, so the copy doesn't share
        ' Data with this gradient.
        Dim duplicateGradient As New RMXGEN_Gradient() With {.Category = Category,
                                                             .Name = Name,
                                                             .Type = Type,
                                                             .Data = New Dictionary(Of Byte, RMXGEN_Color)}

        For Each item In Data
            duplicateGradient.Data.Add(item.Key, item.Value.Clone)
        Next

        Return duplicateGradient
    End Function

    'Checks if a color is equal to another color. 
    Public Function IsColorEqualToColor(ByVal otherData As Dictionary(Of Byte, RMXGEN_Color)) As Boolean
        ' Checking the count first means finding every key of Data in otherData proves both hold
        ' the same key set. Insertion order doesn't matter.
        If Me.Data.Count <> otherData.Count Then
            'If the gradients don't contain the same number of colors, they aren't equal.
            Return False
        End If

        For Each item1 In Data
            Dim key = item1.Key
            Dim color1 = item1.Value
            If Not otherData.ContainsKey(key) Then
                'If the other gradient doesn't have a color with the given key, it isn't equal.
                Return False
            Else
                'If the other gradient contains the key, but points to a different color, it isn't equal.
                Dim color2 = otherData(key)
                ' Colors are compared with RMXGEN_Color.Equals, not by reference.
                If Not color1.Equals(color2) Then
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    'Checks if the gradient is equal to another object.
    Public Overrides Function Equals(obj As Object) As Boolean
        'If the object isn't a gradient, they're different.
        Dim otherGradient = TryCast(obj, RMXGEN_Gradient)

        If otherGradient Is Nothing Then
            Return False
        End If

        'If the objects have different categories or names, they're different.
        If Not String.Equals(Category, otherGradient.Category) Then
            Return False
        End If

        If Not String.Equals(Name, otherGradient.Name) Then
            Return False
        End If

        'If the type and colors aren't equal, the gradients aren't equal either.
        If Not Type.Equals(otherGradient.Type) Then
            Return False
        End If

        If Not IsColorEqualToColor(otherGradient.Data) Then
            Return False
        End If

        'Otherwise, they're equal.
        Return True
    End Function

    'Creates a calculated hash code value from some of the gradient's attributes.
    Public Overrides Function GetHashCode() As Integer
        ' Each step is masked to 31 bits, so multiplying the Long by 23 never overflows and the
        ' final CInt always gives a non-negative value. Example: starting at 17, a Category hash
        ' of 5 gives 17 * 23 + 5 = 396.
        Dim hash As Long = 17
        hash = (hash * 23 + If(Category?.GetHashCode(), 0)) And &H7FFFFFFFL
        hash = (hash * 23 + If(Name?.GetHashCode(), 0)) And &H7FFFFFFFL
        hash = (hash * 23 + Type.GetHashCode()) And &H7FFFFFFFL
        For Each item In Data.OrderBy(Function(pair) pair.Key)
            hash = (hash * 23 + item.Key.GetHashCode()) And &H7FFFFFFFL
            hash = (hash * 23 + item.Value.GetHashCode()) And &H7FFFFFFFL
        Next
        Return CInt(hash)
    End Function

    'Builds a color array (for internal use)
    Public Function ColorTrueArray() As RMXGEN_Color()
        'Prepare actual color list.
        Dim output(255) As RMXGEN_Color

        ' A generated gradient always yields 256 entries. An imported one returns its stored
        ' values with their own count, in the dictionary's enumeration order. Icon and Picture
        ' read indexes 0 to 255, so imported data needs 256 entries.
        If Type = RMXGEN_GradientType.Generated Then
            'Generated colors must be interpolated.
            Select Case Data.Count
                Case 0
                    'If there's no data, use a black stroke to fill the output array.
                    Dim blackStroke As New RMXGEN_Color(Color.Black)
                    For i = 0 To 255
                        output(i) = blackStroke
                    Next
                Case 1
                    'If there's only one color, use a single stroke to fill the output array.
                    Dim onlyColor = Data.Values.First()
                    For i = 0 To 255
                        output(i) = onlyColor
                    Next
                Case Else
                    'If there is more than one color, interpolation will now take place.
                    Dim sortedKeys = Data.OrderBy(Function(pair) pair.Key).ToList()

                    Dim firstEntry = sortedKeys(0)
                    ' Indexes before the first key take the first key's color.
                    If firstEntry.Key > 0 Then
                        For i = 0 To firstEntry.Key - 1
                            output(i) = firstEntry.Value
                        Next
                    End If

                    'Interpolate between each pair of keys.
                    For i = 0 To sortedKeys.Count - 2
                        Dim startPair = sortedKeys(i)
                        Dim endPair = sortedKeys(i + 1)

                        Dim startPoint = startPair.Key
                        Dim endPoint = endPair.Key
                        ' Sorted, distinct keys make this Byte difference positive, so it never
                        ' underflows.
                        Dim range = CByte(endPoint - startPoint)

                        Dim startColor = startPair.Value
                        Dim endColor = endPair.Value

                        Dim startR As Double = startColor.R
                        Dim startG As Double = startColor.G
                        Dim startB As Double = startColor.B

                        Dim endR As Double = endColor.R
                        Dim endG As Double = endColor.G
                        Dim endB As Double = endColor.B

                        Dim inverseRange = 1.0 / range

                        ' j runs to range inclusive, so each inner key's index is written twice
                        ' with the same color. CByte rounds halves to even. Example: from 0 to 10
                        ' over a range of 4 gives 0, 2, 5, 8, 10.
                        For j = 0 To range
                            Dim rate = j * inverseRange

                            Dim interpolatedR = CByte(startR + (endR - startR) * rate)
                            Dim interpolatedG = CByte(startG + (endG - startG) * rate)
                            Dim interpolatedB = CByte(startB + (endB - startB) * rate)

                            ' Only R, G and B are interpolated.
                            output(startPoint + j) = New RMXGEN_Color(interpolatedR, interpolatedG, interpolatedB)
                        Next
                    Next

                    'If the defined points don't reach all the way to 255, fill in the gradient with copies of the last color.
                    Dim lastEntry = sortedKeys.Last()
                    If lastEntry.Key < 255 Then
                        ' Starts at the last key itself, which already holds this color.
                        For i = lastEntry.Key To 255
                            output(i) = lastEntry.Value
                        Next
                    End If
            End Select
        ElseIf Type = RMXGEN_GradientType.Imported Then
            'Imported gradients can be used directly.
            Return Data.Values.ToArray()
        End If

        Return output
    End Function

    'Convert the actual color list into a regular list.
    Public Function ColorArray() As List(Of RMXGEN_Color)
        Dim output = ColorTrueArray().ToList()
        Return output
    End Function

    ''' <summary>
    ''' Returns the gradient as an NxN icon.
    ''' </summary>
    ''' <param name="size">The width and height of the image.</param>
    ''' <param name="includesBorder">If true, a 1-pixel border is drawn around the image.</param>
    ''' <returns>A Bitmap object containing an NxN icon representing the gradient.</returns>
    Public Function Icon(ByVal size As Integer, Optional ByVal includesBorder As Boolean = False) As Bitmap
        Dim allColors = ColorArray()
        ' With a border, the gradient area shrinks by one pixel on each side.
        Dim trueSize = If(includesBorder, size - 2, size)
        Dim gradientIcon = New Bitmap(256, trueSize)

        'Draw a 256-pixel wide row using all of the colors of the gradient in order.
        Using gfx = Graphics.FromImage(gradientIcon)
            For i = 0 To 255
                ' Each gradient index becomes one 1-pixel-wide column.
                Using brush As New SolidBrush(allColors(i).ToColor())
                    gfx.FillRectangle(brush, i, 0, 1, trueSize)
                End Using
            Next
        End Using

        'Use the resulting image to create a second version, 64 pixels wide.
        Dim stretchedGradientIcon As New Bitmap(64, trueSize)
        Using gfx = Graphics.FromImage(stretchedGradientIcon)
            gfx.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            ' Nearest-neighbor scaling from 256 to 64 columns keeps about one source column in
            ' four. All trueSize rows are copied.
            gfx.DrawImage(gradientIcon,
                          New Rectangle(0, 0, 64, trueSize),
                          New Rectangle(0, 0, 256, trueSize),
                          GraphicsUnit.Pixel)
        End Using
        gradientIcon.Dispose()

        'Draw an N by N pixel icon using the 64 pixel wide image.
        Dim gradientIconWithBack As New Bitmap(size, size)
        Using gfx = Graphics.FromImage(gradientIconWithBack)
            gfx.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            ' Source and destination rectangles are the same size, so this crops rather than
            ' scales, starting 8 columns into the 64-wide strip. Example: size 24 with a border
            ' shows strip columns 8 to 29.
            If includesBorder Then
                'If the image has a border, draw a smaller gradient and then surround it in a square.
                gfx.DrawImage(stretchedGradientIcon,
                              New Rectangle(1, 1, size - 2, size - 2),
                              New Rectangle(8, 0, size - 2, size - 2),
                              GraphicsUnit.Pixel)

                ' A 1-pixel pen outlines width + 1 pixels, so size - 1 puts the border on the last
                ' row and column.
                gfx.DrawRectangle(Pens.Black, New Rectangle(0, 0, size - 1, size - 1))
            Else
                gfx.DrawImage(stretchedGradientIcon,
                              New Rectangle(0, 0, size, size),
                              New Rectangle(8, 0, size, size),
                              GraphicsUnit.Pixel)
            End If

        End Using
        stretchedGradientIcon.Dispose()
        Return gradientIconWithBack
    End Function

    ''' <summary>
    ''' Returns the gradient as a 256x(value) image splicing.
    ''' </summary>
    ''' <param name="height">The height, in pixels, of the final image.</param>
    ''' <returns>A Bitmap object with the gradient's appearance.</returns>
    Public Function Picture(ByVal height As Integer) As Bitmap
        Dim allColors = ColorArray()
        ' A new Bitmap defaults to 32bpp ARGB with four bytes per pixel, which the byte offsets
        ' below depend on.
        Dim gradientPicture = New Bitmap(256, height)
        Dim rect As Rectangle = New Rectangle(0, 0, gradientPicture.Width, gradientPicture.Height)
        Dim gpData As BitmapData = gradientPicture.LockBits(rect, ImageLockMode.WriteOnly, gradientPicture.PixelFormat)

        'The following is a complex way to paint the ENTIRE bitmap.
        Dim ptr As IntPtr = gpData.Scan0
        ' You can also get the actual byte array size from the image width, height and pixel format 
        ' But since GDI+ word-aligns the rows (Stride is actual width of a row) it's easier to 
        ' use what GDI+ calculated for the original image. This accounts for the word alignment of 
        ' rows, so the value isn't always exactly width * bytes per pixel. (Though often, it is). 
        ' If you are going to use a 3rd-party library, they usually don't tell you if they pad the rows,
        ' so assuming width * bytes per pixel can get you into a lot of trouble if they do not keep this
        ' behavior of GDI+. The way we handle it here with Stride will always work. Just make sure to 
        ' get Stride using the Abs() value and loop over absStride bytes, not Stride.
        Dim absStride As Integer = Math.Abs(gpData.Stride) ' Stride could be negative, meaning rows are arranged bottom-up
        Dim bytesTotal As Integer
        bytesTotal = absStride * gradientPicture.Height
        ' Pixels are built in a managed array, and the copy overwrites every byte of the locked
        ' area.
        Dim byteArray(bytesTotal - 1) As Byte
        'Draw a 256-pixel wide row using all of the colors of the gradient in order.
        For i = 0 To 255
            Dim drawingColor As Color

            drawingColor = allColors(i).ToColor()

            'Use the pointer to draw a straight vertical line using the current color.
            Dim startX As Integer = i * 4 'LockBits data is in blue|green|red|alpha order. 4 values per pixel.
            For j = 0 To height - 1
                ' A row of 256 pixels at 4 bytes each is 1024 bytes with no padding. Example:
                ' column 2 of row 1 starts at 1024 + 8 = 1032.
                Dim thisY = j * gpData.Stride + startX
                byteArray(thisY) = drawingColor.B
                byteArray(thisY + 1) = drawingColor.G
                byteArray(thisY + 2) = drawingColor.R
                byteArray(thisY + 3) = drawingColor.A
            Next
        Next


        Marshal.Copy(byteArray, 0, ptr, bytesTotal)

        ' Be SURE to unlock. May crash and/or have other errors if not
        gradientPicture.UnlockBits(gpData)
        Return gradientPicture
    End Function

    ''' <summary>
    ''' Checks for all points in which the gradient's direction changes, then changes the gradient to a generated format using those points as color keys.
    ''' </summary>
    ''' <param name="toleranceLevel">The maximum deviation from the exact color before it is dismissed as a key.</param>
    Public Sub SwitchToGeneratedType(ByVal toleranceLevel As Integer)
        ' ColorArray must hold at least 256 colors, since indexes up to 255 are read.
        Dim currentColorsList = ColorArray()
        Dim possibleKeys As New Dictionary(Of Integer, RMXGEN_Color)
        Dim startingPoint As Integer = 0
        'In order to detect all keys, this for loop will check if the average slope of all previous values remains consistent for a set range of values, then reset the slope when it doesn't.
        Do Until startingPoint = 255
            'End point is defined as the earliest point in which the average slope isn't constant compared to the current starting point.
            Dim endPoint = startingPoint + 1
            'Get the current average slope.
            Do Until endPoint = 256
                'Record the previous color and the next color.
                Dim prevRange = endPoint - startingPoint
                Dim prevColor As RMXGEN_Color = currentColorsList(startingPoint)
                Dim nextColor As RMXGEN_Color = currentColorsList(endPoint)

                'Get the slope for all color channels.
                Dim redSlope = (CDbl(nextColor.R) - CDbl(prevColor.R)) / prevRange
                Dim greenSlope = (CDbl(nextColor.G) - CDbl(prevColor.G)) / prevRange
                Dim blueSlope = (CDbl(nextColor.B) - CDbl(prevColor.B)) / prevRange

                Dim changeWasFound As Boolean = False

                ' Only the first inner pass has adjacent points, and startingPoint only grows, so
                ' each key is added once.
                If endPoint = startingPoint + 1 Then
                    'If the two points are adjacent, then there is a key at the starting point, which has to be added to the possible keys list.
                    possibleKeys.Add(startingPoint, prevColor)
                Else
                    'If the two points aren't adjacent, then all colors in between must be interogated and a slope change must be figured out.
                    For i = startingPoint + 1 To endPoint - 1
                        'Create 3 variables to store each value of the first color (the high value), in 3 different color components.
                        Dim prevRed As Double = prevColor.R
                        Dim prevGreen As Double = prevColor.G
                        Dim prevBlue As Double = prevColor.B
                        'Create 3 variables to store each value of the second color (the low value).
                        Dim currRed As Double = currentColorsList(i).R
                        Dim currGreen As Double = currentColorsList(i).G
                        Dim currBlue As Double = currentColorsList(i).B
                        'Make a prediction of each color component of the point to see if it deviates.
                        Dim predRed As Double = Math.Min(255, Math.Max(0, Int((i - startingPoint) * redSlope + prevRed)))
                        Dim predGreen As Double = Math.Min(255, Math.Max(0, Int((i - startingPoint) * greenSlope + prevGreen)))
                        Dim predBlue As Double = Math.Min(255, Math.Max(0, Int((i - startingPoint) * blueSlope + prevBlue)))

                        'If too many color components are found out of tolerance, then a key is created.
                        If currRed < predRed - toleranceLevel Or currRed > predRed + toleranceLevel Or
                            currGreen < predGreen - toleranceLevel Or currGreen > predGreen + toleranceLevel Or
                            currBlue < predBlue - toleranceLevel Or currBlue > predBlue + toleranceLevel Then
                            changeWasFound = True
                            Exit For
                        End If
                    Next
                End If

                If changeWasFound Then
                    ' A change needs at least one point in between, so endPoint - 1 lies past
                    ' startingPoint and the outer loop always advances. The next run starts at the
                    ' last endPoint that still fit.
                    startingPoint = endPoint - 1
                    Exit Do
                End If
                endPoint += 1
            Loop
            'If no changes were found, then the starting point is set to the end of the gradient.
            If endPoint = 256 Then
                possibleKeys.Add(255, currentColorsList(255))
                startingPoint = 255
            End If
        Loop

        'When all changes are found, the gradient becomes generated and the keys are determined to all possible keys.
        Type = RMXGEN_GradientType.Generated
        ' possibleKeys holds Integer keys from 0 to 255, each of which fits the Byte key. Each
        ' value passes through Clone before it is stored.
        Data = New Dictionary(Of Byte, RMXGEN_Color)
        For Each item In possibleKeys
            Dim key = item.Key
            Dim value = item.Value.Clone
            Data.Add(key, value)
        Next
    End Sub

    ''' <summary>
    ''' Changes the generated format to imported format by creating a key for every color in the array.
    ''' </summary>
    Public Sub SwitchToImportedType()
        ' Values are taken as ColorArray returns them, without Clone. After converting a one-key
        ' gradient, all 256 keys refer to one instance.
        Dim currentColorsList = ColorArray()
        Type = RMXGEN_GradientType.Imported
        Data = New Dictionary(Of Byte, RMXGEN_Color)
        For i = 0 To currentColorsList.Count - 1
            ' The check keeps each index inside the Byte key range.
            If i >= 0 And i <= 255 Then
                Data.Add(i, currentColorsList(i))
            End If
        Next
    End Sub
End Class

''' <summary>
''' String form of a gradient for Newtonsoft.Json. Data holds the "key#argb|" text built by
''' EncodeData.
''' </summary>
Public Class RMXGEN_Gradient_JSON
    'Which category the gradient belongs to. 
    Public Property Category As String
    'Name that will show up on-screen for the user.
    Public Property Name As String
    'Whether the gradient generates the color data or not.
    Public Property Type As Byte
    'The color data string that will be read by the program.
    Public Property Data As String

    'Builds a gradient with no set data.
    Public Sub New()
        Category = ""
        Name = ""
        Type = 0
        Data = ""
    End Sub

    Public Sub New(ByVal original As RMXGEN_Gradient)
        Category = original.Category
        Name = original.Name
        ' Stores the enum value, 1 or 2.
        Type = original.Type
        Data = EncodeData(original.Data)
    End Sub

    ''' <summary>
    ''' Builds an ini-suited color data string from a Dictionary containing an RMXGEN_Gradient's color data.
    ''' </summary>
    ''' <param name="originalData">The Dictionary to be converted into a string.</param>
    ''' <returns>The ini-suited string version of the Dictionary provided.</returns>
    Private Shared Function EncodeData(ByVal originalData As Dictionary(Of Byte, RMXGEN_Color)) As String
        Dim output As New System.Text.StringBuilder
        For Each item In originalData
            ' Rebuilt from R, G and B only, so the stored alpha is always 255. Example: key 3
            ' holding (255, 0, 0) writes "3#-65536|".
            Dim argbColor = Color.FromArgb(item.Value.R, item.Value.G, item.Value.B)
            output.Append(item.Key)
            output.Append("#"c)
            output.Append(argbColor.ToArgb())
            ' Every entry ends with "|", including the last, and DecodeData relies on that.
            output.Append("|"c)
        Next
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Interprets the color data in the ini file into a Dictionary for use with the gradient.
    ''' </summary>
    ''' <returns>The Dictionary version of the ini-suited string.</returns>
    Public Function DecodeData() As Dictionary(Of Byte, RMXGEN_Color)
        Dim output As New Dictionary(Of Byte, RMXGEN_Color)
        Dim allDataSectors = Data.Split("|")
        ' Stops before the last piece, which is the empty text after the trailing "|". An empty
        ' Data string yields an empty dictionary.
        For i = 0 To allDataSectors.Length - 2
            Dim thisColor = allDataSectors(i).Split("#")
            ' Val's Double is narrowed to the Byte key. A repeated key makes Add throw.
            Dim key = Val(thisColor(0))
            Dim value = Color.FromArgb(Val(thisColor(1)))
            output.Add(key, New RMXGEN_Color(value))
        Next
        Return output
    End Function
End Class
