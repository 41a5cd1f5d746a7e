Imports System.Configuration

Namespace WhitelistCloud
''' <summary>
''' The cloud's addresses (its web site and its SQL database), read from the client's App.config.
''' </summary>
Public Module AzureDbSettings
    Public ReadOnly Property CloudUrl As String
        Get
            Return ConfigurationManager.AppSettings("CloudUrl")
        End Get
    End Property

    Public Function GetAzureConnectionString() As String
        Return ConfigurationManager.AppSettings("AzureConnectionString")
    End Function
End Module
End Namespace
