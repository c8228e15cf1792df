Imports System.Collections.Concurrent
Imports System.Text.RegularExpressions

''' <summary>
''' A resource placed on a character, together with its mask colors, template and tile offsets, tile
''' rotations and cached layer pictures. NeedsRedraw must be set after any change that affects
''' drawing, or AllLayerPictures keeps returning the cached pictures.
''' </summary>
Public Class RMXGEN_CharacterElement : Implements ICloneable

    'OBJECTS with sub-values
    ''' <summary>
    ''' Reference to its parent Character, needed to access parent's propagated values for apply for the templating
    ''' </summary>
    ''' <returns>Parent RMXGEN_Character</returns>
    Property Parent As RMXGEN_Character
    ''' <summary>
    ''' The linked Resource, holding the multiple layers and masks definitions
    ''' </summary>
    ''' <returns>RMXGEN_OrganizedResource of this element</returns>
    Property Resource As RMXGEN_OrganizedResource
    ''' <summary>
    ''' The colors to be applied to the Mask Layers (not used for "Files" mode)
    ''' </summary>
    ''' <returns>dictionary of color as string (keys are mask names)</returns>
    Property MaskColors As Dictionary(Of String, String)

    'VALUES
    ''' <summary>
    ''' Will the element needs to redraw the source pictures (in case an update occured)
    ''' </summary>
    ''' <returns>RedrawState as Boolean: True when redraw is needed</returns>
    Property NeedsRedraw As Boolean
    ''' <summary>
    ''' Key one is the template, key two the layer. It is rebuilt whole by RedrawPictures and is
    ''' read only through AllLayerPictures.
    ''' </summary>
    Private Property TemplateLayerPictures As Dictionary(Of String, Dictionary(Of String, Bitmap))

    ''' <summary>
    ''' The offsets applied to the picture
    ''' </summary>
    ''' <returns>Dictionary(Of String, RMXGEN_XY) : key = Template ID</returns>
    Property Offsets As Dictionary(Of String, RMXGEN_XY)

    ''' <summary>
    ''' Offset of Template Tiles
    ''' </summary>
    ''' <returns>Dictionary(Of String,Dictionary(Of String,RMXGEN_XY)) - KeyA:Template , KeyB: Tile "x,y"</returns>
    Property TileOffsets As Dictionary(Of String, Dictionary(Of String, RMXGEN_XY))

    ''' <summary>
    ''' Rotation of Template Tiles
    ''' </summary>
    ''' <returns>Dictionary(Of String,Dictionary(Of String,Int32)) - KeyA:Template , KeyB: Tile "x,y"</returns>
    Property TileRotation As Dictionary(Of String, Dictionary(Of String, Integer))

    ''' <summary>
    ''' Tile offsets and rotations are created at zero for every template in
    ''' Program.database.Templates, not only those of the resource.
    ''' </summary>
    Public Sub New(parent As RMXGEN_Character, resource As RMXGEN_OrganizedResource)
        Logger.DebugStart($"RMXGEN_CharacterElement({resource.Name}).New()", False)

        Me.Parent = parent
        Me.Resource = resource
        Me.MaskColors = New Dictionary(Of String, String)
        ' Every mask starts as Nothing, which both coloring paths treat as unset. A mask name
        ' listed twice by Resource.Masks(False) makes Add throw ArgumentException.
        For Each maskName As String In resource.Masks(False)
            MaskColors.Add(maskName, Nothing) '<--- Nothing means default
        Next
        Me.TemplateLayerPictures = New Dictionary(Of String, Dictionary(Of String, Bitmap)) 'entirely empty, when something ask for a layer pictures, redraw occurs
        Me.NeedsRedraw = True 'Layer pictures are not yet defined

        'Prepare the offset values
        Me.Offsets = New Dictionary(Of String, RMXGEN_XY)
        Me.TileOffsets = New Dictionary(Of String, Dictionary(Of String, RMXGEN_XY))
        Me.TileRotation = New Dictionary(Of String, Dictionary(Of String, Integer))
        For Each templateKey In Program.database.Templates
            ' One offset per Template (always starts at 0,0)
            Offsets.Add(templateKey.Key, New RMXGEN_XY)

            'The tile administration
            TileOffsets.Add(templateKey.Key, New Dictionary(Of String, RMXGEN_XY))
            TileRotation.Add(templateKey.Key, New Dictionary(Of String, Integer))
            ' Tile keys are 1-based "x,y" with no spaces. For example, a 3x4 grid gives "1,1"
            ' through "3,4", 12 entries. ChangeTileOffset, ChangeTileRotation and
            ' AlterLayerPictureTiles build the same format to look them up.
            For y As Integer = 1 To templateKey.Value.Tiles.Y
                For x As Integer = 1 To templateKey.Value.Tiles.X
                    Dim key As String = $"{x},{y}"
                    TileOffsets(templateKey.Key).Add(key, New RMXGEN_XY(0, 0))
                    TileRotation(templateKey.Key).Add(key, 0)
                Next
            Next

        Next

        Logger.DebugEnd($"RMXGEN_CharacterElement({resource.Name}).New()", False)
    End Sub

    ''' <summary>
    ''' Copies colors, offsets and tile settings under a new Parent. Pictures are not copied and are
    ''' redrawn on the first request.
    ''' </summary>
    Public Sub New(parent As RMXGEN_Character, otherElement As RMXGEN_CharacterElement)
        Logger.DebugStart($"RMXGEN_CharacterElement(otherelement={otherElement.Resource.Name}).New()", False)

        Me.Parent = parent
        Me.Resource = otherElement.Resource
        Me.MaskColors = New Dictionary(Of String, String)
        Me.TemplateLayerPictures = New Dictionary(Of String, Dictionary(Of String, Bitmap)) 'entirely empty, when something ask for a layer pictures, redraw occurs
        Me.NeedsRedraw = True 'Layer pictures are not yet defined
        Me.Offsets = New Dictionary(Of String, RMXGEN_XY)
        Me.TileOffsets = New Dictionary(Of String, Dictionary(Of String, RMXGEN_XY))
        Me.TileRotation = New Dictionary(Of String, Dictionary(Of String, Integer))

        'Copying mask colors
        For Each mask In otherElement.MaskColors
            MaskColors.Add(mask.Key, mask.Value)
        Next

        'Copying Offsets
        For Each offset In otherElement.Offsets
            Offsets.Add(offset.Key, CType(offset.Value.Clone, RMXGEN_XY))
        Next

        For Each templateTiles In otherElement.TileOffsets
            ' The dictionaries start empty, so this element gets exactly the templates and tiles
            ' of otherElement, not those of Program.database.Templates.
            If Not TileOffsets.ContainsKey(templateTiles.Key) Then
                'template does not exist, create it
                TileOffsets.Add(templateTiles.Key, New Dictionary(Of String, RMXGEN_XY))
            End If
            'Transfert 
            For Each tileXY In templateTiles.Value
                ' Each tile offset is a new RMXGEN_XY, so moving a tile on one element leaves the
                ' other untouched.
                TileOffsets(templateTiles.Key)(tileXY.Key) = New RMXGEN_XY(tileXY.Value.X, tileXY.Value.Y)
            Next
        Next

        For Each tileRotationTemplate In otherElement.TileRotation
            If Not TileRotation.ContainsKey(tileRotationTemplate.Key) Then
                'template does not exist, create it
                TileRotation.Add(tileRotationTemplate.Key, New Dictionary(Of String, Integer))
            End If
            'Transfert 
            For Each tileAngle In tileRotationTemplate.Value
                TileRotation(tileRotationTemplate.Key)(tileAngle.Key) = tileAngle.Value
            Next
        Next

        Logger.DebugEnd($"RMXGEN_CharacterElement(otherelement={otherElement.Resource.Name}).New()", False)
    End Sub

    Public Overrides Function ToString() As String
        Dim text As New System.Text.StringBuilder()

        text.AppendLine($"Resource: {Resource.Name}")
        text.AppendLine("MaskColors:")
        For Each mask In MaskColors
            ' An unset (Nothing) color prints as empty after the colon.
            text.AppendLine($"- {mask.Key} : {mask.Value}")
        Next
        text.AppendLine("Offsets:")
        For Each offset In Offsets
            text.AppendLine($"- {offset.Key} : {offset.Value}")
        Next

        Return text.ToString()
    End Function

    ''' <summary>
    ''' The clone is built with a Nothing Parent. ColorPicturesWithFile and ColorPicturesWithMask
    ''' read Parent.PropagatedMaskColors, so a Parent must be assigned before the clone's pictures
    ''' are requested.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).Clone()", False)

        'Do not copy RMXGEN_CharacterElement.Parent
        Dim newElementClone As New RMXGEN_CharacterElement(Nothing, Resource) With {
            .MaskColors = New Dictionary(Of String, String),
            .TemplateLayerPictures = New Dictionary(Of String, Dictionary(Of String, Bitmap)),
            .NeedsRedraw = True,
            .Offsets = New Dictionary(Of String, RMXGEN_XY)
        }

        'Copying mask colors
        For Each mask In MaskColors
            newElementClone.MaskColors.Add(mask.Key, mask.Value)
        Next

        ' The clone's inner dictionaries hold the same Bitmap instances as this element. Dispose
        ' on either element disposes them for both. NeedsRedraw is True on the clone, so its first
        ' AllLayerPictures call replaces these entries.
        For Each templatePictures In Me.TemplateLayerPictures
            'All templates
            newElementClone.TemplateLayerPictures.Add(templatePictures.Key, New Dictionary(Of String, Bitmap))
            For Each layerPicture As KeyValuePair(Of String, Bitmap) In templatePictures.Value
                newElementClone.TemplateLayerPictures(templatePictures.Key).Add(layerPicture.Key, layerPicture.Value)
            Next
        Next

        'Copying Offsets
        For Each offset In Offsets
            'Duplicate the offsets into a new clone
            newElementClone.Offsets.Add(offset.Key, CType(offset.Value.Clone, RMXGEN_XY))
        Next

        For Each templateTiles In Me.TileOffsets
            'All templates
            If Not newElementClone.TileOffsets.ContainsKey(templateTiles.Key) Then Continue For
            For Each tileXY In templateTiles.Value
                ' The clone's tile dictionaries come from the constructor, which fills them from
                ' Program.database.Templates, so a template removed since is left out above. Inner
                ' tile keys missing from the clone are added by the indexer.
                newElementClone.TileOffsets(templateTiles.Key)(tileXY.Key) = New RMXGEN_XY(tileXY.Value.X, tileXY.Value.Y)
            Next
        Next

        For Each templateRotation In Me.TileRotation
            'All templates
            If Not newElementClone.TileRotation.ContainsKey(templateRotation.Key) Then Continue For
            For Each tileAngle In templateRotation.Value
                newElementClone.TileRotation(templateRotation.Key)(tileAngle.Key) = tileAngle.Value
            Next
        Next

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).Clone()", False)
        Return newElementClone
    End Function

    Public Sub Dispose()
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).Dispose()", False)
        ' The name is kept because Resource is set to Nothing below but is still wanted for the
        ' closing log line. After Dispose, any member that logs Resource.Name throws.
        Dim theName = Resource.Name

        'release references
        Parent = Nothing
        Resource = Nothing

        MaskColors = New Dictionary(Of String, String)

        'Release bitmaps
        For Each templatePixtures In TemplateLayerPictures
            For Each layerPicture As KeyValuePair(Of String, Bitmap) In templatePixtures.Value
                ' Dictionaries returned earlier by AllLayerPictures hold these same bitmaps and
                ' are unusable after this point.
                layerPicture.Value.Dispose()
            Next
            templatePixtures.Value.Clear()
        Next
        TemplateLayerPictures.Clear()
        NeedsRedraw = True

        Offsets = New Dictionary(Of String, RMXGEN_XY)
        Logger.DebugEnd($"RMXGEN_CharacterElement({theName}).Dispose()", False)
    End Sub

    ''' <summary>
    ''' Checks whether the element has any tile that has been rotated or moved, in this case we cannot draw in one pass (resource mapping with tiles)
    ''' </summary>
    ''' <returns></returns>
    Public Function HasAnyTileChange(templateKey As String) As Boolean
        ' templateKey must exist in both TileOffsets and TileRotation, or the lookup throws
        ' KeyNotFoundException. A single changed tile sends the whole layer through
        ' AlterLayerPictureTiles.
        Logger.DebugStart($"RMXGEN_Character.HasAnyTileChange(templateKey={templateKey})", False)
        'Dictionary(Of String, Dictionary(Of String, RMXGEN_XY))
        For Each tileOffset In TileOffsets(templateKey).Values
            If (tileOffset.X <> 0) Or (tileOffset.Y <> 0) Then
                Logger.DebugEnd($"RMXGEN_Character.HasAnyTileChange(templateKey={templateKey}) -> True", False)
                Return True
            End If
        Next
        'Dictionary(Of String, Dictionary(Of String, Int32))
        For Each rotation As Integer In TileRotation(templateKey).Values()
            If rotation <> 0 Then
                Logger.DebugEnd($"RMXGEN_Character.HasAnyTileChange(templateKey={templateKey}) -> True", False)
                Return True
            End If
        Next

        Logger.DebugEnd($"RMXGEN_Character.HasAnyTileChange(templateKey={templateKey}) -> False", False)
        Return False
    End Function

    ''' <summary>
    ''' Offset change on a given template
    ''' </summary>
    ''' <param name="templateKey">Template id</param>
    ''' <param name="move"></param>
    Public Sub ChangeOffset(templateKey As String, move As RMXGEN_XY)
        ' Moves add to the current offset rather than setting it. An unknown template is ignored
        ' and does not flag a redraw.
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).ChangeOffset(templateKey={templateKey}, move={move.X};{move.Y})", False)

        'Offset Master
        If Offsets.ContainsKey(templateKey) Then
            'Dictionary(Of String, RMXGEN_XY)
            Offsets(templateKey).X += move.X
            Offsets(templateKey).Y += move.Y
            NeedsRedraw = True
        End If

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).ChangeOffset(templateKey={templateKey}, move={move.X};{move.Y})", False)
    End Sub

    ''' <summary>
    ''' Offset (change) for a given Tile of a given template 
    ''' </summary>
    ''' <param name="templateKey">template id</param>
    ''' <param name="tile">Tile Coord (x,y)</param>
    ''' <param name="move"></param>
    Public Sub ChangeTileOffset(templateKey As String, tile As RMXGEN_XY, move As RMXGEN_XY)
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).ChangeOffset(templateKey={templateKey}, tile={tile.X};{tile.Y}, move={move.X};{move.Y})", False)

        'Dictionary(Of String, Dictionary(Of String, RMXGEN_XY))
        If TileOffsets.ContainsKey(templateKey) Then
            Dim tileKey As String = $"{tile.X},{tile.Y}"
            If TileOffsets(templateKey).ContainsKey(tileKey) Then
                TileOffsets(templateKey)(tileKey).X += move.X
                TileOffsets(templateKey)(tileKey).Y += move.Y
            End If
            ' The redraw flag is set whenever the template exists, even when the tile key does
            ' not.
            NeedsRedraw = True
        End If

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).ChangeOffset(templateKey={templateKey}, tile={tile.X};{tile.Y}, move={move.X};{move.Y})", False)
    End Sub

    ''' <summary>
    ''' Handles the change of a given Tile (offset on the x,y), within its rectangle.
    ''' </summary>
    ''' <param name="templateKey">template for this tile</param>
    ''' <param name="tile">Tile coord coord</param>
    ''' <param name="move">angle change (-=trigonometric right, +=tigonometric left </param>
    Public Sub ChangeTileRotation(templateKey As String, tile As RMXGEN_XY, move As Integer)
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).ChangeOffset(templateKey={templateKey}, tile={tile.X};{tile.Y}, move={move})", False)

        'Dictionary(Of String, Dictionary(Of String, Int32))
        If TileRotation.ContainsKey(templateKey) Then
            Dim tileKey As String = $"{tile.X},{tile.Y}"
            If TileRotation(templateKey).ContainsKey(tileKey) Then
                Dim newAngle = TileRotation(templateKey)(tileKey) + move
                ' Keeps the stored angle within -180..180, with both ends possible. For example,
                ' 170 + 30 = 200 becomes -160, and -170 - 20 = -190 becomes 170. Exactly 180 or
                ' -180 is left as is.
                Do While newAngle > 180
                    newAngle -= 360
                Loop
                Do While newAngle < -180
                    newAngle += 360
                Loop
                TileRotation(templateKey)(tileKey) = newAngle
                NeedsRedraw = True
            End If
        End If

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).ChangeOffset(templateKey={templateKey}, tile={tile.X};{tile.Y}, move={move})", False)
    End Sub


    ''' <summary>
    ''' Checks wheter or not a masks triggers a redraw of the mask
    ''' </summary>
    ''' <param name="maskColor">mask identifier (the inner id, not the propagated id</param>
    Public Sub SetRedrawStateAfterPropagated(maskColor As String)
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).SetRedrawStateAfterPropagated(maskColor={maskColor})", False)
        ' A mask this resource does not list leaves NeedsRedraw unchanged, so unrelated propagated
        ' colors do not force a rebuild.
        If Resource.Masks(True).Contains(maskColor) Then
            NeedsRedraw = True
        End If
        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).SetRedrawStateAfterPropagated(maskColor={maskColor})", False)
    End Sub

    ''' <summary>
    ''' Provides all layers image for a given element, relying on following conditions:
    ''' If root template: root will be the highest of other resources
    ''' If other template of resource: root will be the template layer image
    ''' </summary>
    ''' <param name="templateKey">template identifier</param>
    ''' <returns>a list of layers pictures Dictionary(Of String, Bitmap) with Key = LayerKey</returns>
    Public Function AllLayerPictures(templateKey As String) As Dictionary(Of String, Bitmap)
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).AllLayerPictures(templateKey={templateKey})", False)

        If NeedsRedraw Then
            'If it needs a redraw, redraw.
            RedrawPictures()
            ' The flag is cleared only after RedrawPictures returns. If drawing throws,
            ' NeedsRedraw stays True and the next request retries. A redraw rebuilds every
            ' template, not only the requested one.
            NeedsRedraw = False
        End If

        'get the template:
        Dim retour As Dictionary(Of String, Bitmap) = Nothing
        ' This returns the live inner dictionary, not a copy. A later redraw swaps in new
        ' dictionaries, so a caller holding this one keeps the older bitmaps.
        If TemplateLayerPictures.TryGetValue(templateKey, retour) Then
            Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).AllLayerPictures(templateKey={templateKey})", False)
            Return retour
        End If

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).AllLayerPictures(templateKey={templateKey})", False)
        ' An unknown template gives a new empty dictionary, never Nothing, so callers can loop
        ' over it without a check.
        Return New Dictionary(Of String, Bitmap)
    End Function


    ''' <summary>
    ''' Redraw the pictures
    ''' </summary>
    Private Sub RedrawPictures()
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).RedrawPictures()", False)

        'Template Layer Pictures starts in an empty state
        TemplateLayerPictures = New Dictionary(Of String, Dictionary(Of String, System.Drawing.Bitmap))(Resource.Templates.Count, StringComparer.Ordinal)

        'Full-Redraw on every Template
        For Each templateKey In Resource.Templates.Keys
            TemplateLayerPictures.Item(templateKey) = New Dictionary(Of String, System.Drawing.Bitmap)(StringComparer.Ordinal)
            RedrawTemplatePictures(templateKey)
        Next

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).RedrawPictures()", False)
    End Sub

    ''' <summary>
    ''' Changes the Template Layer Pictures, as needed
    ''' </summary>
    ''' <param name="templateKey">The template to redraw (template must lead to this resource, either as root or deeper)</param>
    Private Sub RedrawTemplatePictures(templateKey As String)
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).RedrawTemplatePictures(templateKey={templateKey})", False)

        'Retrieve information
        Dim resourceTemplate = Resource.Templates(templateKey)

        For Each layerKey In resourceTemplate.Layers.Keys
            RedrawTemplateLayerPictures(templateKey, layerKey)
        Next

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).RedrawTemplatePictures(templateKey={templateKey})", False)
    End Sub


    ''' <summary>
    ''' Changes the Template LAYER Pictures, as needed
    ''' </summary>
    ''' <param name="templateKey">The template to redraw (template must lead to this resource, either as root or deeper)</param>
    ''' <param name="layerKey">The layer to redraw (grabbed at the template granlaurity) </param>
    ''' <remarks>TemplateLayerPictures is Dictionary(Of String, Dictionary(Of String, Bitmap))) -- Key0 = template; Key1 = layer name</remarks>
    Private Sub RedrawTemplateLayerPictures(templateKey As String, layerKey As String)

        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).RedrawTemplateLayerPictures(templateKey={templateKey},layerKey={layerKey})", False)

        'Retrieve information
        Dim resourceTemplate = Resource.Templates(templateKey)
        Dim layer = resourceTemplate.Layers(layerKey)

        ''NOTES :First SUB GROUP is JUST creating a bitmap at given template size (without offset).
        ''NOTES :Then push the bitmap picture at XY offset(maybe 0-0).
        Dim completeLayerPicture As Bitmap = New Bitmap(resourceTemplate.Dimension.Width, resourceTemplate.Dimension.Height)

        'Loop through every file to cast on the complete bitmap (no colors applied
        Dim offsetX As Integer = Me.Offsets.Item(templateKey).X
        Dim offsetY As Integer = Me.Offsets.Item(templateKey).Y

        '1)Set the default image, as full transparent
        Using g As Graphics = Graphics.FromImage(completeLayerPicture)
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            '2) Redraw every Image with colors applied
            For Each file In layer.FileData
                Dim singleFileLayerBMP As Bitmap = LayerPicture(templateKey:=templateKey, file:=file)
                ' CInt rounds halves to even, so an odd size difference can land either way. For
                ' example, (100 - 95) / 2 = 2.5 gives 2, and (100 - 93) / 2 = 3.5 gives 4. With a
                ' 144x144 template, a 96x96 file and offset (2,-3), the file is drawn at 26,21.
                Dim offsetStartX As Integer = CInt((resourceTemplate.Dimension.Width - singleFileLayerBMP.Width) / 2)
                Dim offsetStartY As Integer = CInt((resourceTemplate.Dimension.Height - singleFileLayerBMP.Height) / 2)
                g.DrawImageUnscaled(singleFileLayerBMP, offsetX + offsetStartX, offsetY + offsetStartY)
                singleFileLayerBMP.Dispose()
            Next
        End Using

        '3) Redraw final image with the DEFAULT Image of Template (in case of Multiple Layered template), else, create first time
        With TemplateLayerPictures.Item(templateKey)
            ' When the layer already has a picture, the new one is drawn over it rather than
            ' replacing it. The old content stays visible wherever the new picture is transparent.
            If Not .ContainsKey(layerKey) Then
                'first creation
                .Item(layerKey) = completeLayerPicture
            Else
                Using g As Graphics = Graphics.FromImage(.Item(layerKey))
                    g.DrawImageUnscaled(completeLayerPicture, 0, 0)
                End Using
            End If
        End With

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).RedrawTemplateLayerPictures(templateKey={templateKey},layerKey={layerKey})", False)
    End Sub

    ''' <summary>
    ''' Provides the Bitmap of a given Layer, including all colored mask/layer
    ''' </summary>
    ''' <param name="templateKey">template to consider</param>
    ''' <returns>The bitmap of the given layer</returns>
    Private Function LayerPicture(templateKey As String, file As KeyValuePair(Of String, RMXGEN_OrganizedResourceFileData)) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).LayerPicture(templateKey={templateKey},file={file.Key})", False)

        Dim regularBmp As Bitmap
        Select Case file.Value.Coloring
            Case RMXGEN_Template.COLOR_MODE.Files : regularBmp = LayerPictureFromFiles(templateKey, file)
            Case RMXGEN_Template.COLOR_MODE.Mask : regularBmp = LayerPictureFromMask(templateKey, file)
            ' Only Files and Mask modes can be drawn. Any other mode stops the whole redraw, and
            ' NeedsRedraw stays True.
            Case Else : Throw New Exception("Unsupported color mode")
        End Select

        'If the bitmap has changes on offset tiles/tile rotation, need a different process to draw the parts
        If HasAnyTileChange(templateKey) Then
            Dim graphedImage As Bitmap = AlterLayerPictureTiles(templateKey, regularBmp)
            regularBmp.Dispose()
            Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).LayerPicture(templateKey={templateKey},file={file.Key})", False)
            Return graphedImage
        End If

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).LayerPicture(templateKey={templateKey},file={file.Key})", False)
        Return regularBmp
    End Function

    Private Function AlterLayerPictureTiles(templateKey As String, regularBmp As Bitmap) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).AlterLayerPictureTiles(templateKey={templateKey})", False)

        'Compute the tile size
        'RMXGEN_XY
        Dim tilesize As RMXGEN_XY = Program.database.Templates(templateKey).Tiles
        'Bitmap
        Dim finalMap As New Bitmap(regularBmp.Width, regularBmp.Height)
        'RMXGEN_XY
        Dim tileDetail As RMXGEN_XY = New RMXGEN_XY
        ' Tiles holds tile counts, not pixels, so the pixel size of a tile is the bitmap size
        ' divided by the count, rounded down. For example, 144 px over 3 tiles gives 48. At 145 px
        ' it is still 48, and the last column is in no tile rect, so it stays transparent in
        ' finalMap.
        tileDetail.X = CInt(Int(finalMap.Width / tilesize.X))
        tileDetail.Y = CInt(Int(finalMap.Height / tilesize.Y))

        Dim g As Graphics = Graphics.FromImage(finalMap)

        For y As Integer = 1 To tilesize.Y
            For x As Integer = 1 To tilesize.X
                Dim keyTxTy As String = $"{x},{y}"

                'pull the rect at the regular bitmap (dividing each tiles)
                Dim iX = (x - 1) * tileDetail.X
                Dim iY = (y - 1) * tileDetail.Y
                Dim rect As Rectangle = New Rectangle(iX, iY, tileDetail.X, tileDetail.Y)

                'Checks what we need to do.
                Dim hasOffsetChange As Boolean = False
                Dim hasAngleChange As Boolean = False
                'Dictionary(Of String, Dictionary(Of String, RMXGEN_XY))
                If TileOffsets(templateKey).ContainsKey(keyTxTy) Then
                    If (TileOffsets(templateKey)(keyTxTy).X <> 0) Or
                            (TileOffsets(templateKey)(keyTxTy).Y <> 0) Then
                        hasOffsetChange = True
                    End If
                End If
                'Dictionary(Of String, Dictionary(Of String, Int32))
                If TileRotation(templateKey).ContainsKey(keyTxTy) Then
                    If TileRotation(templateKey)(keyTxTy) <> 0 Then
                        hasAngleChange = True
                    End If
                End If

                'Does actions
                If hasOffsetChange And hasAngleChange Then
                    Dim tileBmp As Bitmap = AltereredTileOffsetRotation(
                            baseBmp:=regularBmp, tileRect:=rect,
                            offset:=TileOffsets(templateKey)(keyTxTy),
                            angle:=TileRotation(templateKey)(keyTxTy))
                    ' Each altered tile is drawn back at its own grid position, so neighbouring
                    ' tiles are not shifted.
                    g.DrawImage(tileBmp, New Point(x:=rect.X, y:=rect.Y))
                    tileBmp.Dispose()
                ElseIf hasOffsetChange Then
                    Dim tileBmp As Bitmap = AltereredTileOffset(
                            baseBmp:=regularBmp, tileRect:=rect,
                            offset:=TileOffsets(templateKey)(keyTxTy))
                    g.DrawImage(tileBmp, New Point(x:=rect.X, y:=rect.Y))
                    tileBmp.Dispose()
                ElseIf hasAngleChange Then
                    Dim tileBmp As Bitmap = AltereredTileRotation(
                            baseBmp:=regularBmp, tileRect:=rect,
                            angle:=TileRotation(templateKey)(keyTxTy))
                    g.DrawImage(tileBmp, New Point(x:=rect.X, y:=rect.Y))
                    tileBmp.Dispose()
                Else
                    'Draw on the finalMap directly that part (unchanged)
                    g.DrawImage(regularBmp, rect, rect, GraphicsUnit.Pixel)
                End If

            Next
        Next

        g.Dispose()

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).AlterLayerPictureTiles(templateKey={templateKey})", False)
        Return finalMap
    End Function

    Private Function AltereredTileOffset(baseBmp As Bitmap, tileRect As Rectangle, offset As RMXGEN_XY) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).AltereredTileOffset(tileRect={tileRect.X},{tileRect.Y},{tileRect.Width},{tileRect.Height}, offset={offset.X},{offset.Y})", False)
        'Create a new bitmap
        Dim bmp As New Bitmap(tileRect.Width, tileRect.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            ' The tile content is shifted inside a tile-sized bitmap. For example, a 48x48 tile
            ' with offset (5,0) loses its rightmost 5 columns and gets 5 transparent columns on
            ' the left.
            g.DrawImage(baseBmp,
                        New Rectangle(offset.X, offset.Y, tileRect.Width, tileRect.Height),
                        tileRect, GraphicsUnit.Pixel)
        End Using
        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).AltereredTileOffset(tileRect={tileRect.X},{tileRect.Y},{tileRect.Width},{tileRect.Height},0offset={offset.X},{offset.Y})", False)
        Return bmp
    End Function

    Private Function AltereredTileRotation(baseBmp As Bitmap, tileRect As Rectangle, angle As Integer) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).AltereredTileRotation(tileRect={tileRect.X},{tileRect.Y},{tileRect.Width},{tileRect.Height}, angle={angle})", False)
        'Create a new bitmap
        Dim bmp As New Bitmap(tileRect.Width, tileRect.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.DrawImage(baseBmp,
                        New Rectangle(0, 0, tileRect.Width, tileRect.Height),
                        tileRect, GraphicsUnit.Pixel)
        End Using
        Dim altBmp As Bitmap = ImageProcessor.RotateBitmap(bmp, angle)
        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).AltereredTileRotation(tileRect={tileRect.X},{tileRect.Y},{tileRect.Width},{tileRect.Height}, angle={angle})", False)
        Return altBmp
    End Function

    Private Function AltereredTileOffsetRotation(baseBmp As Bitmap, tileRect As Rectangle, offset As RMXGEN_XY, angle As Integer) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).AltereredTileOffsetRotation(tileRect={tileRect.X},{tileRect.Y},{tileRect.Width},{tileRect.Height}, offset={offset.X},{offset.Y}, angle={angle})", False)
        'Create a new bitmap
        Dim bmp As New Bitmap(tileRect.Width, tileRect.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.DrawImage(baseBmp,
                        New Rectangle(0, 0, tileRect.Width, tileRect.Height),
                        tileRect, GraphicsUnit.Pixel)
        End Using
        ' Rotation happens first and the offset after, so the shift is along the output axes, not
        ' the rotated ones. altBmp2 is tile-sized, so anything moved past its edges is cut off.
        Dim altBmp1 As Bitmap = ImageProcessor.RotateBitmap(bmp, angle)
        Dim altBmp2 As New Bitmap(tileRect.Width, tileRect.Height)
        Using g As Graphics = Graphics.FromImage(altBmp2)
            g.DrawImage(altBmp1, New Point(x:=offset.X, y:=offset.Y))
        End Using
        altBmp1.Dispose()
        bmp.Dispose()

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).AltereredTileOffsetRotation(tileRect={tileRect.X},{tileRect.Y},{tileRect.Width},{tileRect.Height}, offset={offset.X},{offset.Y}, angle={angle})", False)
        Return altBmp2
    End Function


    Private Function LayerPictureFromFiles(templateKey As String, file As KeyValuePair(Of String, RMXGEN_OrganizedResourceFileData)) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).LayerPictureFromFiles(templateKey={templateKey},file={file.Key})", False)

        Dim template = Resource.Templates(templateKey)
        'In this mode, we need to compose from 0 to many image to create a unique layer in final image.

        'Each images must be composed from the first to last.
        Dim lstFileSortedList As List(Of Integer) = file.Value.FileModeFiles.Keys.ToList()
        lstFileSortedList.Sort()
        ' Keys are sorted ascending, and a reversed copy is used for loading. Files are painted
        ' from the lowest key up, so the highest key is drawn last and ends on top. For example,
        ' keys {0, 2, 5} are painted in the order 0, 2, 5.
        Dim lstFileReversedSortedList As List(Of Integer) = lstFileSortedList.AsEnumerable.Reverse.ToList

        ''Load the image first, so that we know the size of the biggest image
        Dim images As New Dictionary(Of Integer, Bitmap)
        ' The canvas is the largest width by the largest height among the files, and each file is
        ' centered on it. With no files the canvas would be 0x0, which the Bitmap constructor
        ' rejects with an ArgumentException.
        Dim biggerWidth As Integer = 0
        Dim biggerHeight As Integer = 0
        For Each fileOrder In lstFileReversedSortedList
            'load Picture
            'RMXGEN_OrganizedResourceFile
            Dim dataFile = file.Value.FileModeFiles(fileOrder)
            images(fileOrder) = ImageProcessor.LoadImage(dataFile.FilePath)
            If images(fileOrder).Width > biggerWidth Then
                biggerWidth = images(fileOrder).Width
            End If
            If images(fileOrder).Height > biggerHeight Then
                biggerHeight = images(fileOrder).Height
            End If
        Next

        ''Compose pictures
        ''NOT TO FORGET : the default image is the lowest element, then all increasing order is applied upon (the highest layer is at the end on top)
        Dim retourBMP As New Bitmap(biggerWidth, biggerHeight)
        Using g As Graphics = Graphics.FromImage(retourBMP)
            For Each sqnc In lstFileSortedList
                Dim dataFile As RMXGEN_OrganizedResourceFile = file.Value.FileModeFiles(sqnc)
                Dim bmpLoaded As Bitmap = ColorPicturesWithFile(images(sqnc), dataFile)

                Dim starX As Integer = 0
                Dim starY As Integer = 0

                If bmpLoaded.Width < biggerWidth Then
                    ' Int rounds down, unlike the CInt centering of layers. For example, 64 vs 51
                    ' gives floor(6.5) = 6.
                    starX = CInt(Int(0.5 * (biggerWidth - bmpLoaded.Width)))
                End If
                If bmpLoaded.Height < biggerHeight Then
                    starY = CInt(Int(0.5 * (biggerHeight - bmpLoaded.Height)))
                End If

                g.DrawImage(bmpLoaded, New Point(starX, starY))
                bmpLoaded.Dispose()
                images(sqnc).Dispose()
            Next
        End Using

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).LayerPictureFromFiles(templateKey={templateKey},file={file.Key})", False)
        Return retourBMP
    End Function

    Private Function ColorPicturesWithFile(originalBitmap As Bitmap, file As RMXGEN_OrganizedResourceFile) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).ColorPicturesWithFile(file={file.FilePath})", False)
        Dim converter As New Dictionary(Of String, RMXGEN_Gradient) 'ColorToRetreive, ColorApplied

        'if the propagated colors have a priority on inner colors. Let's see if we need to reset
        Dim propagatedMasks As Dictionary(Of String, String) = Parent.PropagatedMaskColors

        'RMXGEN_OrganizedResourceFile
        '' 1st for setting any masks for the file
        '1a) masks for single file
        '1b)color for a single mask.

        If Not String.IsNullOrEmpty(file.FileInfo.MaskID) Then
            Dim maskID As String = file.FileInfo.MaskID
            ' A non-empty propagated color always wins over MaskColors. If it names a gradient
            ' that is not in Program.database.Gradients, the ElseIf is not tried, so the mask gets
            ' no color at all rather than the inner one.
            If propagatedMasks.ContainsKey(maskID) AndAlso Not String.IsNullOrEmpty(propagatedMasks(maskID)) Then
                'Color based on propagated parent is priority
                If Program.database.Gradients.ContainsKey(propagatedMasks(maskID)) Then
                    Logger.Debug($"Color to change : {maskID} -> {propagatedMasks(maskID)}")
                    converter.Add(maskID, Program.database.Gradients(propagatedMasks(maskID)))
                End If
            ElseIf MaskColors.ContainsKey(maskID) AndAlso Not String.IsNullOrEmpty(MaskColors(maskID)) Then
                'Color based inner color
                If Program.database.Gradients.ContainsKey(MaskColors(maskID)) Then
                    Logger.Debug($"Color to change : {maskID} -> {MaskColors(maskID)}")
                    converter.Add(maskID, Program.database.Gradients(MaskColors(maskID)))
                End If
            End If
        End If

        ' The converter holds at most one entry here, the file's MaskID. It is empty when no color
        ' applies.
        Dim retour As Bitmap = ImageProcessor.ColorBitmapWithFile(originalBitmap, converter)

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).ColorPicturesWithFile(file={file.FilePath})", False)
        Return retour
    End Function

    Private Function LayerPictureFromMask(templateKey As String, file As KeyValuePair(Of String, RMXGEN_OrganizedResourceFileData)) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).LayerPictureFromMask(templateKey={templateKey},file={file.Key})", False)

        ' In this mode, we need to separate the regular and mask bitmaps
        ' and apply color on mask depending on which color was set.
        Dim template As RMXGEN_OrganizedResourceTemplate = Resource.Templates(templateKey)
        Dim regularBmp As Bitmap = ImageProcessor.LoadImage(file.Value.MaskModeRegularFile.FilePath)

        ' Without a mask file, the regular picture is returned with no coloring, whatever
        ' MaskColors holds.
        If file.Value.MaskModeMaskFile IsNot Nothing Then
            Dim maskBmp As Bitmap = ImageProcessor.LoadImage(file.Value.MaskModeMaskFile.FilePath)
            Dim coloredBmp As Bitmap = ColorPicturesWithMask(regularBmp, maskBmp, file.Value)
            If coloredBmp IsNot regularBmp Then regularBmp.Dispose()
            If coloredBmp IsNot maskBmp Then maskBmp.Dispose()

            Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).LayerPictureFromMask(templateKey={templateKey},file={file.Key})", False)
            Return coloredBmp
        End If

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).LayerPictureFromMask(templateKey={templateKey},file={file.Key})", False)
        Return regularBmp
    End Function

    Private Function ColorPicturesWithMask(originalBitmap As Bitmap, maskBitmap As Bitmap, file As RMXGEN_OrganizedResourceFileData) As Bitmap
        Logger.DebugStart($"RMXGEN_CharacterElement({Resource.Name}).ColorPicturesWithMask()", False)
        Dim converter As New Dictionary(Of String, RMXGEN_Gradient) 'ColorToRetreive, ColorApplied

        'if the propagated colors have a priority on inner colors. Let's see if we need to reset
        Dim propagatedColors As Dictionary(Of String, String) = Parent.PropagatedMaskColors
        ' Each mask is resolved on its own, so one mask can follow the parent while another uses
        ' this element's color.
        For Each maskedColor In file.Masks()
            ' Unlike the Files path, only Nothing counts as unset here. Any other propagated
            ' value, even an empty one, takes priority over MaskColors for that mask.
            If propagatedColors.ContainsKey(maskedColor) AndAlso Not propagatedColors(maskedColor) Is Nothing Then
                If Program.database.Gradients.ContainsKey(propagatedColors(maskedColor)) Then
                    converter.Add(maskedColor, Program.database.Gradients(propagatedColors(maskedColor)))
                End If
            ElseIf MaskColors.ContainsKey(maskedColor) AndAlso Not MaskColors(maskedColor) Is Nothing Then
                If Program.database.Gradients.ContainsKey(MaskColors(maskedColor)) Then
                    converter.Add(maskedColor, Program.database.Gradients(MaskColors(maskedColor)))
                End If
            End If
        Next

        Dim retour As Bitmap = ImageProcessor.ColorBitmapWithMask(originalBitmap, maskBitmap, converter)

        Logger.DebugEnd($"RMXGEN_CharacterElement({Resource.Name}).ColorPicturesWithMask()", False)
        Return retour
    End Function

End Class
