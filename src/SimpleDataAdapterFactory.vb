' Hands out data adapters and transactions for the Deklarit data layer. Each adapter getter builds
' its object through Enterprise Library's PolicyInjection.Create, so callers get the adapter's
' interface, possibly wrapped by whatever interception policies are configured, rather than a bare
' instance. Transactions are made fresh on each call. The two properties hold no state of their
' own: they read and write process-wide singletons for the Enterprise Library configuration source
' and the Deklarit configuration, so setting them through any factory changes what every other
' factory and adapter sees.
Option Strict On
Option Explicit On

Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection
Imports Deklarit.Configuration
Imports Deklarit.Data
Imports System.data
''' <summary>
''' Every adapter getter is Overridable, so a subclass can swap in a different implementation for
''' one adapter while inheriting the rest unchanged.
''' </summary>
Public  Class SimpleDataAdapterFactory
      Implements IDataAdapterFactory, Deklarit.Configuration.IConnectedDataAdapterFactory


#Region " Implements IDataAdapterFactory "

      Public Overridable Function GetvwUserGetByNameExactDataAdapter() As IvwUserGetByNameExactDataAdapter Implements IDataAdapterFactory.GetvwUserGetByNameExactDataAdapter
         ' The concrete type is created inside PolicyInjection and may come back as an
         ' interception proxy, so callers should use only the interface and not cast to the
         ' concrete adapter class.
         Return PolicyInjection.Create(Of vwUserGetByNameExactDataAdapter, IvwUserGetByNameExactDataAdapter)()
      End Function

      Public Overridable Function GetvwProjectByNameDataAdapter() As IvwProjectByNameDataAdapter Implements IDataAdapterFactory.GetvwProjectByNameDataAdapter
         Return PolicyInjection.Create(Of vwProjectByNameDataAdapter, IvwProjectByNameDataAdapter)()
      End Function

      Public Overridable Function GetvwSampleDataAdapter() As IvwSampleDataAdapter Implements IDataAdapterFactory.GetvwSampleDataAdapter
         Return PolicyInjection.Create(Of vwSampleDataAdapter, IvwSampleDataAdapter)()
      End Function

      Public Overridable Function GetSampleDataAdapter() As ISampleDataAdapter Implements IDataAdapterFactory.GetSampleDataAdapter
         Return PolicyInjection.Create(Of SampleDataAdapter, ISampleDataAdapter)()
      End Function

      Public Overridable Function GetUserDataAdapter() As IUserDataAdapter Implements IDataAdapterFactory.GetUserDataAdapter
         Return PolicyInjection.Create(Of UserDataAdapter, IUserDataAdapter)()
      End Function

      Public Overridable Function GetProjectDataAdapter() As IProjectDataAdapter Implements IDataAdapterFactory.GetProjectDataAdapter
         Return PolicyInjection.Create(Of ProjectDataAdapter, IProjectDataAdapter)()
      End Function

      Public Overridable Function GetvwUserCheckDataAdapter() As IvwUserCheckDataAdapter Implements IDataAdapterFactory.GetvwUserCheckDataAdapter
         Return PolicyInjection.Create(Of vwUserCheckDataAdapter, IvwUserCheckDataAdapter)()
      End Function

      Public Overridable Function GetvwUserDataAdapter() As IvwUserDataAdapter Implements IDataAdapterFactory.GetvwUserDataAdapter
         Return PolicyInjection.Create(Of vwUserDataAdapter, IvwUserDataAdapter)()
      End Function

      Public Overridable Function GetvwSampleCheckDataAdapter() As IvwSampleCheckDataAdapter Implements IDataAdapterFactory.GetvwSampleCheckDataAdapter
         Return PolicyInjection.Create(Of vwSampleCheckDataAdapter, IvwSampleCheckDataAdapter)()
      End Function

      Public Overridable Function GetvwSampleByProjectIDDataAdapter() As IvwSampleByProjectIDDataAdapter Implements IDataAdapterFactory.GetvwSampleByProjectIDDataAdapter
         Return PolicyInjection.Create(Of vwSampleByProjectIDDataAdapter, IvwSampleByProjectIDDataAdapter)()
      End Function

      Public Overridable Function GetvwProjectCheckDataAdapter() As IvwProjectCheckDataAdapter Implements IDataAdapterFactory.GetvwProjectCheckDataAdapter
         Return PolicyInjection.Create(Of vwProjectCheckDataAdapter, IvwProjectCheckDataAdapter)()
      End Function

      Public Overridable Function GetvwProjectDataAdapter() As IvwProjectDataAdapter Implements IDataAdapterFactory.GetvwProjectDataAdapter
         ' A new instance is made on every call; no adapter is cached or shared between callers.
         Return PolicyInjection.Create(Of vwProjectDataAdapter, IvwProjectDataAdapter)()
      End Function

#End Region

#Region " Implements IDeklaritDataAdapterFactory "
   ''' <summary>
   ''' The caller owns the returned transaction, and the isolation level is handed unchanged to the
   ''' DeklaritTransaction constructor.
   ''' </summary>
   Public Function GetDeklaritTransaction(ByVal level As IsolationLevel) As IDeklaritTransaction Implements IDataAdapterFactory.GetDeklaritTransaction
      Return New DeklaritTransaction(level)
   End Function
#End Region

#Region " Implements IDeklaritDataAdapterFactory "
   ''' <summary>
   ''' Without an argument, the isolation level is whatever the parameterless DeklaritTransaction
   ''' constructor picks.
   ''' </summary>
   Public Function GetDeklaritTransaction() As IDeklaritTransaction Implements IDataAdapterFactory.GetDeklaritTransaction
      Return New DeklaritTransaction()
   End Function
#End Region

#Region " Implements IConnectedDataAdapterFactory "
   ''' <summary>
   ''' Typed as Object so the interface need not reference Enterprise Library types.
   ''' </summary>
   Public Property EnterpriseLibraryConfigurationContext() As Object Implements IConnectedDataAdapterFactory.EnterpriseLibraryConfigurationContext
      Get
         Return EnterpriseLibrary.Instance.ConfigurationContext
      End Get
      Set(ByVal Value As Object)
         ' CType throws InvalidCastException when the value is not an IConfigurationSource, and
         ' Nothing passes through as Nothing.
         EnterpriseLibrary.Instance.ConfigurationContext = CType(Value, Microsoft.Practices.EnterpriseLibrary.Common.Configuration.IConfigurationSource)
      End Set
   End Property


   ''' <summary>
   ''' The property shares its name with its type, so a reference to IDeklaritConfiguration inside
   ''' this class means this property.
   ''' </summary>
   Public Property IDeklaritConfiguration() As IDeklaritConfiguration Implements IConnectedDataAdapterFactory.IDeklaritConfiguration
      Get
         Return Deklarit.Configuration.Configuration.Instance
      End Get
      Set(ByVal Value As IDeklaritConfiguration)
         ' This replaces the global Deklarit configuration for the whole process.
         Deklarit.Configuration.Configuration.Instance = Value
      End Set
   End Property
#End Region
End Class
