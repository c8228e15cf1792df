' Stores parts as a name-to-description map, plus a list that keeps the names in the order they
' were added. AddPart and DeletePart update both collections together, and they refuse duplicate
' or unknown names with a Serilog warning instead of throwing. Clone copies both into new
' collections.
Imports Serilog

Public Class RMXGEN_Parts
    Implements ICloneable

#Region "Properties"
    Public Property Order As List(Of String)
    Public Property Details As Dictionary(Of String, String)
#End Region

#Region "Constructor"
    Public Sub New()
        Order = New List(Of String)
        Details = New Dictionary(Of String, String)
    End Sub
#End Region

#Region "Parts Methods"
    Public Sub AddPart(name As String, description As String)
        ' A second add of the same name is ignored, so this method never puts a duplicate into
        ' Order.
        If Not Details.ContainsKey(name) Then
            Log.Debug($"Adding part '{name}' with description '{description}' to Database.")
            Details.Add(name, description)
            Order.Add(name)
        Else
            Log.Warning($"Cannot add part '{name}' to database, as it already exists.")
        End If
    End Sub

    Public Sub DeletePart(name As String)
        If Details.ContainsKey(name) Then
            Log.Debug($"Removing part '{name}' from the Database.")
            ' Removing from both collections keeps Order matched to Details.
            Details.Remove(name)
            Order.Remove(name)
        Else
            Log.Warning($"Cannot remove part '{name}' from the database, as it doesn't exist.")
        End If
    End Sub

    Public Function PartDescription(name As String) As String
        If Details.ContainsKey(name) Then
            Return Details(name)
        Else
            Log.Warning($"Cannot return part '{name}' description, as it doesn't exist.")
            ' Unknown names yield an empty string rather than an exception.
            Return ""
        End If
    End Function
#End Region

#Region "Cloning Methods"
    ''' <summary>
    ''' Copies the entries into new collections, so adding or removing parts on the clone leaves
    ''' this instance unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim output As New RMXGEN_Parts()

        For Each k In Order
            output.Order.Add(k)
        Next

        For Each kvp In Details
            output.Details.Add(kvp.Key, kvp.Value)
        Next

        Return output
    End Function
#End Region


End Class
