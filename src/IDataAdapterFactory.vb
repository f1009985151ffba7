Imports System.Data.SqlClient

''' <summary>
''' One getter per data adapter contract. Callers obtain adapters through this interface rather
''' than by naming an implementation type.
''' </summary>
Public Interface IDataAdapterFactory

Function GetvwUserGetByNameExactDataAdapter() As IvwUserGetByNameExactDataAdapter

Function GetvwProjectByNameDataAdapter() As IvwProjectByNameDataAdapter

Function GetvwSampleDataAdapter() As IvwSampleDataAdapter

Function GetSampleDataAdapter() As ISampleDataAdapter

Function GetUserDataAdapter() As IUserDataAdapter

Function GetProjectDataAdapter() As IProjectDataAdapter

Function GetvwUserCheckDataAdapter() As IvwUserCheckDataAdapter

Function GetvwUserDataAdapter() As IvwUserDataAdapter

Function GetvwSampleCheckDataAdapter() As IvwSampleCheckDataAdapter

Function GetvwSampleByProjectIDDataAdapter() As IvwSampleByProjectIDDataAdapter

Function GetvwProjectCheckDataAdapter() As IvwProjectCheckDataAdapter

Function GetvwProjectDataAdapter() As IvwProjectDataAdapter

''' <summary>
''' Takes the isolation level for the returned transaction, so each caller can choose the locking
''' behaviour of its own unit of work.
''' </summary>
Function GetDeklaritTransaction(ByVal level As IsolationLevel) As Deklarit.Data.IDeklaritTransaction

''' <summary>
''' This overload takes no argument and the interface sets no isolation level for it, so the level
''' that applies is left to the implementing factory.
''' </summary>
Function GetDeklaritTransaction() As Deklarit.Data.IDeklaritTransaction

End Interface
