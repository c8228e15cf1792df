' Describes one PNG image of a resource: the template and layer it belongs to, its folder (Name)
' and its mask data. FilePath builds the relative folder\key.png path, FullFilePath roots it in
' the database resource directory, and Clone copies each field.
Imports System.IO

Public Class RMXGEN_ResourceFile
    Implements ICloneable

    Public Property Template As String
    Public Property Layer As String
    Public Property Name As String
    Public Property MaskID As String
    Public Property IsMaskFile As Boolean
    Public Property FileNumber As Integer

    Public Sub New()
    End Sub


    ''' <summary>
    ''' The key is not stored on the object; callers pass the dictionary key the file is held under.
    ''' </summary>
    Public Function FullFilePath(key As String) As String
        Return Path.Combine(Program.database.ResourceDirectory, Me.FilePath(key))
    End Function

    Public Function FilePath(key As String) As String
        Return Path.Combine(Me.Name, $"{key}.png")
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newRRFile As New RMXGEN_ResourceFile With {
            .Template = Me.Template,
            .Layer = Me.Layer,
            .Name = Me.Name,
            .MaskID = Me.MaskID,
            .IsMaskFile = Me.IsMaskFile,
            .FileNumber = Me.FileNumber
        }

        Return newRRFile
    End Function
End Class
