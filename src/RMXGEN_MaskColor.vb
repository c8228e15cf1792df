''' <summary>
''' Describes a mask entry present in a marching strategy
''' </summary>
Public Class RMXGEN_MaskColor
    Implements ICloneable

    'The ini key used to reference this MaskColor inside the strategy.ini file.
    Public Property Key As String
    'The name of this MaskColor.
    Public Property Name As String
    'Has the color with which the associated mask is filled.
    Public Property Color As RMXGEN_Color
    'Whether or not it takes over layers when alone in a mask.
    Public Property Propagates As Boolean
    'Any categories in which this color mask appears.
    Public Property Categories As List(Of String)

    'Creates a blank template of a mask color.
    Public Sub New()
        Key = ""
        Name = ""
        ' Starts black with an empty category list, never Nothing.
        Color = New RMXGEN_Color(0, 0, 0)
        Propagates = False
        Categories = New List(Of String)
    End Sub

    ''' <summary>
    ''' Creates an RMXGEN_MaskColor based on the given parameters.
    ''' </summary>
    ''' <param name="key">The ini key used to reference this MaskColor inside the strategy.ini file. Only uppercase letters are accepted.</param>
    ''' <param name="name">The name of this MaskColor. This name appears on the program's interface.</param>
    ''' <param name="r">The red component of the Color.</param>
    ''' <param name="g">The green component of the Color.</param>
    ''' <param name="b">The blue component of the Color.</param>
    ''' <param name="propagates">Whether or not it takes over layers when alone in a mask.</param>
    Public Sub New(ByVal key As String,
                   ByVal name As String,
                   ByVal r As Byte,
                   ByVal g As Byte,
                   ByVal b As Byte,
                   Optional ByVal propagates As Boolean = False)
        Me.Key = key
        Me.Name = name
        Color = New RMXGEN_Color(r, g, b)
        Me.Propagates = propagates
        Me.Categories = New List(Of String)
    End Sub

    ''' <summary>
    ''' Creates an RMXGEN_MaskColor based on the given parameters.
    ''' </summary>
    ''' <param name="key">The ini key used to reference this MaskColor inside the strategy.ini file. Only uppercase letters are accepted.</param>
    ''' <param name="name">The name of this MaskColor. This name appears on the program's interface.</param>
    ''' <param name="color">Has the color with which the associated mask is filled.</param>
    ''' <param name="propagates">Whether or not it takes over layers when alone in a mask.</param>
    Public Sub New(ByVal key As String,
                   ByVal name As String,
                   ByVal color As RMXGEN_Color,
                   Optional ByVal propagates As Boolean = False)
        Me.Key = key
        Me.Name = name
        ' The parameter named color hides the Color property, so Me. is required. The stored value
        ' is the result of Clone, not the caller's instance.
        Me.Color = color.Clone
        Me.Propagates = propagates
        Me.Categories = New List(Of String)
    End Sub

    'Duplicates this color.
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The constructor clones Color, and ToList gives the copy its own Categories list, so
        ' adding or removing categories on one doesn't change the other.
        Dim duplicate As New RMXGEN_MaskColor(Key, Name, Color, Propagates) With {.Categories = Categories.ToList}
        Return duplicate
    End Function

    'Adds a category to this colordef if it doesn't exist. Otherwise, it throws an error.
    Public Sub AddCategory(ByVal category As String)
        ' Through this method a category is never listed twice. Contains compares strings
        ' case-sensitively.
        If Not _Categories.Contains(category) Then
            _Categories.Add(category)
        Else
            ' A duplicate is reported, not ignored.
            Throw New ArgumentException($"Category {category} already exists.", "category")
        End If
    End Sub

    'Removes a category from this colordef if it exists. Otherwise, it throws an error.
    Public Sub RemoveCategory(ByVal category As String)
        If _Categories.Contains(category) Then
            _Categories.Remove(category)
        Else
            Throw New ArgumentException($"Category {category} doesn't exist.", "category")
        End If
    End Sub

    'Checks if the color appears inside this mask.
    Public Function IsMyColor(ByVal color As Color) As Boolean
        ' Only a fully opaque pixel matches, and every channel must be exact. The same RGB at any
        ' other alpha is rejected. Me.Color is needed because the parameter shares the property's
        ' name.
        Return color.R = Me.Color.R AndAlso
               color.G = Me.Color.G AndAlso
               color.B = Me.Color.B AndAlso
               color.A = 255
    End Function
End Class
