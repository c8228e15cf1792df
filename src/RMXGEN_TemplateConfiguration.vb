' Places templates on a shared canvas: each configuration maps template keys to a screen position
' and a per-sheet element count. Those positions are combined with the templates' dimensions to
' compute bounding rectangles. AddTemplate rejects a key that is already present, and Clone copies
' every entry. Rectangle and TemplateRectangle get template sizes from a passed dictionary, or
' from the program database in one overload, because configuration entries store positions only.
Imports Serilog

Public Class RMXGEN_TemplateConfigurationData
    Implements ICloneable


    ''' <summary>
    ''' Top-left corner of the template on the canvas, in the same units as the template's
    ''' Dimension, which Rectangle adds to it.
    ''' </summary>
    Public Property ScreenLocation As RMXGEN_XY
    Public Property ElementsPerSheet As RMXGEN_XY

    Public Sub New(screenLocationX As Integer,
                   screenLocationY As Integer,
                   elementsPerSheetX As Integer,
                   elementsPerSheetY As Integer)
        Me.ScreenLocation = New RMXGEN_XY(screenLocationX, screenLocationY)
        Me.ElementsPerSheet = New RMXGEN_XY(elementsPerSheetX, elementsPerSheetY)
    End Sub

    ''' <summary>
    ''' New coordinate objects are built from the values, so the copy shares no RMXGEN_XY instance
    ''' with this one.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newTemplateConfigurationData As New RMXGEN_TemplateConfigurationData(Me.ScreenLocation.X,
                                                                                 Me.ScreenLocation.Y,
                                                                                 Me.ElementsPerSheet.X,
                                                                                 Me.ElementsPerSheet.Y)
        Return newTemplateConfigurationData
    End Function
End Class

Public Class RMXGEN_TemplateConfiguration
    Implements ICloneable

    Public Property Name As String
    Public Property Description As String
    Public Property Templates As Dictionary(Of String, RMXGEN_TemplateConfigurationData)

    Public Sub New(configName As String, configDesc As String)
        Me.Name = configName
        Me.Description = configDesc
        Me.Templates = New Dictionary(Of String, RMXGEN_TemplateConfigurationData)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newTemplateConfiguration As New RMXGEN_TemplateConfiguration(Me.Name, Me.Description)

        For Each kvp In Me.Templates
            newTemplateConfiguration.Templates.Add(
                kvp.Key,
                kvp.Value.Clone()
            )
        Next

        Return newTemplateConfiguration
    End Function

    Public Sub AddTemplate(templateKey As String,
                           screenLocationX As Integer, screenLocationY As Integer,
                           elementsPerSheetX As Integer, elementsPerSheetY As Integer)
        ' A duplicate key throws instead of overwriting the existing placement.
        If Not Me.Templates.ContainsKey(templateKey) Then
            Me.Templates.Add(templateKey,
                         New RMXGEN_TemplateConfigurationData(screenLocationX, screenLocationY,
                                                              elementsPerSheetX, elementsPerSheetY)
                         )
        Else
            Throw New ArgumentException($"Template {templateKey} already exists inside the configuration {Me.Name}.",
                                        "templateKey")
        End If
    End Sub

    ''' <summary>
    ''' Returns the union of all placed templates: the smallest left and top edges and the largest
    ''' right and bottom edges. For example, a 100x50 template at (0,0) and a 40x40 one at (120,10)
    ''' give X 0, Y 0, width 160, height 50. Every key in Templates must exist in templates, or the
    ''' lookup throws KeyNotFoundException.
    ''' </summary>
    Public Function Rectangle(templates As Dictionary(Of String, RMXGEN_Template)) As System.Drawing.Rectangle
        Dim rectMinX As Integer = Integer.MaxValue
        Dim rectMaxX As Integer = Integer.MinValue
        Dim rectMinY As Integer = Integer.MaxValue
        Dim rectMaxY As Integer = Integer.MinValue
        ' Without this check, an empty configuration would subtract the MaxValue and MinValue
        ' sentinels from each other, which overflows.
        If Me.Templates.Count > 0 Then
            For Each kvp In Me.Templates
                Dim template = templates(kvp.Key)
                rectMinX = Math.Min(rectMinX, kvp.Value.ScreenLocation.X)
                rectMinY = Math.Min(rectMinY, kvp.Value.ScreenLocation.Y)
                rectMaxX = Math.Max(rectMaxX, kvp.Value.ScreenLocation.X + template.Dimension.X)
                rectMaxY = Math.Max(rectMaxY, kvp.Value.ScreenLocation.Y + template.Dimension.Y)
            Next
            Return New System.Drawing.Rectangle(rectMinX, rectMinY, rectMaxX - rectMinX, rectMaxY - rectMinY)
        Else
            Return New System.Drawing.Rectangle(0, 0, 0, 0)
        End If
    End Function

    Public Function TemplateRectangle(templateKey As String) As System.Drawing.Rectangle
        ' Takes template sizes from Program.database.Templates.
        Return TemplateRectangle(Program.database.Templates, templateKey)
    End Function

    Public Function TemplateRectangle(templates As Dictionary(Of String, RMXGEN_Template),
                                      templateKey As String) As System.Drawing.Rectangle
        Dim rect As System.Drawing.Rectangle
        ' A key missing from either dictionary returns an empty rectangle at the origin instead of
        ' throwing, unlike Rectangle.
        If Me.Templates.ContainsKey(templateKey) And templates.ContainsKey(templateKey) Then
            rect = New System.Drawing.Rectangle(
                Me.Templates(templateKey).ScreenLocation.X,
                Me.Templates(templateKey).ScreenLocation.Y,
                templates(templateKey).Dimension.X,
                templates(templateKey).Dimension.Y
            )
        Else
            rect = New System.Drawing.Rectangle(0, 0, 0, 0)
        End If
        Return rect
    End Function
End Class
