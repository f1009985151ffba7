' Opens a forward-only reader over the Project rows whose ProjectNo and ProjectIsActive equal two
' given values, narrowed by Filter and sorted by Order. Each Open first runs init_reader, which
' disposes what the previous Open left, resets state, rebuilds the order strings and creates a new
' DataStore. Open then gets a connection, builds and runs the SELECT, and returns the reader
' unread. Dispose, also reached through Close, closes the reader, then the connection, then the
' DataStore, once per Open.
Option Explicit On 

Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.Common
Imports System.Resources
Imports System.Threading

Imports Deklarit.Data
Imports Deklarit.Utils.ResourceManager

''' <summary>
''' Data reader class for the vwProjectCheck parameterized view.
''' </summary>
Public Class vwProjectCheckDataReader
	Implements IDisposable

	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList
	Private scmdbuf As String
	Private m_WhereString As String
	''' <summary>
	''' Makes Dispose act once per Open; init_reader clears it again.
	''' </summary>
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	''' <summary>
	''' Created anew by each Open and Nothing before the first one.
	''' </summary>
	Private dsDefault As DataStore
#Region " Data variables for sql, parameters, etc. "
	Private connDefault As ReadWriteConnection
	Private cmProjectSelect3 As ReadWriteCommand
	Private ProjectSelect3 As IDataReader
#End Region
	''' <summary>
	''' No DataStore is created here; each Open creates its own.
	''' </summary>
	Public Sub New()
		MyBase.New()
		Init_order_Project()
		orderString = vwProjectCheckDataReader.GetOrderString(Order, True)
		reverseOrderString = vwProjectCheckDataReader.GetOrderString(Order, False)
	End Sub

	''' <summary>
	''' Dispose runs first because it closes the reader and connection from an earlier Open, so a
	''' reader returned by that Open is closed once Open is called again.
	''' </summary>
	Private Sub init_reader()
		' Releases what an earlier Open left open.
		Dispose()
		Initialize()
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
		' A fresh DataStore for each Open, since Dispose above disposed the previous one.
		dsDefault = New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = False
		m_Closed = True
	End Sub

	''' <summary>
	''' When Nothing or its connection has ended, Initialize replaces it with the transaction stored
	''' in the thread's slot.
	''' </summary>
	Public Property Transaction() As IDbTransaction
		Get
			' Get the data adapter's Transaction object
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			' Set the data adapter's Transaction object
			daCurrentTransaction = Value
		End Set
	End Property

	''' <summary>
	''' Opens a data reader based on specified filtering and sorting conditions.
	''' </summary>
	''' <param name="strProjectNo">
	''' Input parameter used for the filtering condition.
	''' </param>
	''' <param name="blnIsActive">
	''' Input parameter used for the filtering condition.
	''' </param>
	''' <returns>IDataReader object</returns>
	Public Function Open(ByVal strProjectNo As String, ByVal blnIsActive As Boolean) As IDataReader
		' Open first closes the previous command, reader and DataStore, then replaces them.
		init_reader()

		m_Closed = False
		' Requested after init_reader, since Initialize may have taken the thread's transaction.
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		' filterString is inserted after WHERE; an unset Filter concatenates as an empty string.
		m_WhereString = " WHERE " & filterString & "  (TM1.[ProjectNo] = @strProjectNo) AND (TM1.[ProjectIsActive] = @blnIsActive)"
		scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectIsActive] FROM [Project] TM1" & m_WhereString & " " & orderString & "  "
		cmProjectSelect3 = connDefault.GetCommand(scmdbuf, False)
		' Parameters are added only when the command has none; values are then bound by position:
		' 0 is the project number, 1 the flag.
		If (cmProjectSelect3.IDbCommand.Parameters.Count = 0) Then
			cmProjectSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectNo", DbType.AnsiString, 50))
			cmProjectSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
		End If
		cmProjectSelect3.SetParameter(0, strProjectNo)
		cmProjectSelect3.SetParameter(1, blnIsActive)
		cmProjectSelect3.ErrorMask = cmProjectSelect3.ErrorMask Or ErrorMask.NoRows
		' Without a transaction, the behavior comes from Configuration.ReaderCommandBehavior;
		' inside a transaction, the default behavior is used.
		ProjectSelect3 = cmProjectSelect3.ExecuteReader(IIf((daCurrentTransaction Is Nothing), Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		Open = ProjectSelect3
	End Function

	''' <summary>
	''' The nested Finally blocks make the connection close and Cleanup run even if closing the
	''' reader throws. m_Disposed makes repeat calls do nothing until the next Open.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		If Not m_Disposed Then
			m_Disposed = True
			Try
#Region " Close and dispose open database objects "
				If Not ProjectSelect3 Is Nothing Then ProjectSelect3.Close()
#End Region
			Finally
				Try
#Region " Close and dispose open database connections "
					If Not connDefault Is Nothing Then connDefault.Close()
#End Region
				Finally
					Cleanup()
				End Try
			End Try
		End If
	End Sub

	Public Sub Close()
		Dispose()
	End Sub

	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property

	''' <summary>
	''' Same rule as the adapter's version: directions are flipped when AscendingOrder is False, and
	''' an empty list gives an empty string.
	''' </summary>
	Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim ret, separator As String
		Dim orderAttr As OrderAttribute
		ret = ""
		separator = ""
		If ListOrder.Count > 0 Then
			separator = " ORDER BY "
		End If
		For Each orderAttr In ListOrder
			If orderAttr.OrderAttributeAscending = AscendingOrder Then
				ret = ret & separator & " " & orderAttr.OrderAttributeString
			Else
				ret = ret & separator & " " & orderAttr.OrderAttributeString & " DESC"
			End If
			separator = ", "
		Next
		Return ret
	End Function

	''' <summary>
	''' Must be set before Open to affect the query.
	''' </summary>
	Public Property Filter() As String
		Get
			Return filterCondition
		End Get
		Set(ByVal Value As String)
			filterCondition = Value
			filterString = QueryHelper.AddFilterString(filterCondition)
		End Set
	End Property

	Private Sub Init_order_Project()
		Order = New ArrayList
	End Sub

	Public Shared Function GetAttributeName(ByVal attr As vwProjectCheckDataReader.Attribute) As String
		Return attributeNames(attr)
	End Function

	Protected Sub Cleanup()
#Region " Close and dispose open database objects "
		' The Nothing check covers a Dispose before any Open.
		If Not dsDefault Is Nothing Then dsDefault.Dispose()
#End Region
	End Sub

	''' <summary>
	''' Clears both flags and the query text, then applies the thread-slot transaction rule.
	''' </summary>
	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False

		scmdbuf = ""
		m_WhereString = ""
		' When no transaction was assigned, or it has ended, takes the one stored in the current
		' thread's named slot. If that slot is empty, Transaction stays Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

	''' <summary>
	''' Indexed by the Attribute enum, so the order must match its members.
	''' </summary>
	Private Shared attributeNames() As String = {"TM1.[ProjectID]", "TM1.[ProjectNo]", "TM1.[ProjectName]", "TM1.[ProjectIsActive]"}

	''' <summary>
	''' One sort key: the attribute, its direction, and its column text from attributeNames.
	''' </summary>
	Public Class OrderAttribute
		Public OrderAttributeName As vwProjectCheckDataReader.Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String
		Public Sub New(ByVal orderAttrName As vwProjectCheckDataReader.Attribute, ByVal orderAttrAscending As Boolean)
			OrderAttributeName = orderAttrName
			OrderAttributeAscending = orderAttrAscending
			OrderAttributeString = attributeNames(OrderAttributeName)
		End Sub
		Public Sub New(ByVal orderAttrName As vwProjectCheckDataReader.Attribute)
			OrderAttributeName = orderAttrName
			OrderAttributeAscending = True
			OrderAttributeString = attributeNames(OrderAttributeName)
		End Sub
	End Class

	''' <summary>
	''' Member values 0 to 3 index attributeNames.
	''' </summary>
	Public Enum Attribute
		ProjectID
		ProjectNo
		ProjectName
		ProjectIsActive
	End Enum

End Class
