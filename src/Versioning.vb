''' <summary>
''' Exposes the application version and website URL as read-only properties, each read from
''' My.Resources.Constants whenever accessed.
''' </summary>
Module Versioning

    Public ReadOnly Property AppVersion As String
        Get
            Return My.Resources.Constants.AppVersion
        End Get
    End Property

    Public ReadOnly Property WebsiteURL As String
        Get
            Return My.Resources.Constants.WebsiteURL
        End Get
    End Property

End Module
