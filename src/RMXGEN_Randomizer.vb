''' <summary>
''' Holds a randomizer setup: a character-set path, a parts list, a map of per-part probabilities
''' from 0 to 100, and a map of per-part categories. ResetRandomizer, which the constructor also
''' runs, empties everything, so Clone starts from a blank instance and copies each collection entry
''' by entry. SetPartProbability checks the range, then inserts or overwrites. DeletePart drops only
''' the probability, so HasPart, which needs both maps, turns false while the category stays.
''' FixAnomalies checks against the database's part order: a missing probability becomes 100, a
''' missing or unknown category becomes empty, and a path to a nonexistent file is cleared, with
''' each change logged and returned as text.
''' </summary>
Public Class RMXGEN_Randomizer
    Implements ICloneable

#Region "Properties"
    Public Property CharacterSetPath As String
    Public Property CharacterSetParts As List(Of String)
    Public Property PartProbabilities As Dictionary(Of String, Integer)
    Public Property PartCategories As Dictionary(Of String, String)
#End Region

#Region "Constructor"
    Public Sub New()
        ResetRandomizer()
    End Sub
#End Region

#Region "Cloning Configuration"
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim output As New RMXGEN_Randomizer With {.CharacterSetPath = CharacterSetPath}

        For Each V In CharacterSetParts
            output.CharacterSetParts.Add(V)
        Next

        For Each P In PartProbabilities
            output.PartProbabilities.Add(P.Key, P.Value)
        Next

        For Each C In PartCategories
            output.PartCategories.Add(C.Key, C.Value)
        Next

        Return output
    End Function

#End Region

#Region "Randomizer Configuration"
    Public Sub ResetRandomizer()
        CharacterSetPath = ""
        CharacterSetParts = New List(Of String)
        PartProbabilities = New Dictionary(Of String, Integer)
        PartCategories = New Dictionary(Of String, String)
    End Sub

    Public Sub SetPartProbability(part As String, probability As Integer)
        If probability < 0 Or probability > 100 Then
            Throw New ArgumentOutOfRangeException(NameOf(probability), "Probability must be between 0 and 100.")
        End If

        If PartProbabilities.ContainsKey(part) Then
            PartProbabilities(part) = probability
        Else
            PartProbabilities.Add(part, probability)
        End If
    End Sub

    Public Function HasPart(part As String) As Boolean
        Return PartProbabilities.ContainsKey(part) And PartCategories.ContainsKey(part)
    End Function

    Public Sub DeletePart(part As String)
        If Not PartProbabilities.ContainsKey(part) Then
            Throw New ArgumentException($"Part {part} isn't declared inside the randomizer.")
        End If

        PartProbabilities.Remove(part)
    End Sub

    Public Function GetPartsKeys() As Dictionary(Of String, Integer).KeyCollection
        Return PartProbabilities.Keys
    End Function
#End Region

#Region "Anomalies"
    Public Function FixAnomalies() As List(Of String)
        ' This will be used for logging Anomalies
        Dim output As New List(Of String)
        Dim anomalyText As String

        ' Identifies Missing parts
        For Each p In Program.database.Parts.Order
            ' Here, we'll check if parts are missing inside our randomizer
            If Not PartProbabilities.ContainsKey(p) Then
                ' We declare the randomizer's part now
                anomalyText = $"Missing part {p} from Randomizer part probabilities. Setting to 100%."
                output.Add(anomalyText)
                Logger.Warn(anomalyText)
                PartProbabilities.Add(p, 100)
            End If

            ' Then, we'll check if the part's category is missing
            If Not PartCategories.ContainsKey(p) Then
                ' We declare the randomizer's part category now
                anomalyText = $"Missing part {p} from Randomizer part categories. Setting to default."
                output.Add(anomalyText)
                Logger.Warn(anomalyText)
                PartCategories.Add(p, "")
            End If

            ' Then, we'll make sure the Categories are still valid
            If PartCategories(p) <> "" Then
                Dim linkedCat As String = PartCategories(p)

                If Not Program.database.Categories.ContainsKey(linkedCat) Then
                    ' Resetting the unknown category
                    anomalyText = $"Part {p} from Randomizer refers to unknown category {linkedCat}. Setting to default."
                    output.Add(anomalyText)
                    Logger.Warn(anomalyText)
                    PartCategories(p) = ""
                End If
            End If
        Next

        If CharacterSetPath <> "" Then
            If Not IO.File.Exists(CharacterSetPath) Then
                anomalyText = $"Character set path {CharacterSetPath} from Randomizer doesn't exist. Setting to none."
                output.Add(anomalyText)
                Logger.Warn(anomalyText)
                CharacterSetPath = ""
            End If
        End If

        Return output
    End Function
#End Region

End Class
