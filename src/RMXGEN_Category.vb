''' <summary>
''' A class that represents a free-form category list that will help sort resources.
'''
''' Parts correspond to categories in typical architecture design which we utilize here. A part contain different variations, thus the relationship is Category > Variation > Part
''' </summary>
Public Class RMXGEN_Category
    Implements ICloneable

    ''' <summary>
    ''' Parts hold names only, and a name can appear at most once when added through AddPart.
    ''' </summary>
    Property Name As String
    Property Parts As List(Of String)

    Sub New(name As String)
        Me.Name = name
        Me.Parts = New List(Of String)
    End Sub


    ''' <summary>
    ''' Adds a part to the category.
    ''' </summary>
    ''' <param name="name">The name of the part.</param>
    ''' <exception cref="ArgumentException">If a part has already exists or is invalid.</exception>
    Public Sub AddPart(name As String)
        ' List.Contains compares strings ordinally, so names differing only in case are separate
        ' parts.
        If Not Parts.Contains(name) Then
            Parts.Add(name)
        Else
            Throw New ArgumentException($"Part {name} already exists.", NameOf(name))
        End If
    End Sub

    ''' <summary>
    ''' Removes a part from the category.
    ''' </summary>
    ''' <param name="name">The name of the part.</param>
    ''' <exception cref="ArgumentException">If a part doesn't exists or is invalid.</exception>
    Public Sub RemovePart(name As String)
        If Parts.Contains(name) Then
            ' Removes the first match only. AddPart keeps names unique, but the public list can
            ' still be filled directly.
            Parts.Remove(name)
        Else
            Throw New ArgumentException($"Part {name} doesn't exist.", NameOf(name))
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The clone gets its own list, so adding or removing parts on it leaves this category
        ' unchanged.
        Dim cat As New RMXGEN_Category(Me.Name)
        For Each part In Me.Parts
            cat.Parts.Add(part)
        Next
        Return cat
    End Function
End Class
