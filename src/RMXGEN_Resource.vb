' Holds a named resource with categories, tags, authors, notes and a concurrent map of image files
' keyed by file key, each file tied to a template and a layer. Clone copies the lists and clones
' each file entry. FilterFiles selects the files for one template and layer pair. The icon helpers
' take the first file whose template is "icon" and return it as a relative path, a bitmap or an
' absolute path.
Imports System.Collections.Concurrent
Imports System.IO

Public Class RMXGEN_Resource
    Implements ICloneable

    Public Property Name As String
    Public Property Categories As List(Of String)
    Public Property Part As String
    Public Property Files As ConcurrentDictionary(Of String, RMXGEN_ResourceFile)
    Public Property Tags As List(Of String)
    Public Property Authors As List(Of String)
    Public Property Notes As String

    Public Sub New(name As String)
        Me.Name = name
        Me.Categories = New List(Of String)
        Me.Files = New ConcurrentDictionary(Of String, RMXGEN_ResourceFile)
        Me.Tags = New List(Of String)
        Me.Authors = New List(Of String)
        Me.Notes = ""
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newResource As New RMXGEN_Resource(Me.Name)
        newResource.Part = Me.Part
        newResource.Notes = Me.Notes

        For Each cat As String In Me.Categories
            newResource.Categories.Add(cat)
        Next

        For Each tag As String In Me.Tags
            newResource.Tags.Add(tag)
        Next

        For Each author As String In Me.Authors
            newResource.Authors.Add(author)
        Next

        ' Each file is cloned rather than shared, so editing the copy's files leaves this
        ' resource's files unchanged.
        For Each kvp In Me.Files
            newResource.Files.TryAdd(kvp.Key, kvp.Value.Clone())
        Next

        Return newResource
    End Function

    ''' <summary>
    ''' Returns a new Dictionary, so callers can change it without affecting Files; it is empty when
    ''' no file matches both keys.
    ''' </summary>
    Public Function FilterFiles(templateKey As String,
                                layerKey As String) As Dictionary(Of String, RMXGEN_ResourceFile)
        Return Me.Files.Where(
            Function(kvp)
                Return kvp.Value.Template = templateKey AndAlso kvp.Value.Layer = layerKey
            End Function
            ).ToDictionary(
            Function(kvp) kvp.Key,
            Function(kvp) kvp.Value
        )
    End Function


    Public Function IconFilePath() As String
        ' When nothing matches, FirstOrDefault returns a default pair whose Key is Nothing, and
        ' the check below relies on that; if there are several icon files, dictionary enumeration
        ' order decides which one is used.
        Dim iconFile = Me.Files.FirstOrDefault(Function(kvp) kvp.Value.Template = "icon")
        If iconFile.Key IsNot Nothing Then
            ' The file's Name acts as the folder and the key as the file name; for example, Name
            ' "hair" with key "h01" gives hair\h01.png.
            Return Path.Combine(iconFile.Value.Name, $"{iconFile.Key}.png")
        Else
            Return ""
        End If
    End Function

    Public Function ResourceIcon() As Bitmap
        Dim iconPath As String = Me.IconFilePath()
        If iconPath = "" Then
            Return ImageProcessor.LoadEmptyIcon(Me.Name, False)
        End If

        Dim bmp As Bitmap = ImageProcessor.LoadIcon(iconPath, False)
        If bmp IsNot Nothing Then
            Return bmp
        Else
            Return ImageProcessor.LoadEmptyIcon(Me.Name, False)
        End If
    End Function

    Public Function ResourceIconFullPath() As String
        Dim iconPath As String = Me.IconFilePath()
        If iconPath = "" Then
            ' Returns Nothing here, whereas IconFilePath returns an empty string.
            Return Nothing
        End If

        Return Path.Combine(Program.database.ResourceDirectory, iconPath)
    End Function

End Class
