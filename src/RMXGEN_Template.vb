''' <summary>
''' Describes a drawing template: its total pixel size, a grid of tiles that defaults to 1x1, a
''' coloring mode that defaults to Files, and its layers, held both in a dictionary by key and in
''' LayerOrder, which sets the drawing order. Both AddLayer overloads add the key to both
''' collections and throw ArgumentException on a duplicate; the overload that takes a layer stores a
''' clone of it. TileSize divides the size by the tile counts and truncates, so 100x50 with 2x1
''' tiles gives 50x50. SetColoringFromString accepts only "Files" or "Mask", and LayerKeysForPart
''' lists the layers whose associated part matches.
''' </summary>
Public Class RMXGEN_Template
    Implements ICloneable


    'required - the unique key of the template
    Public Property Key As String
    'required - the name of the template
    Public Property Name As String
    'required - The dimensions of the overall template
    Public Property Dimension As RMXGEN_XY
    'optional - The number of tiles in the template, for eyes, 2 tiles for left/right eye
    Public Property Tiles As RMXGEN_XY

    'required - a dictionary of the template's layers by key
    Public Property Layers As Dictionary(Of String, RMXGEN_Layer)
    'Layer drawing order (layer keys)
    Public Property LayerOrder As List(Of String)
    Public Property Coloring As COLOR_MODE

    Public Enum COLOR_MODE
        Files = 1
        Mask = 2
    End Enum

    Public Sub New(key As String,
                   name As String,
                   width As Integer,
                   height As Integer)
        Me.Key = key
        Me.Name = name
        Me.Dimension = New RMXGEN_XY(width, height)
        Me.Tiles = New RMXGEN_XY(1, 1)

        Me.Layers = New Dictionary(Of String, RMXGEN_Layer)
        Me.LayerOrder = New List(Of String)

        Me.Coloring = COLOR_MODE.Files
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newTemplate As New RMXGEN_Template(Me.Key, Me.Name, Me.Dimension.X, Me.Dimension.Y) With {
            .Coloring = Me.Coloring,
            .Tiles = New RMXGEN_XY(Me.Tiles.X, Me.Tiles.Y)
        }

        For Each layers As KeyValuePair(Of String, RMXGEN_Layer) In Me.Layers
            newTemplate.Layers.Add(
                layers.Key,
                layers.Value.Clone()
            )
        Next

        For Each orderKey In Me.LayerOrder
            newTemplate.LayerOrder.Add(orderKey)
        Next

        Return newTemplate
    End Function

    Public Function TileSize() As RMXGEN_XY
        Dim dimWidth As Integer = Int(Me.Dimension.X / Me.Tiles.X)
        Dim dimHeight As Integer = Int(Me.Dimension.Y / Me.Tiles.Y)
        Return New RMXGEN_XY(dimWidth, dimHeight)
    End Function

    Public Sub SetColoringFromString(colorStr As String)
        If colorStr = "Files" Then
            Coloring = COLOR_MODE.Files
        ElseIf colorStr = "Mask" Then
            Coloring = COLOR_MODE.Mask
        Else
            Throw New ArgumentException($"Coloring {colorStr} doesn't exist.", "colorStr")
        End If
    End Sub

    ''' <summary>
    ''' Adds a layer to the template.
    ''' </summary>
    Public Sub AddLayer(key As String, description As String, Optional associatedPart As String = "")
        If Not Me.Layers.ContainsKey(key) Then
            Me.Layers.Add(key, New RMXGEN_Layer(key, description, associatedPart))
            Me.LayerOrder.Add(key)
        Else
            Throw New ArgumentException($"Layer {key} already exists in template {Me.Key}.", "key")
        End If
    End Sub

    ''' <summary>
    ''' Adds a layer to the template.
    ''' </summary>
    Public Sub AddLayer(layer As RMXGEN_Layer)
        Dim key = layer.Key
        If Not Me.Layers.ContainsKey(key) Then
            Me.Layers.Add(key, layer.Clone)
            Me.LayerOrder.Add(key)
        Else
            Throw New ArgumentException($"Layer {layer.Key} already exists in template {Me.Key}.", "layer")
        End If
    End Sub

    Public Function LayerKeysForPart(part As String) As List(Of String)
        Dim layerKeys As List(Of String) = Me.Layers.Where(
            Function(kvpLayer)
                Return kvpLayer.Value.AssociatedPart = part
            End Function
        ).Select(
            Function(kvpLayer) kvpLayer.Key
        ).ToList()

        Return layerKeys
    End Function

End Class
