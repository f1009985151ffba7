' Opens forward-only readers over the Project table, returning either all rows or the rows for one
' ProjectID, ordered by ProjectID. Each Open call first runs init_reader, which disposes any
' earlier reader, connection and DataStore, takes the thread-slot transaction if no usable one is
' set, and builds a fresh DataStore. The caller reads the returned IDataReader, then calls Close
' or Dispose.
Imports System.Data
Imports Deklarit.Data

Public Class ProjectDataReader
	Implements IDisposable

	Dim daCurrentTransaction As IDbTransaction
	Dim scmdbuf As String
	Dim m_Disposed As Boolean
	Dim m_Closed As Boolean
	'
	'DataStore declarations
	'
	Dim dsDefault As DataStore

	'
	'Connection declarations
	'
	Dim connDefault As ReadWriteConnection

	'
	'Command declarations
	'
	Dim cmProjectSelect5 As ReadWriteCommand

	'
	'DataReader declarations
	'
	Dim ProjectSelect5 As IDataReader

	Private Sub init_reader()
		' Releases what an earlier Open left open.
		Dispose()
		Initialize()
		' Recreated on every open because Cleanup disposed the previous DataStore.
		dsDefault = New DataStore(New SqlServer2005Handler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = False
		' No reader is open yet, so a Dispose at this point skips closing it; Open sets the flag
		' to False right after.
		m_Closed = True
	End Sub

	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property

	Public Function Open() As IDataReader
		init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		cmProjectSelect5 = connDefault.GetCommand("SELECT TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectDate], TM1.[ProjectIsActive] FROM [Project] TM1 WITH (NOLOCK) ORDER BY TM1.[ProjectID] ", False)
		' The configured behavior applies only when no transaction is set; a reader bound to a
		' transaction always gets CommandBehavior.Default.
		ProjectSelect5 = cmProjectSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		Return ProjectSelect5
	End Function


	Public Function OpenByProjectID(ByVal projectID As Integer) As IDataReader
		init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		cmProjectSelect5 = connDefault.GetCommand("SELECT TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectDate], TM1.[ProjectIsActive] FROM [Project] TM1 WITH (NOLOCK) WHERE TM1.[ProjectID] = @ProjectID ORDER BY TM1.[ProjectID] ", False)
		' The parameter is added only when the command has none, so it is never added twice;
		' SetParameter(0) then fills that first slot.
		If cmProjectSelect5.IDbCommand.Parameters.Count = 0 Then cmProjectSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
		cmProjectSelect5.SetParameter(0, projectID)
		ProjectSelect5 = cmProjectSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		Return ProjectSelect5
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		' Repeated Dispose or Close calls do nothing until init_reader clears this flag.
		If Not (m_Disposed) Then
			m_Disposed = True
			' The nested Finally blocks still close the connection and dispose the DataStore if
			' closing the reader throws.
			Try
				If Not m_Closed AndAlso Not ProjectSelect5 Is Nothing Then
					m_Closed = True
					ProjectSelect5.Close()
				End If
			Finally
				Try
					If Not connDefault Is Nothing Then connDefault.Close()
				Finally
					Cleanup()
				End Try
			End Try
		End If
	End Sub

	Public Sub Close()
		Dispose()
	End Sub

	Protected Sub Cleanup()
		If Not dsDefault Is Nothing Then dsDefault.Dispose()
	End Sub

	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		' Uses the transaction from the named thread data slot when none is set or the set one has
		' no connection.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
	End Sub

End Class
