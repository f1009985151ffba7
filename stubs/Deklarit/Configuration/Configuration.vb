' Stand-in for the configuration types of the Deklarit runtime (namespace
' Deklarit.Configuration): the shared settings that the adapters read, the factory contract that
' exposes them, and the holder of the Enterprise Library configuration source.
Imports Microsoft.Practices.EnterpriseLibrary.Common.Configuration

Namespace Deklarit.Configuration

    Public Interface IDeklaritConfiguration
        Property ConnectionString() As String
    End Interface

    Public Interface IConnectedDataAdapterFactory
        Property EnterpriseLibraryConfigurationContext() As Object
        Property IDeklaritConfiguration() As IDeklaritConfiguration
    End Interface

    ''' <summary>
    ''' The shared settings. The first instance takes its connection string from the host's
    ''' configuration file, entry "SampleTrackingSystemDK" under connectionStrings; a host may
    ''' replace the instance or set its ConnectionString.
    ''' </summary>
    Public Class Configuration
        Implements IDeklaritConfiguration

        Private Shared m_Instance As IDeklaritConfiguration

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString() As String Implements IDeklaritConfiguration.ConnectionString

        Public Shared Property Instance() As IDeklaritConfiguration
            Get
                If m_Instance Is Nothing Then
                    Dim setting = System.Configuration.ConfigurationManager.ConnectionStrings("SampleTrackingSystemDK")
                    m_Instance = New Configuration(If(setting Is Nothing, Nothing, setting.ConnectionString))
                End If
                Return m_Instance
            End Get
            Set(ByVal value As IDeklaritConfiguration)
                m_Instance = value
            End Set
        End Property
    End Class

    ''' <summary>The process-wide Enterprise Library configuration source.</summary>
    Public NotInheritable Class EnterpriseLibrary
        Private Shared ReadOnly m_Instance As New EnterpriseLibrary()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance() As EnterpriseLibrary
            Get
                Return m_Instance
            End Get
        End Property

        Public Property ConfigurationContext() As IConfigurationSource
    End Class

End Namespace
