''' <summary>
''' Holds the contents of a loaded package in keyed dictionaries, all created by the constructor so
''' a reader can add entries straight away. ImageData keeps only a stream offset and an empty flag,
''' so images are fetched later by seeking rather than being held in memory. ResourceBitmaps nests
''' ImageData under a template key and two further string keys. Warnings is a set, so an identical
''' message is stored only once.
''' </summary>
Public Class RXGEPackage
    Public Structure ImageData
        Public Empty As Boolean
        Public Offset As Long
    End Structure

    Property Version As Integer
    Property Templates As Dictionary(Of String, RMXGEN_Template)
    Property TemplateConfigurations As Dictionary(Of String, RMXGEN_TemplateConfiguration)
    Property Parts As Dictionary(Of String, RMXGEN_Parts)
    Property MaskColors As Dictionary(Of String, RMXGEN_MaskColor)
    Property ResourceIcons As Dictionary(Of String, ImageData)
    Property ResourceBitmaps As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, ImageData)))
    Property Resources As Dictionary(Of String, RMXGEN_Resource)

    Property Warnings As HashSet(Of String)

    Sub New(version As Integer)
        Me.Version = version
        Templates = New Dictionary(Of String, RMXGEN_Template)
        TemplateConfigurations = New Dictionary(Of String, RMXGEN_TemplateConfiguration)
        Parts = New Dictionary(Of String, RMXGEN_Parts)
        MaskColors = New Dictionary(Of String, RMXGEN_MaskColor)
        Resources = New Dictionary(Of String, RMXGEN_Resource)
        ResourceIcons = New Dictionary(Of String, ImageData)
        ResourceBitmaps = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, ImageData)))
        Warnings = New HashSet(Of String)
    End Sub
End Class
