' Defines two small value holders: a named warning tagged with one of three severity levels, and a
' mutable integer pair that can be cloned, turned into a drawing Point or Size, or printed.
Imports System
Imports Newtonsoft.Json

Public Class RMXGEN_Warning

    Property Name As String
    Property Description As String
    Property Level As Severity

    Public Sub New(name As String, description As String, level As Severity)
        Me.Name = name
        Me.Description = description
        Me.Level = level
    End Sub

    Public Enum Severity
        Info
        Warn
        Err
    End Enum

End Class
Public Class RMXGEN_XY
    Implements ICloneable

    Property X As Int32
    Property Y As Int32
    Public Sub New()
        ' Initialize the XY object with default values
        Me.X = 0
        Me.Y = 0
    End Sub
    Public Sub New(x As Int32, y As Int32)
        Me.X = x
        Me.Y = y
    End Sub

    ''' <summary>
    ''' Returns a new object with the same X and Y, so changing the copy leaves the source
    ''' untouched.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New RMXGEN_XY(Me.X, Me.Y)
    End Function

    Public Function ToPoint() As Point
        Dim aPoint As New Point(X, Y)
        Return aPoint
    End Function
    ''' <summary>
    ''' Reads the same pair as width and height; for example, (3,4) gives a Size 3 wide and 4 tall.
    ''' </summary>
    Public Function ToSize() As Size
        Dim aSize As New Size(X, Y)
        Return aSize
    End Function

    Public Overrides Function ToString() As String
        Return $"({X},{Y})"
    End Function
End Class
