''' <summary>
''' The settings every adapter and reader reads. The connection string is the one of the shared
''' Deklarit configuration, which a host sets in its configuration or replaces through
''' SimpleDataAdapterFactory.IDeklaritConfiguration.
''' </summary>
Public NotInheritable Class Configuration

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property ConnectionString() As String
        Get
            Return Deklarit.Configuration.Configuration.Instance.ConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Readers opened outside a transaction close their connection with the reader.
    ''' </summary>
    Public Shared ReadOnly Property ReaderCommandBehavior() As CommandBehavior
        Get
            Return CommandBehavior.CloseConnection
        End Get
    End Property

End Class
