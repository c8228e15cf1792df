Imports System.Collections.Concurrent
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Runtime.InteropServices

''' <summary>
''' Recolouring methods return a new bitmap and leave the pixels of the bitmaps passed in as they
''' were. Resource paths and mask colours come from Program.database.
''' </summary>
Module ImageProcessor

    ''' <summary>
    ''' Loads the specific image.
    ''' </summary>
    ''' <param name="filePath">The full path.</param>
    ''' <returns>The image as a bitmap.</returns>
    Public Function LoadImage(filePath As String) As Bitmap

        Logger.DebugStart("ImageProcessor.LoadImage()")
        Logger.Debug(filePath)

        ' Returns Nothing for a missing file; an unreadable or non-image file throws from the
        ' Bitmap constructor.
        If System.IO.File.Exists(filePath) Then
            Logger.DebugEnd("ImageProcessor.LoadImage()")
            ' Reading all bytes first builds the bitmap from memory, so no handle to the file
            ' stays open after return.
            Dim fileBytes As Byte() = IO.File.ReadAllBytes(filePath)
            ' Resolution is forced to 96 DPI below, so DrawImage at a point draws at pixel size
            ' whatever the file stored.
            Dim bmp As Bitmap
            ' The stream stays open for the bitmap's lifetime, since GDI+ may read it again later.
            Dim ms As New IO.MemoryStream(fileBytes)
            bmp = New Bitmap(ms)

            ' Ensure Default DPI of 96
            bmp.SetResolution(96, 96)
            Return bmp
        End If
        Logger.DebugEnd("ImageProcessor.LoadImage() -> NOTHING")
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the specific icon from the specified icon path
    ''' </summary>
    ''' <param name="iconPath">Path of the icon to load.</param>
    ''' <returns>Bitmap of the icon, or Nothing if the file does not exist</returns>
    Public Function LoadIcon(iconPath As String, Optional debugAsync As Boolean = False) As Bitmap
        Logger.DebugStart($"ImageProcessor.LoadIcon(iconPath={iconPath})", debugAsync)
        ' iconPath is relative to ResourceDirectory; an absolute iconPath is returned unchanged by
        ' Path.Combine.
        Dim fullPath = IO.Path.Combine(Program.database.ResourceDirectory, iconPath)
        Dim bitmap = ImageProcessor.LoadImage(fullPath)
        Logger.DebugEnd($"ImageProcessor.LoadIcon(iconPath={iconPath})", debugAsync)
        Return bitmap
    End Function

    ''' <summary>
    ''' Returns an empty bitmap resource which is human-readable.
    ''' </summary>
    ''' <param name="resourceName">The resource name formatted_like_this.</param>
    ''' <returns>The bitmap empty resource for the given category.</returns>
    Public Function LoadEmptyIcon(resourceName As String, Optional debugAsync As Boolean = False) As Bitmap

        ' Draws a 64x64 placeholder: a half-transparent black square with the name split on
        ' underscores, each line in black text with a one-pixel white outline.
        Logger.DebugStart($"ImageProcessor.LoadEmptyIcon(resourceName={resourceName})", debugAsync)

        ' Set the size of the bitmap
        Dim width As Integer = 64
        Dim height As Integer = 64
        Dim bitmap As New Bitmap(width, height)

        ' Create a semi-transparent effect over the image
        Using g As Graphics = Graphics.FromImage(bitmap)
            ' Enable high-quality text rendering
            g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
            Dim overlayBrush As New SolidBrush(Color.FromArgb(128, 0, 0, 0))
            g.FillRectangle(overlayBrush, 0, 0, width, height)

            Dim font As Font = New Font("Segoe UI", 9, FontStyle.Bold, GraphicsUnit.Pixel)
            Dim blackBrush As New SolidBrush(Color.Black)
            Dim whiteBrush As New SolidBrush(Color.White)
            ' Split the text into two lines if necessary
            Dim lines As List(Of String) = SplitTextIntoLines(resourceName, font, g, width)
            ' Block height uses the height of "A" for every line, while each line then advances by
            ' its own measured height.
            Dim lineHeight As Single = lines.Count * g.MeasureString("A", font).Height
            ' Centres the block vertically. An empty name gives no lines, so only the overlay is
            ' drawn.
            Dim yStart As Single = (height - lineHeight) / 2

            ' Draw each line centered
            For Each line In lines
                Dim textSize = g.MeasureString(line, font)
                Dim x As Single = (width - textSize.Width) / 2 ' Center horizontally

                ' Draw the white outline by offsetting the text position
                For dx As Integer = -1 To 1
                    ' The eight surrounding offsets form the outline; the centre is skipped and
                    ' drawn in black afterwards so it sits on top.
                    For dy As Integer = -1 To 1
                        If dx <> 0 OrElse dy <> 0 Then ' Don't draw white text directly behind black text
                            g.DrawString(line, font, whiteBrush, x + dx, yStart + dy)
                        End If
                    Next
                Next

                ' Draw the black text in the center
                g.DrawString(line, font, blackBrush, x, yStart)
                yStart += textSize.Height ' Move to the next line
            Next
            overlayBrush.Dispose()
            font.Dispose()
            blackBrush.Dispose()
            whiteBrush.Dispose()
        End Using
        Logger.DebugEnd($"ImageProcessor.LoadEmptyIcon(resourceName={resourceName})", debugAsync)
        Return bitmap
    End Function

    ''' <summary>
    ''' Helper
    ''' Spilts the text string into lines to fit within the max width
    ''' </summary>
    ''' <param name="text">The string containing underscores (_).</param>
    ''' <param name="font">The font to use for rendering the text.</param>
    ''' <param name="grph">The graphics object used for measuring the text size.</param>
    ''' <param name="maxWidth">The maximum width allowed for each line.</param>
    ''' <returns>A list of strings, each representing a line of text that fits within the maximum width.</returns>
    Private Function SplitTextIntoLines(text As String, font As Font, grph As Graphics, maxWidth As Integer) As List(Of String)
        ' Create a list to store the lines of text
        Dim lines As New List(Of String)
        ' Greedy wrapping: words join with spaces until the next one would exceed maxWidth.
        ' RemoveEmptyEntries means repeated or leading underscores produce no empty words.
        Dim words As String() = text.Split({"_"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim currentLine As String = ""

        ' Iterate over each word in the text
        For Each word As String In words
            ' Determine the new line by adding the current word
            Dim newLine As String = If(currentLine.Length > 0, currentLine & " " & word, word)

            ' Measure the size of the new line
            Dim size = grph.MeasureString(newLine, font)

            ' If the new line exceeds the max width
            If size.Width > maxWidth Then
                ' If the current line isn't empty, add it to the list of lines
                If currentLine.Length > 0 Then
                    ' A single word wider than maxWidth still goes on its own line unbroken and
                    ' may be clipped when drawn.
                    lines.Add(currentLine)
                End If
                ' Start a new line with the current word
                currentLine = word
            Else
                ' Otherwise, continue building the current line
                currentLine = newLine
            End If
        Next

        ' Add the last line to the list if it's not empty
        If currentLine.Length > 0 Then
            lines.Add(currentLine)
        End If

        ' Return the list of lines
        Return lines
    End Function

    ''' <summary>
    ''' Helper
    ''' Retrieves a list of unique colors used in a bitmap image.
    ''' </summary>
    ''' <param name="bmp">The `Bitmap` object from which to extract colors.</param>
    ''' <returns>A list of unique `Color` objects found in the bitmap.</returns>
    Public Function GetImageColors(bmp As Bitmap) As List(Of Color)
        ' Locks read-only in the bitmap's own pixel format, so each format needs its own decoder
        ' below; any other format throws NotSupportedException.
        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim bmpData As BitmapData = bmp.LockBits(rect, ImageLockMode.ReadOnly, bmp.PixelFormat)

        ' Create a byte array to hold the bitmap data
        Dim bytes As Integer = Math.Abs(bmpData.Stride) * bmp.Height
        Dim rgbValues(bytes - 1) As Byte

        ' Copy the pixel data from the bitmap to the byte array
        Marshal.Copy(bmpData.Scan0, rgbValues, 0, bytes)

        Dim uniqueColors As List(Of Color)
        Select Case bmp.PixelFormat
            Case PixelFormat.Format1bppIndexed
                uniqueColors = Get1bppIndexedImageColors(rgbValues, bmpData, bmp.Palette)
            Case PixelFormat.Format4bppIndexed
                uniqueColors = Get4bppIndexedImageColors(rgbValues, bmpData, bmp.Palette)
            Case PixelFormat.Format8bppIndexed
                uniqueColors = Get8bppIndexedImageColors(rgbValues, bmpData, bmp.Palette)
            Case PixelFormat.Format24bppRgb
                ' 24-bit and 32-bit RGB results are opaque (alpha 255), since no alpha byte is
                ' read.
                uniqueColors = Get24bppRgbImageColors(rgbValues, bmpData)
            Case PixelFormat.Format32bppRgb
                uniqueColors = Get32bppRgbImageColors(rgbValues, bmpData)
            Case PixelFormat.Format32bppArgb
                uniqueColors = Get32bppArgbImageColors(rgbValues, bmpData)
            Case Else
                bmp.UnlockBits(bmpData)
                Throw New NotSupportedException("Unsupported pixel size")
        End Select
        bmp.UnlockBits(bmpData)
        Return uniqueColors
    End Function

    ''' <summary>
    ''' Helper
    ''' Retrieves a list of unique colors used in the bitmap image at the specified file path.
    ''' </summary>
    ''' <param name="filePath">The path to the image file, relative to the resource directory.</param>
    ''' <returns>A list of unique <see cref="System.Drawing.Color"/> objects found in the bitmap.</returns>
    Public Function GetImageColors(filePath As String) As List(Of Color)
        Logger.DebugStart($"ImageProcessor.GetImageColors(filePath={filePath})")
        ' The path is relative to the resource directory. Unlike LoadIcon, a missing file throws
        ' from the Bitmap constructor instead of returning Nothing.
        Dim fullPath = IO.Path.Combine(Program.database.ResourceDirectory, filePath)
        Dim colors As List(Of Color)
        Using bitmap As New Bitmap(fullPath)
            colors = GetImageColors(bitmap)
        End Using
        Logger.DebugEnd($"ImageProcessor.GetImageColors(filePath={filePath})")
        Return colors
    End Function

    ''' <summary>
    ''' Helper: 
    ''' Extracts the list of unique colors from a locked 1 bits per pixel (bpp) indexed image.
    ''' </summary>
    ''' <param name="rgbValues">The byte array containing the pixel data.</param>
    ''' <param name="bmpData">The BitmapData object for the locked image data.</param>
    ''' <param name="palette">The color palette of the indexed image.</param>
    Private Function Get1bppIndexedImageColors(rgbValues() As Byte, bmpData As BitmapData, palette As ColorPalette) As List(Of Color)
        Logger.DebugStart($"ImageProcessor.Get1bppIndexedImageColors()")
        Dim uniqueColors As New HashSet(Of Color)

        For y As Integer = 0 To bmpData.Height - 1
            ' Eight pixels per byte, most significant bit first: pixel x=10 is in byte 1, bit 7 -
            ' 2 = 5.
            For x As Integer = 0 To bmpData.Width - 1 Step 8
                Dim index As Integer = y * bmpData.Stride + x \ 8
                Dim byteValue As Byte = rgbValues(index)

                For i As Integer = 0 To 7
                    ' Skips bits past Width in the last byte of a row, which are padding.
                    If x + i < bmpData.Width Then
                        Dim colorIndex As Integer = (byteValue >> (7 - i)) And 1
                        uniqueColors.Add(palette.Entries(colorIndex))
                    End If
                Next
            Next
        Next
        Logger.DebugEnd($"ImageProcessor.Get1bppIndexedImageColors()")
        Return uniqueColors.ToList()
    End Function

    ''' <summary>
    ''' Helper: 
    ''' Extracts the list of unique colors from a locked 4 bits per pixel (bpp) indexed image.
    ''' </summary>
    ''' <param name="rgbValues">The byte array containing the pixel data.</param>
    ''' <param name="bmpData">The BitmapData object for the locked image data.</param>
    ''' <param name="palette">The color palette of the indexed image.</param>
    Private Function Get4bppIndexedImageColors(rgbValues() As Byte, bmpData As BitmapData, palette As ColorPalette) As List(Of Color)
        Logger.DebugStart($"ImageProcessor.Get4bppIndexedImageColors()")
        Dim uniqueColors As New HashSet(Of Color)

        For y As Integer = 0 To bmpData.Height - 1
            ' Two pixels per byte, high nibble first. When Width is odd, the low nibble of each
            ' row's last byte is padding and is skipped.
            For x As Integer = 0 To bmpData.Width - 1 Step 2
                Dim index As Integer = y * bmpData.Stride + x \ 2
                Dim byteValue As Byte = rgbValues(index)

                Dim highNibble As Integer = (byteValue And &HF0) >> 4
                Dim lowNibble As Integer = byteValue And &HF
                uniqueColors.Add(palette.Entries(highNibble))

                If x + 1 < bmpData.Width Then
                    uniqueColors.Add(palette.Entries(lowNibble))
                End If
            Next
        Next
        Logger.DebugEnd($"ImageProcessor.Get4bppIndexedImageColors()")
        Return uniqueColors.ToList()
    End Function

    ''' <summary>
    ''' Helper: 
    ''' Extracts the list of unique colors from a locked 8 bits per pixel (bpp) indexed image.
    ''' </summary>
    ''' <param name="rgbValues">The byte array containing the pixel data.</param>
    ''' <param name="bmpData">The BitmapData object for the locked image data.</param>
    ''' <param name="palette">The color palette of the indexed image.</param>
    Private Function Get8bppIndexedImageColors(rgbValues() As Byte, bmpData As BitmapData, palette As ColorPalette) As List(Of Color)
        Logger.DebugStart($"ImageProcessor.Get8bppIndexedImageColors()")
        Dim uniqueColors As New HashSet(Of Color)

        For y As Integer = 0 To bmpData.Height - 1
            For x As Integer = 0 To bmpData.Width - 1
                Dim index As Integer = y * bmpData.Stride + x
                Dim colorIndex As Integer = rgbValues(index)

                uniqueColors.Add(palette.Entries(colorIndex))
            Next
        Next
        Logger.DebugEnd($"ImageProcessor.Get8bppIndexedImageColors()")
        Return uniqueColors.ToList()
    End Function

    ''' <summary>
    ''' Helper: 
    ''' Extracts the list of unique colors from a locked 24 bits per pixel (bpp) RGB image.
    ''' </summary>
    ''' <param name="rgbValues">The byte array containing the pixel data.</param>
    ''' <param name="bmpData">The BitmapData object for the locked image data.</param>
    Private Function Get24bppRgbImageColors(rgbValues() As Byte, bmpData As BitmapData) As List(Of Color)
        Logger.DebugStart($"ImageProcessor.Get24bppRgbImageColors()")
        Dim uniqueColors As New HashSet(Of Color)

        For y As Integer = 0 To bmpData.Height - 1
            For x As Integer = 0 To bmpData.Width - 1
                ' Bytes are stored B, G, R, hence the reversed offsets.
                Dim index As Integer = y * bmpData.Stride + x * 3
                Dim r As Byte = rgbValues(index + 2)
                Dim g As Byte = rgbValues(index + 1)
                Dim b As Byte = rgbValues(index)

                uniqueColors.Add(Color.FromArgb(r, g, b))
            Next
        Next
        Logger.DebugEnd($"ImageProcessor.Get24bppRgbImageColors()")
        Return uniqueColors.ToList()
    End Function

    ''' <summary>
    ''' Helper: 
    ''' Extracts the list of unique colors from a locked 32 bits per pixel (bpp) RGB image.
    ''' </summary>
    ''' <param name="rgbValues">The byte array containing the pixel data.</param>
    ''' <param name="bmpData">The BitmapData object for the locked image data.</param>
    Private Function Get32bppRgbImageColors(rgbValues() As Byte, bmpData As BitmapData) As List(Of Color)
        Logger.DebugStart($"ImageProcessor.Get32bppRgbImageColors()")
        Dim uniqueColors As New HashSet(Of Color)

        For y As Integer = 0 To bmpData.Height - 1
            For x As Integer = 0 To bmpData.Width - 1
                Dim index As Integer = y * bmpData.Stride + x * 4
                Dim r As Byte = rgbValues(index + 2)
                Dim g As Byte = rgbValues(index + 1)
                Dim b As Byte = rgbValues(index)

                uniqueColors.Add(Color.FromArgb(r, g, b))
            Next
        Next
        Logger.DebugEnd($"ImageProcessor.Get32bppRgbImageColors()")
        Return uniqueColors.ToList()
    End Function

    ''' <summary>
    ''' Helper: 
    ''' Extracts the list of unique colors from a locked 32 bits per pixel (bpp) ARGB image.
    ''' </summary>
    ''' <param name="rgbValues">The byte array containing the pixel data.</param>
    ''' <param name="bmpData">The BitmapData object for the locked image data.</param>
    Private Function Get32bppArgbImageColors(rgbValues() As Byte, bmpData As BitmapData) As List(Of Color)
        Logger.DebugStart($"ImageProcessor.Get32bppArgbImageColors()")
        Dim uniqueColors As New HashSet(Of Color)

        For y As Integer = 0 To bmpData.Height - 1
            For x As Integer = 0 To bmpData.Width - 1
                Dim index As Integer = y * bmpData.Stride + x * 4
                Dim a As Byte = rgbValues(index + 3)
                Dim r As Byte = rgbValues(index + 2)
                Dim g As Byte = rgbValues(index + 1)
                Dim b As Byte = rgbValues(index)

                uniqueColors.Add(Color.FromArgb(a, r, g, b))
            Next
        Next
        Logger.DebugEnd($"ImageProcessor.Get32bppArgbImageColors()")
        Return uniqueColors.ToList()
    End Function

    ''' <summary>
    ''' Colorize [Method].
    ''' Colors a bitmap using a Highly customizable Gradient to render a Color Array of RGB.
    ''' Only gradients whose key is a known mask color in the database are applied; each one recolors the whole image by its greyscale (0-255) index.
    ''' </summary>
    ''' <param name="originalBitmap">The original bitmap to recolor.</param>
    ''' <param name="colorChanges">The dictionary of colors to change. The key represents the color to change, and the value represents the gradient to apply.</param>
    ''' <returns>The modified bitmap.</returns>
    Public Function ColorBitmapWithFile(originalBitmap As Bitmap, colorChanges As Dictionary(Of String, RMXGEN_Gradient)) As Bitmap
        ' Every pixel is recoloured for each applicable gradient, not only pixels of the mask
        ' colour. Each later gradient reads the bytes the previous one wrote, so with several keys
        ' the result depends on their order in the dictionary.
        Logger.DebugStart($"ImageProcessor.ColorBitmapWithFile()")

        Dim modifiedBitmap As New Bitmap(originalBitmap)
        Dim rect As New Rectangle(0, 0, modifiedBitmap.Width, modifiedBitmap.Height)
        Dim bmpData As BitmapData = modifiedBitmap.LockBits(rect, ImageLockMode.ReadWrite, modifiedBitmap.PixelFormat)

        Dim stride As Integer = bmpData.Stride
        Dim Scan0 As IntPtr = bmpData.Scan0
        Dim bytes As Integer = Math.Abs(stride) * bmpData.Height
        Dim rgbValues(bytes - 1) As Byte

        Marshal.Copy(Scan0, rgbValues, 0, bytes)

        ' Pixels are read as B, G, R at bytes 0..2, so only 24- and 32-bit formats fit. Alpha
        ' bytes are left untouched.
        Dim bytesPerPixel As Integer = Image.GetPixelFormatSize(modifiedBitmap.PixelFormat) \ 8
        Dim heightInPixels As Integer = modifiedBitmap.Height
        Dim widthInPixels As Integer = modifiedBitmap.Width

        For Each colorChange As KeyValuePair(Of String, RMXGEN_Gradient) In colorChanges
            If Not Program.database.MaskColors.ContainsKey(colorChange.Key) Then
                Continue For
            End If
            Dim color As RMXGEN_Color = Program.database.MaskColors(colorChange.Key).Color
            Dim gradientArray() = colorChange.Value.ColorTrueArray()

            ' Iterate through the pixels of the bitmap and replace each tone with the gradient color
            Parallel.For(0, heightInPixels, Sub(y)
                                                For x As Integer = 0 To widthInPixels - 1
                                                    Dim currentLine As Integer = y * stride
                                                    Dim pos As Integer = currentLine + x * bytesPerPixel

                                                    Dim b As Byte = rgbValues(pos)
                                                    Dim g As Byte = rgbValues(pos + 1)
                                                    Dim r As Byte = rgbValues(pos + 2)

                                                    ' Averages the three channels, rounded by CByte with
                                                    ' halves going to the even number: b=10, g=20, r=31
                                                    ' gives 61/3 ≈ 20.3, so 20.
                                                    Dim grayscale As Byte = CByte((CInt(b) + g + r) / 3)
                                                    ' Inverted so black maps to gradient index 255 and
                                                    ' white to 0; grey 20 gives index 235. The gradient
                                                    ' array must hold 256 entries.
                                                    Dim colorIndex As Byte = Math.Min(255, Math.Max(0, Byte.MaxValue - grayscale))

                                                    Dim gradientColor = gradientArray(colorIndex)
                                                    rgbValues(pos) = gradientColor.B
                                                    rgbValues(pos + 1) = gradientColor.G
                                                    rgbValues(pos + 2) = gradientColor.R
                                                Next
                                            End Sub)
        Next

        ' Written back once after all gradients, so the bitmap changes only after the whole loop.
        Marshal.Copy(rgbValues, 0, Scan0, bytes)
        modifiedBitmap.UnlockBits(bmpData)

        Logger.DebugEnd($"ImageProcessor.ColorBitmapWithFile()")
        Return modifiedBitmap
    End Function

    ''' <summary>
    ''' Recolours every pixel from one gradient with the same inverted-grey index as
    ''' ColorBitmapWithFile, on one thread. The source bitmap's pixels are left as they were, alpha
    ''' bytes are untouched, and only 24- and 32-bit formats fit the B, G, R reading.
    ''' </summary>
    Public Function ProcessColorBitmapWithFile(originalBitmap As Bitmap, gradient As RMXGEN_Gradient) As Bitmap

        Logger.DebugStart($"ImageProcessor.ProcessColorBitmapWithFile()")

        ' Create a copy of the original bitmap to avoid modifying the original
        Dim modifiedBitmap As New Bitmap(originalBitmap)
        Dim gradientArray = gradient.ColorArray()

        ' Lock the bitmap to access its pixel data
        Dim rect As New Rectangle(0, 0, modifiedBitmap.Width, modifiedBitmap.Height)
        Dim bmpData As BitmapData = modifiedBitmap.LockBits(rect, ImageLockMode.ReadWrite, modifiedBitmap.PixelFormat)

        Dim stride As Integer = bmpData.Stride
        Dim Scan0 As IntPtr = bmpData.Scan0
        Dim bytes As Integer = Math.Abs(stride) * bmpData.Height
        Dim rgbValues(bytes - 1) As Byte

        ' Copy the pixel data to a byte array
        Marshal.Copy(Scan0, rgbValues, 0, bytes)

        Dim bytesPerPixel As Integer = Image.GetPixelFormatSize(modifiedBitmap.PixelFormat) \ 8
        ' These hold the last row and column index, not the count, because the loops below run to
        ' them inclusively.
        Dim heightInPixels As Integer = modifiedBitmap.Height - 1
        Dim widthInPixels As Integer = modifiedBitmap.Width - 1

        ' Iterate through each pixel of the bitmap
        For y As Integer = 0 To heightInPixels
            For x As Integer = 0 To widthInPixels

                Dim currentLine As Integer = y * stride
                Dim pos As Integer = currentLine + x * bytesPerPixel

                Dim b As Byte = rgbValues(pos)
                Dim g As Byte = rgbValues(pos + 1)
                Dim r As Byte = rgbValues(pos + 2)

                ' Calculate the grayscale intensity
                ' Can also be reverse by Colors[255 - intensity] which will invert the gradient
                Dim grayscale As Byte = CByte((CInt(b) + g + r) / 3)
                Dim colorIndex As Byte = Math.Min(255, Math.Max(0, Byte.MaxValue - grayscale))

                ' Get the color from the gradient based on grayscale intensity
                Dim gradientColor = gradientArray(colorIndex)

                ' Set the new color
                rgbValues(pos) = gradientColor.B
                rgbValues(pos + 1) = gradientColor.G
                rgbValues(pos + 2) = gradientColor.R
            Next
        Next

        ' Copy the modified pixel data back to the bitmap
        Marshal.Copy(rgbValues, 0, Scan0, bytes)
        modifiedBitmap.UnlockBits(bmpData)


        Logger.DebugEnd($"ImageProcessor.ProcessColorBitmapWithFile()")

        Return modifiedBitmap
    End Function

    ''' <summary>
    ''' Colorize [Method].
    ''' Colors a bitmap image based on a mask bitmap image, changing the color of a defined color palatte.
    ''' Faster.
    ''' Uses locked bits for direct pixel access and modification.
    ''' </summary>
    ''' <param name="originalBitmap">The original bitmap image to modify.</param>
    ''' <param name="maskBitmap">The mask bitmap image used for color replacement.</param>
    ''' <param name="colorChanges">A dictionary of color changes to make, where the keys are colors to replace and the values are gradients to apply.</param>
    ''' <returns>The modified bitmap image.</returns>
    Public Function ColorBitmapWithMask(originalBitmap As Bitmap, maskBitmap As Bitmap, colorChanges As Dictionary(Of String, RMXGEN_Gradient)) As Bitmap
        Logger.DebugStart($"ImageProcessor.ColorBitmapWithMask()")

        ' Create a duplicate of the original bitmap to avoid modifying it
        Dim modifiedBitmap As New Bitmap(originalBitmap)
        ' The original must be 24- or 32-bit, because SetColorToLockedBitmap throws for other
        ' formats. The mask may also be 1-, 4- or 8-bit indexed.
        Dim rect As New Rectangle(0, 0, modifiedBitmap.Width, modifiedBitmap.Height)

        ' Lock the bitmap bits for read-write access
        Dim bmpData As BitmapData = modifiedBitmap.LockBits(rect, ImageLockMode.ReadWrite, modifiedBitmap.PixelFormat)
        ' The mask is locked with the original's rectangle, so it must be at least as large as the
        ' original or LockBits throws.
        Dim maskData As BitmapData = maskBitmap.LockBits(rect, ImageLockMode.ReadOnly, maskBitmap.PixelFormat)
        Try

        Dim length As Integer = Math.Abs(bmpData.Stride) * bmpData.Height
        Dim maskLength As Integer = Math.Abs(maskData.Stride) * maskData.Height
        Dim bytes(length - 1) As Byte
        Dim maskBytes(maskLength - 1) As Byte

        ' Copy the pixel data to the bytes arrays
        Marshal.Copy(bmpData.Scan0, bytes, 0, length)
        Marshal.Copy(maskData.Scan0, maskBytes, 0, maskLength)

        ' Get the color palettes
        Dim palette As ColorPalette = modifiedBitmap.Palette
        Dim maskPalette As ColorPalette = maskBitmap.Palette

        ' Process each color change
        For Each colorChange In colorChanges
            ' Keys that are not known mask colours are skipped.
            If Not Program.database.MaskColors.ContainsKey(colorChange.Key) Then
                Continue For
            End If

            ' Get the color to replace and the gradient to apply
            Dim colorToReplace = Program.database.MaskColors(colorChange.Key).Color
            ' The gradient must hold 256 entries, indexed by the inverted grey value as in
            ' ColorBitmapWithFile.
            Dim gradientColors = colorChange.Value.ColorArray()

            ' Iterate over each pixel in the bitmap
            For y As Integer = 0 To modifiedBitmap.Height - 1
                ' The match compares R, G and B only, so mask alpha is ignored. Pixels whose mask
                ' colour matches no applied key keep their colour.
                For x As Integer = 0 To modifiedBitmap.Width - 1
                    ' Get the color of the pixel in the mask bitmap at the current position
                    Dim maskPixelColor As Color = GetColorFromLockedBitmap(x, y, maskBitmap, maskData, maskBytes)

                    ' Check if the mask pixel color matches the color to replace
                    If maskPixelColor.R = colorToReplace.R AndAlso
                           maskPixelColor.G = colorToReplace.G AndAlso
                           maskPixelColor.B = colorToReplace.B Then

                        ' Get the color of the pixel in the original bitmap at the current position
                        Dim originalPixelColor As Color = GetColorFromLockedBitmap(x, y, modifiedBitmap, bmpData, bytes)

                        ' Calculate the grayscale intensity
                        Dim grayscale As Byte = CByte((CInt(originalPixelColor.B) + originalPixelColor.G + originalPixelColor.R) / 3)

                        ' Determine the color index based on the grayscale value
                        Dim colorIndex As Byte = Math.Min(255, Math.Max(0, Byte.MaxValue - grayscale))

                        ' Get the new color from the gradient colors
                        Dim newColor As Color = gradientColors(colorIndex).ToColor()

                        ' Set the new color in the original bitmap
                        SetColorToLockedBitmap(x, y, modifiedBitmap, bmpData, bytes, newColor)
                    End If
                Next
            Next
        Next

        ' Copy the modified pixel data back to the bitmap
        Marshal.Copy(bytes, 0, bmpData.Scan0, length)
        Finally
            ' Unlock the bitmap bits
            modifiedBitmap.UnlockBits(bmpData)
            maskBitmap.UnlockBits(maskData)
        End Try

        Logger.DebugEnd($"ImageProcessor.ColorBitmapWithMask()")

        ' Return the modified bitmap
        Return modifiedBitmap
    End Function

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Function GetColorFromLockedBitmap(x As Integer, y As Integer, bmp As Bitmap, bmpData As BitmapData, rgbValues As Byte()) As Color
        Select Case bmp.PixelFormat
            Case PixelFormat.Format1bppIndexed
                Return GetColorFromLocked1bppRgbBitmap(x, y, bmpData, bmp.Palette, rgbValues)
            Case PixelFormat.Format4bppIndexed
                Return GetColorFromLocked4bppRgbBitmap(x, y, bmpData, bmp.Palette, rgbValues)
            Case PixelFormat.Format8bppIndexed
                Return GetColorFromLocked8bppRgbBitmap(x, y, bmpData, bmp.Palette, rgbValues)
            Case PixelFormat.Format24bppRgb
                Return GetColorFromLocked24bppRgbBitmap(x, y, bmpData, rgbValues)
            Case PixelFormat.Format32bppRgb
                Return GetColorFromLocked32bppRgbBitmap(x, y, bmpData, rgbValues)
            Case PixelFormat.Format32bppArgb
                Return GetColorFromLocked32bppArgbBitmap(x, y, bmpData, rgbValues)
            Case Else
                Throw New NotSupportedException($"Unsupported color reading from bitmap of pixel format: {bmp.PixelFormat}")
        End Select
    End Function

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Function GetColorFromLocked1bppRgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, palette As ColorPalette, rgbValues As Byte()) As Color
        Dim index As Integer = y * bmpData.Stride + x \ 8
        ' Same bit order as Get1bppIndexedImageColors: x=10 reads byte 1, bit 5.
        Dim bitOffset As Integer = 7 - (x Mod 8)
        Dim byteValue As Byte = rgbValues(index)
        Dim colorIndex As Integer = (byteValue >> bitOffset) And 1
        Return palette.Entries(colorIndex)
    End Function

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Function GetColorFromLocked4bppRgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, palette As ColorPalette, rgbValues As Byte()) As Color
        Dim index As Integer = y * bmpData.Stride + x \ 2
        Dim byteValue As Byte = rgbValues(index)
        Dim colorIndex As Integer
        ' Even x reads the high nibble and odd x the low one, so x=5 reads the low nibble of byte
        ' 2.
        If x Mod 2 = 0 Then
            colorIndex = (byteValue And &HF0) >> 4 ' High nibble
        Else
            colorIndex = byteValue And &HF ' Low nibble
        End If
        Return palette.Entries(colorIndex)
    End Function

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Function GetColorFromLocked8bppRgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, palette As ColorPalette, rgbValues As Byte()) As Color
        Dim index As Integer = y * bmpData.Stride + x
        Dim colorIndex As Integer = rgbValues(index)
        Return palette.Entries(colorIndex)
    End Function

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Function GetColorFromLocked24bppRgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, rgbValues As Byte()) As Color
        Dim index As Integer = y * bmpData.Stride + x * 3
        Dim r As Integer = rgbValues(index + 2)
        Dim g As Integer = rgbValues(index + 1)
        Dim b As Integer = rgbValues(index)
        Return Color.FromArgb(r, g, b)
    End Function

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Function GetColorFromLocked32bppRgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, rgbValues As Byte()) As Color
        Dim index As Integer = y * bmpData.Stride + x * 4
        Dim r As Integer = rgbValues(index + 2)
        Dim g As Integer = rgbValues(index + 1)
        Dim b As Integer = rgbValues(index)
        Return Color.FromArgb(r, g, b)
    End Function

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Function GetColorFromLocked32bppArgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, rgbValues As Byte()) As Color
        Dim index As Integer = y * bmpData.Stride + x * 4
        Dim a As Integer = rgbValues(index + 3)
        Dim r As Integer = rgbValues(index + 2)
        Dim g As Integer = rgbValues(index + 1)
        Dim b As Integer = rgbValues(index)
        Return Color.FromArgb(a, r, g, b)
    End Function

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Sub SetColorToLockedBitmap(x As Integer, y As Integer, bmp As Bitmap, bmpData As BitmapData, ByRef rgbValues() As Byte, color As Color)
        Select Case bmp.PixelFormat
            Case PixelFormat.Format24bppRgb
                SetColorToLocked24bppRgbBitmap(x, y, bmpData, rgbValues, color)
            Case PixelFormat.Format32bppRgb
                SetColorToLocked32bppRgbBitmap(x, y, bmpData, rgbValues, color)
            Case PixelFormat.Format32bppArgb
                SetColorToLocked32bppArgbBitmap(x, y, bmpData, rgbValues, color)
            Case Else
                Throw New NotSupportedException($"Unsupported color setting to bitmap of pixel format: {bmp.PixelFormat}")
        End Select
    End Sub

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Sub SetColorToLocked24bppRgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, rgbValues() As Byte, color As Color)
        Dim index As Integer = y * bmpData.Stride + x * 3
        rgbValues(index + 2) = color.R
        rgbValues(index + 1) = color.G
        rgbValues(index) = color.B
    End Sub

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Sub SetColorToLocked32bppRgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, rgbValues() As Byte, color As Color)
        Dim index As Integer = y * bmpData.Stride + x * 4
        rgbValues(index + 2) = color.R
        rgbValues(index + 1) = color.G
        rgbValues(index) = color.B
        ' Alpha is ignored for 32bppRgb
    End Sub

    ''' <summary>
    ''' Helper
    ''' </summary>
    Private Sub SetColorToLocked32bppArgbBitmap(x As Integer, y As Integer, bmpData As BitmapData, rgbValues() As Byte, color As Color)
        Dim index As Integer = y * bmpData.Stride + x * 4
        rgbValues(index + 2) = color.R
        rgbValues(index + 1) = color.G
        rgbValues(index) = color.B
        ' Alpha is kept
    End Sub

    ''' <summary>
    ''' Colorize [Example].
    ''' Creates a bitmap image with a two-color checkerboard pattern of square shapes.
    ''' Result is used to create a colorpalette in RPG Maker (MV) for pixelated animations.
    ''' Each value corresponds to its position in the color palette.
    ''' (x,y) Locations = Color Palette Values.
    ''' </summary>
    ''' <param name="width">The width of the checkerboard image in pixels.</param>
    ''' <param name="height">The height of the checkerboard image in pixels.</param>
    ''' <param name="color1">The color of the first set of checkers.</param>
    ''' <param name="color2">The color of the second set of checkers.</param>
    ''' <param name="tileSize">The size of each checker square in pixels.</param>
    ''' <returns>The checkerboard image based on the specified parameters.</returns>
    Public Function CheckerBoard(width As Integer, height As Integer, color1 As Color, color2 As Color, tileSize As Integer) As Bitmap
        Logger.DebugStart($"ImageProcessor.CheckerBoard(width={width},height={height})")
        Dim bitmap As New Bitmap(width, height)
        Dim brush1 As New SolidBrush(color1)
        Dim brush2 As New SolidBrush(color2)

        Using graphics As Graphics = Graphics.FromImage(bitmap)
            ' tileSize must be positive, since a Step of 0 never advances the loop. Edge tiles are
            ' clipped when width or height is not a multiple of tileSize.
            For y As Integer = 0 To height - 1 Step tileSize
                For x As Integer = 0 To width - 1 Step tileSize
                    ' With tileSize 16, the tile at x=32, y=16 gives 2 + 1 = 3, which is odd, so
                    ' it uses color2.
                    Dim currentBrush As Brush = If((x \ tileSize + y \ tileSize) Mod 2 = 0, brush1, brush2)
                    graphics.FillRectangle(currentBrush, x, y, tileSize, tileSize)
                Next
            Next
        End Using
        brush1.Dispose()
        brush2.Dispose()
        Logger.DebugEnd($"ImageProcessor.CheckerBoard(width={width},height={height})")
        Return bitmap
    End Function

    ''' <summary>
    ''' Colorize [Example].
    ''' Creates a bitmap image with a two-color checkerboard pattern of tiles.
    ''' Result is used to create a colorpalette in RPG Maker (MV) for pixelated animations.
    ''' Each value corresponds to its position in the color palette.
    ''' (x,y) Locations = Color Palette Values.
    ''' Can contain rectangles
    ''' </summary>
    ''' <param name="nX">The number of checkers on the X-axis (horizontal direction).</param>
    ''' <param name="ny">The number of checkers on the Y-axis (vertical direction).</param>
    ''' <param name="color1">The color of the first set of checkers.</param>
    ''' <param name="color2">The color of the second set of checkers.</param>
    ''' <param name="tileWidth">The width of each checker in pixels.</param>
    ''' <param name="tileHeight">The height of each checker in pixels.</param>
    ''' <returns>The checkerboard image based on the specified parameters.</returns>
    Public Function CheckerBoard(nX As Integer, ny As Integer,
                                 color1 As Color, color2 As Color,
                                 tileWidth As Integer, tileHeight As Integer) As Bitmap
        Logger.DebugStart($"ImageProcessor.CheckerBoard(nX={nX},ny={ny}, tileWidth={tileWidth}, tileHeight={tileHeight})")
        ' Size is an exact multiple of the tile size (nX=4 with tileWidth=8 gives 32 pixels), so
        ' no tile is clipped.
        Dim width = nX * tileWidth
        Dim height = ny * tileHeight

        Dim bitmap As New Bitmap(width, height)
        Dim brush1 As New SolidBrush(color1)
        Dim brush2 As New SolidBrush(color2)

        Using graphics As Graphics = Graphics.FromImage(bitmap)
            For y As Integer = 0 To height - 1 Step tileHeight
                For x As Integer = 0 To width - 1 Step tileWidth
                    ' Tile (i, j) uses color1 when i + j is even.
                    Dim currentBrush As Brush = If(((x \ tileWidth) + (y \ tileHeight)) Mod 2 = 0, brush1, brush2)
                    graphics.FillRectangle(currentBrush, x, y, tileWidth, tileHeight)
                Next
            Next
        End Using
        brush1.Dispose()
        brush2.Dispose()
        Logger.DebugEnd($"ImageProcessor.CheckerBoard(nX={nX},ny={ny}, tileWidth={tileWidth}, tileHeight={tileHeight})")
        Return bitmap
    End Function

    ''' <summary>
    ''' Rotates an image bitmap and returns the newly rotated bitmap.
    ''' Does not modify the source bitmap
    ''' </summary>
    ''' <param name="bmp">The image to rotate.</param>
    ''' <param name="angle">The rotation angle in degrees (clockwise positive).</param>
    ''' <returns>The rotated image as a new bitmap.</returns>
    Public Function RotateBitmap(ByVal bmp As Bitmap, ByVal angle As Integer) As Bitmap
        Dim width As Integer = bmp.Width
        Dim height As Integer = bmp.Height
        ' Output keeps the source size, so rotated corners outside it are cut off and uncovered
        ' areas stay transparent. Resolution is copied so DrawImage at a point draws at pixel
        ' size. Under Mono a new Bitmap has a resolution of 0, which SetResolution rejects, so
        ' such a resolution is not copied.
        Dim rotatedBitmap As New Bitmap(width, height)
        If bmp.HorizontalResolution > 0 Then rotatedBitmap.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)

        ' Transforms apply to drawn points in reverse order of the calls: shift by minus half the
        ' size, rotate, shift back. The image therefore turns about its centre, and positive
        ' angles turn clockwise because y points down.
        Using g As Graphics = Graphics.FromImage(rotatedBitmap)
            ' Set the rotation point to the center of the image
            g.TranslateTransform(width / 2, height / 2)
            ' Rotate the image
            g.RotateTransform(angle)
            ' Move the rotation point back to the position of the top-left corner of the original bitmap
            g.TranslateTransform(-width / 2, -height / 2)
            ' Set the interpolation mode to the best quality
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            ' Quality settings affect only drawing done after they are set, so they must precede
            ' DrawImage.
            g.SmoothingMode = SmoothingMode.HighQuality
            ' Smoothing mode AntiAlias applies better blending not desired
            g.PixelOffsetMode = PixelOffsetMode.HighQuality
            g.CompositingQuality = CompositingQuality.HighQuality
            ' Draw the original bitmap onto the new bitmap
            g.DrawImage(bmp, New Point(0, 0))
        End Using
        Return rotatedBitmap
    End Function

    ''' <summary>
    ''' Shifts the hue by a given delta.
    ''' </summary>
    ''' <param name="hue">The hue value to adjust.</param>
    ''' <param name="hueDelta">The delta value by which to shift the hue.</param>
    Public Sub AdjustHue(ByRef hue As Double, hueDelta As Double)
        ' Wraps the result into 0..360: 350 + 20 = 370 becomes 10, and -30 becomes 330. Exactly
        ' 360 is kept, which the last range in HsvToRgb accepts.
        hue += hueDelta
        While hue < 0
            hue += 360
        End While
        While hue > 360
            hue -= 360
        End While
    End Sub

    ''' <summary>
    ''' Decreases the saturation according to the delta.
    ''' </summary>
    ''' <param name="saturation">The saturation value to adjust.</param>
    ''' <param name="saturationDelta">The delta value by which to decrease the saturation.</param>
    Public Sub AdjustReducedSaturation(ByRef saturation As Double, saturationDelta As Double)
        ' Only deltas below 1 act; saturation is scaled, e.g. 0.8 with delta 0.5 gives 0.4.
        If saturationDelta < 1 Then
            saturation = Math.Min(saturation * saturationDelta, 1.0)
        End If
    End Sub

    ''' <summary>
    ''' Increases the saturation according to the delta, avoiding too much brightness.
    ''' </summary>
    ''' <param name="red">The red component value to adjust.</param>
    ''' <param name="green">The green component value to adjust.</param>
    ''' <param name="blue">The blue component value to adjust.</param>
    ''' <param name="saturationDelta">The delta value by which to increase the saturation.</param>
    Public Sub AdjustIncreasedSaturation(ByRef red As Double, ByRef green As Double, ByRef blue As Double, saturationDelta As Double)
        If saturationDelta > 1 Then
            ' Only deltas above 1 act. The smallest channel shrinks and the other two grow by the
            ' same fraction: delta 1.2 on (0.2, 0.5, 0.8) gives (0.16, 0.6, 0.96). Channels can
            ' exceed 1 and are clamped by the caller.
            Dim scale As Double = saturationDelta - 1.0

            Dim min = Math.Min(red, Math.Min(green, blue))

            ' Select Case takes the first matching case, so when two channels tie for smallest,
            ' the order red, green, blue decides which one shrinks.
            Select Case min
                Case red
                    red -= red * scale
                    green += green * scale
                    blue += blue * scale
                Case green
                    red += red * scale
                    green -= green * scale
                    blue += blue * scale
                Case blue
                    red += red * scale
                    green += green * scale
                    blue -= blue * scale
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Increases or decreases the lightness according to the delta.
    ''' </summary>
    ''' <param name="red">The red component value to adjust.</param>
    ''' <param name="green">The green component value to adjust.</param>
    ''' <param name="blue">The blue component value to adjust.</param>
    ''' <param name="lightnessDelta">The delta value by which to increase or decrease the lightness.</param>
    Public Sub AdjustLightness(ByRef red As Double, ByRef green As Double, ByRef blue As Double,
                           lightnessDelta As Double)
        ' A positive delta moves each channel toward 1 by that fraction, a negative one toward 0.
        ' For example 0.5 with 0.2 gives 0.6, and with -0.2 gives 0.4. Zero leaves the colour
        ' unchanged.
        If lightnessDelta > 0 Then
            red += lightnessDelta * (1.0 - red)
            green += lightnessDelta * (1.0 - green)
            blue += lightnessDelta * (1.0 - blue)
        ElseIf lightnessDelta < 0 Then
            red += lightnessDelta * red
            green += lightnessDelta * green
            blue += lightnessDelta * blue
        End If
    End Sub

    ''' <summary>
    ''' Adjusts the brightness of the specified color.
    ''' </summary>
    ''' <param name="red">The red component value to adjust.</param>
    ''' <param name="green">The green component value to adjust.</param>
    ''' <param name="blue">The blue component value to adjust.</param>
    ''' <param name="brightnessDelta">The delta value by which to adjust the brightness.</param>
    Public Sub AdjustBrightness(ByRef red As Double, ByRef green As Double, ByRef blue As Double, brightnessDelta As Double)
        ' Channels are in 0..1 here, so a delta of 0.1 adds about 25 to each 0..255 output
        ' channel. Results outside 0..1 are clamped only in AdjustHSLBC.
        red += brightnessDelta
        green += brightnessDelta
        blue += brightnessDelta
    End Sub

    ''' <summary>
    ''' Adjusts the contrast of the specified color.
    ''' </summary>
    ''' <param name="red">The red component value to adjust.</param>
    ''' <param name="green">The green component value to adjust.</param>
    ''' <param name="blue">The blue component value to adjust.</param>
    ''' <param name="contrastDelta">The delta value by which to adjust the contrast.</param>
    Public Sub AdjustContrast(ByRef red As Double, ByRef green As Double, ByRef blue As Double, contrastDelta As Double)
        ' Contrast factor: 0 gives 259*255/(255*259) = 1, no change, and 0.5 gives 99067.5/33532.5
        ' ≈ 2.95. Channels are in 0..1, so they are stretched around 0.5 rather than 128. The
        ' denominator is zero when contrastDelta is 259/255 ≈ 1.016.
        Dim contrast = 259 * (255 * contrastDelta + 255) / (255 * (259 - 255 * contrastDelta))
        red = contrast * (1.0 * red - 0.5) + 0.5
        green = contrast * (1.0 * green - 0.5) + 0.5
        blue = contrast * (1.0 * blue - 0.5) + 0.5
    End Sub

    ''' <summary>
    ''' Adjusts Hue, Saturation, Lightness, Brightness, and Contrast of the specified image.
    ''' </summary>
    ''' <param name="image">The image to adjust.</param>
    ''' <param name="hue">The amount to adjust the hue.</param>
    ''' <param name="saturation">The amount to adjust the saturation.</param>
    ''' <param name="lightness">The amount to adjust the lightness.</param>
    ''' <param name="brightness">The amount to adjust the brightness.</param>
    ''' <param name="contrast">The amount to adjust the contrast.</param>
    ''' <returns>The adjusted image.</returns>
    Public Function AdjustHSLBC(ByVal image As Bitmap, hue As Single, saturation As Single, lightness As Single, brightness As Single, contrast As Single) As Bitmap
        Dim adjustedImage As New Bitmap(image.Width, image.Height, image.PixelFormat)

        Dim rect As New Rectangle(0, 0, image.Width, image.Height)
        Dim bitmapData As BitmapData = image.LockBits(rect, ImageLockMode.ReadOnly, image.PixelFormat)
        Dim adjustedBitmapData As BitmapData = adjustedImage.LockBits(rect, ImageLockMode.WriteOnly, image.PixelFormat)

        Dim bytesPerPixel As Integer = 4
        Dim heightInPixels As Integer = image.Height
        Dim widthInPixels As Integer = image.Width
        ' Length comes from the source stride and is reused for the copy into adjustedImage. Both
        ' bitmaps share size and pixel format, so their strides match.
        Dim length As Integer = Math.Abs(bitmapData.Stride) * image.Height

        Dim bitmapBytes(length - 1) As Byte
        Dim adjustedBitmapBytes(length - 1) As Byte

        Marshal.Copy(bitmapData.Scan0, bitmapBytes, 0, length)
        ' The source is unlocked as soon as its bytes are copied; all further work reads the
        ' array.
        image.UnlockBits(bitmapData)

        ' Steps four bytes per pixel, so the image must be 32 bits per pixel in B, G, R, A order.
        ' Any other layout would mix channels of neighbouring pixels.
        For offset As Integer = 0 To bitmapBytes.Length - 1 Step bytesPerPixel
            ' Get Color of this pixel (scaled between 0-1)
            Dim red As Double = bitmapBytes(offset) / 255
            Dim green As Double = bitmapBytes(offset + 1) / 255
            Dim blue As Double = bitmapBytes(offset + 2) / 255

            ' Convert RGB to HSV
            Dim hsvHue As Double = Nothing
            Dim hsvSaturation As Double = Nothing
            Dim hsvValue As Double = Nothing
            ' The byte at offset 0 is stored in red and the byte at offset 2 in blue. Passing them
            ' as (blue, green, red) therefore hands RgbToHsv the true channels of a B, G, R, A
            ' pixel. After HsvToRgb the variables hold true red, green and blue, which is why blue
            ' is written back to offset 0.
            RgbToHsv(blue, green, red, hsvHue, hsvSaturation, hsvValue)

            ' Adjust Hue and Saturation (decrease)
            AdjustHue(hsvHue, hue)
            ' The same saturation argument serves both directions. Below 1 it reduces saturation
            ' here in HSV, above 1 it increases it after conversion back to RGB, and exactly 1
            ' leaves it unchanged.
            AdjustReducedSaturation(hsvSaturation, saturation)

            ' Convert HSV to RGB
            HsvToRgb(hsvHue, hsvSaturation, hsvValue, red, green, blue)

            ' Adjust Saturation (increase), Lightness, Contrast and Brightness
            AdjustIncreasedSaturation(red, green, blue, saturation)
            AdjustLightness(red, green, blue, lightness)
            AdjustContrast(red, green, blue, contrast)
            AdjustBrightness(red, green, blue, brightness)

            ' Normalize pixel values
            red = Math.Max(0, Math.Min(255, Math.Round(red * 255)))
            green = Math.Max(0, Math.Min(255, Math.Round(green * 255)))
            blue = Math.Max(0, Math.Min(255, Math.Round(blue * 255)))


            adjustedBitmapBytes(offset) = CByte(blue)
            adjustedBitmapBytes(offset + 1) = CByte(green)
            adjustedBitmapBytes(offset + 2) = CByte(red)
            ' Alpha is copied unchanged.
            adjustedBitmapBytes(offset + 3) = bitmapBytes(offset + 3)
        Next

        Marshal.Copy(adjustedBitmapBytes, 0, adjustedBitmapData.Scan0, length)
        adjustedImage.UnlockBits(adjustedBitmapData)

        Return adjustedImage
    End Function

    ''' <summary>
    ''' Converts RGB to HSV.
    ''' </summary>
    ''' <param name="red">The red component value.</param>
    ''' <param name="green">The green component value.</param>
    ''' <param name="blue">The blue component value.</param>
    ''' <param name="hue">The hue value.</param>
    ''' <param name="saturation">The saturation value.</param>
    ''' <param name="value">The HSV Value.</param>
    Private Sub RgbToHsv(red As Double, green As Double, blue As Double, ByRef hue As Double,
                         ByRef saturation As Double, ByRef value As Double)
        Dim max As Double = Math.Max(red, Math.Max(green, blue))
        Dim min As Double = Math.Min(red, Math.Min(green, blue))

        ' Select Case matches the first case equal to max. A grey colour hits the min case first,
        ' giving hue 0 and avoiding a division by zero; ties between two channels go to the
        ' earlier case.
        Select Case max
            Case min
                hue = 0.0
            Case red
                ' Adding 360 before Mod lifts negative results (green below blue) back into
                ' 0..360.
                hue = (60.0 * (green - blue) / (max - min) + 360.0) Mod 360.0
            Case green
                hue = 60.0 * (blue - red) / (max - min) + 120.0
            Case blue
                hue = 60.0 * (red - green) / (max - min) + 240.0
        End Select

        ' max = 0 is black; saturation is set to 0 instead of dividing by zero.
        If max = 0 Then
            saturation = 0.0
        Else
            saturation = 1.0 - (min / max)
        End If

        value = max
    End Sub

    ''' <summary>
    ''' Converts HSV to RGB.
    ''' </summary>
    ''' <param name="hue">The hue value.</param>
    ''' <param name="saturation">The saturation value.</param>
    ''' <param name="value">The HSV value.</param>
    ''' <param name="red">The red component value.</param>
    ''' <param name="green">The green component value.</param>
    ''' <param name="blue">The blue component value.</param>
    Private Sub HsvToRgb(hue As Double, saturation As Double, value As Double, ByRef red As Double,
                         ByRef green As Double, ByRef blue As Double)
        Dim chroma As Double = value * saturation
        ' For hue 90, (90/60) Mod 2 = 1.5, so temp = chroma * 0.5.
        Dim temp As Double = chroma * (1 - Math.Abs((hue / 60.0) Mod 2 - 1))
        Dim match As Double = value - chroma

        ' Hue must lie in 0..360. Outside that range no branch runs, and red, green and blue keep
        ' their incoming values before match is added.
        If hue >= 0 And hue < 60 Then
            red = chroma
            green = temp
            blue = 0.0
        ElseIf hue >= 60 And hue < 120 Then
            red = temp
            green = chroma
            blue = 0.0
        ElseIf hue >= 120 And hue < 180 Then
            red = 0.0
            green = chroma
            blue = temp
        ElseIf hue >= 180 And hue < 240 Then
            red = 0.0
            green = temp
            blue = chroma
        ElseIf hue >= 240 And hue < 300 Then
            red = temp
            green = 0.0
            blue = chroma
        ElseIf hue >= 300 And hue <= 360 Then
            red = chroma
            green = 0.0
            blue = temp
        End If

        ' match lifts all three channels so that the largest equals value.
        red += match
        green += match
        blue += match
    End Sub

End Module
