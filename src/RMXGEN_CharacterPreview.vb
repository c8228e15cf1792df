' Builds one preview bitmap per template for a single character by stacking its layer pictures.
' The constructor takes the template table from the program database and reserves an empty picture
' slot for each template key. TemplatePicture redraws that slot on every call and returns it.
' Clone wraps a cloned character in a new preview, so drawn pictures are not carried over.
Imports System.Drawing.Drawing2D
Imports System.Text.Json.Serialization
Imports Microsoft.VisualBasic.Logging

Public Class RMXGEN_CharacterPreview
    Implements ICloneable
    Public Property Character As RMXGEN_Character
    Public Property Templates As Dictionary(Of String, RMXGEN_Template)
    ''' <summary>
    ''' Holds one slot per template key, which stays Nothing until TemplatePicture fills it.
    ''' </summary>
    Public TemplatesPictures As Dictionary(Of String, Bitmap)

    Public Sub New(character As RMXGEN_Character)
        Me.Character = character
        Templates = Program.database.Templates
        TemplatesPictures = New Dictionary(Of String, Bitmap)
        For Each tk In Templates.Keys
            TemplatesPictures.Add(tk, Nothing)
        Next

    End Sub

    ''' <summary>
    ''' Returns a new character preview based on this character preview's settings
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim preview As New RMXGEN_CharacterPreview(CType(Character.Clone, RMXGEN_Character))

        Return preview
    End Function


    Public Sub Dispose()
        Character = Nothing
        Templates = New Dictionary(Of String, RMXGEN_Template)
        For Each tk In TemplatesPictures.Keys
            TemplatesPictures(tk)?.Dispose()
        Next
        TemplatesPictures = New Dictionary(Of String, Bitmap)
    End Sub

    Public Function TemplatePicture(templateKey As String) As Bitmap
        GenerateTemplate(templateKey)
        ' An unknown key throws KeyNotFoundException when GenerateTemplate looks it up in
        ' Templates.
        Return TemplatesPictures(templateKey)
    End Function

    Private Sub GenerateTemplate(templateKey As String)
        Dim template As RMXGEN_Template = Templates(templateKey)
        Dim characterLayers As Dictionary(Of String, List(Of Bitmap)) = Character.AllLayerPictures(templateKey)
        ' Reversing makes the first LayerOrder entry end on top, e.g. order A,B,C paints C, then
        ' B, then A.
        Dim layersToUse As List(Of String) = template.LayerOrder.AsEnumerable.Reverse.ToList
        Dim templateOutput As New Bitmap(template.Dimension.X, template.Dimension.Y)

        Using g = Graphics.FromImage(templateOutput)
            For Each layerKey In layersToUse
                Dim l As List(Of Bitmap) = Nothing
                ' Layers the character has no pictures for are skipped.
                If characterLayers.TryGetValue(layerKey, l) Then
                    For Each b In l
                        ' Each bitmap is drawn at the origin at its own size, and anything outside
                        ' the template dimensions is clipped.
                        g.DrawImageUnscaled(b, 0, 0)
                    Next
                End If
            Next
        End Using

        TemplatesPictures(templateKey) = templateOutput
    End Sub

End Class
