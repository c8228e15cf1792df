' Holds the form's state fields plus its construction and disposal; the constructor builds the
' controls through InitializeComponent, and Dispose releases the component container before the
' base form.
Imports System.Linq

Partial Public Class DatabaseTemplatesForm
    Inherits System.Windows.Forms.Form

    Private hasAnythingChanged As Boolean = False
    Private closingOk As Boolean = False
    Private warnings As New List(Of RMXGEN_Warning)
    Private codeTriggerTemplateListView As Boolean = False
    Private codeTriggerLayerOrderListView As Boolean = False
    Private codeTriggerAvailableTemplateListView As Boolean = False
    ''' <summary>
    ''' Each entry is a minimum width for one column position, six for the template list.
    ''' </summary>
    Private minimumTemplateColumnSizes As New List(Of Integer) From {35, 50, 70, 70, 60, 75}
    Private minimumLayerColumnSizes As New List(Of Integer) From {40, 40, 75}
    Private minimumTemplateConfigurationColumnSizes As New List(Of Integer) From {40, 40, 75}
    Private minimumAvailableTemplateSizes As New List(Of Integer) From {60, 60, 90}
    ''' <summary>
    ''' Two string keys lead to one configuration data value.
    ''' </summary>
    Private savedTemplateConfigurationData As New Dictionary(Of String, Dictionary(Of String, RMXGEN_TemplateConfigurationData))

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes base disposal run even if releasing components throws.
        Try
            ' Components are released only when disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
