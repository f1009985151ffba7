Imports System.Configuration
Imports System.Data.Common
Imports System.Resources
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' This class provides a layer between a physical database (for instance SQL Server)
''' and the typed <see cref="vwUserGetByNameExactDataSet"/> dataset class.
''' </summary>
Public Class vwUserGetByNameExactDataAdapter
	Implements IDataAdapter, IvwUserGetByNameExactDataAdapter

	'##################################################
	' region		Private fields
	'##################################################

#Region "Private fields"

	''' <summary>
	''' Typed dataset that receives the rows; each Fill and FillPage points it at the caller's
	''' dataset before executePrivate adds rows to it.
	''' </summary>
	Private vwUserGetByNameExactSet As vwUserGetByNameExactDataSet
	' current transaction used for all the adapter operations
	Private daCurrentTransaction As IDbTransaction

	' The filter condition set as a string
	Private filterCondition As String
	' The filter condition set as part of a WHERE clause in SQL
	Private filterString As String

	' The filter condition set as part of a WHERE clause in SQL for string comparisons
	Private filterStringCond As String

	' The sort order as a string that can be pasted in a SQL ORDER BY clause
	Private orderString As String

	' The reverse sort order as a string that can be pasted in a SQL ORDER BY clause
	Private reverseOrderString As String

	' The sort order as a list of attributes to sort on and a boolean
	Private orderArray As ArrayList

	' This parameters array holds the parameters used by the Fill methods
	Private fillDataParameters() As DbParameter
#End Region

	Private rowUser As vwUserGetByNameExactDataSet.UserRow
	Private m_RecordCount As Integer
	Private m_TopRowCount As Integer
	Private m_UserID As Integer
	Private scmdbuf As String
	Private m_WhereString As String
	Private sWhereSep As String
	Private m__UserIDIsNull As Boolean
	Private m__UserNameIsNull As Boolean
	Private AV8strUser As String

	Private m_UserName As String
	Private dsDefault As DataStore

	Private m_ResourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager
	Private connDefault As ReadWriteConnection
	Private cmUserSelect1 As ReadWriteCommand
	Private UserSelect1 As System.Data.IDataReader
	Private cmUserSelect2 As ReadWriteCommand
	Private UserSelect2 As System.Data.IDataReader
	'##################################################
	' region		Constructor definitions
	'##################################################

#Region "Constructor definitions"

	''' <summary>
	''' This is the default constructor
	''' </summary>
	Public Sub New()
		' The first thing to do is to open a default datastore
		dsDefault = _
			New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		' The order list must exist before GetOrderString runs, because GetOrderString reads
		' ListOrder.Count and would fail on Nothing.
		Init_order_User()

		' The list starts empty, so both strings are "" and the queries carry no ORDER BY
		' until Order is filled.
		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)
	End Sub

#End Region

	'##################################################
	' region		Transaction property
	'##################################################

	''' <summary>
	''' You must set this to the transaction to use for the data adapter operations
	''' </summary>
	''' <remarks>
	''' By default, it is set to the transaction context used for the current execution thread.
	''' Therefore you don't need to set this property for actions inside an IProcess object.
	''' </remarks>
	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal tx As IDbTransaction)
			daCurrentTransaction = tx
		End Set
	End Property

#Region "Order specification property"

	''' <summary>
	''' The Order property is an arraylist containing OrderAttribute objects
	''' </summary>
	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property

	''' <summary>
	''' Computes the SQL equivalent string for the order by clause based on a list of attributes
	''' </summary>
	''' <param name="ListOrder">List of elements of type <see cref="OrderAttribute"/></param>
	''' <param name="AscendingOrder">True for ascending orders, false for descending orders</param>
	''' <returns>A string that can be pasted in a SQL ORDER BY clause</returns>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		' Every element must be an OrderAttribute, or the For Each cast fails at run time.
		Dim orderAttr As OrderAttribute
		Dim res As String = ""
		Dim ordersep As String = ""

		' An empty list returns "", so the caller's query has no ORDER BY at all.
		If ListOrder.Count > 0 Then ordersep = " ORDER BY "
		For Each orderAttr In ListOrder
			' With AscendingOrder False every direction flips, which gives the reverse order.
			' For [UserName asc, UserID desc] and True the result is " ORDER BY
			' TM1.[UserName],  TM1.[UserID] DESC"; with False it is " ORDER BY  TM1.[UserName]
			' DESC,  TM1.[UserID]".
			If orderAttr.OrderAttributeAscending = AscendingOrder Then
				res += ordersep + " " + orderAttr.OrderAttributeString
			Else
				res += ordersep + " " + orderAttr.OrderAttributeString + " DESC"
			End If
			ordersep = ", "
		Next

		Return res
	End Function

#End Region

	'##################################################
	' region		Skeleton for IDataAdapter
	'##################################################

#Region "Skeleton for IDataAdapter"

	' This section is required for IDataAdapter inheritance and should not be modified

	Public Property MissingMappingAction() As System.Data.MissingMappingAction _
				Implements IDataAdapter.MissingMappingAction
		Get
			' Not implemented
			Return System.Data.MissingMappingAction.Passthrough

		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)
			' Not implemented
		End Set
	End Property

	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction _
				Implements IDataAdapter.MissingSchemaAction
		Get
			' Not implemented
			Return System.Data.MissingSchemaAction.Ignore

		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)
			' Not implemented
		End Set
	End Property

	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection _
				Implements IDataAdapter.TableMappings
		Get
			' A new empty collection is built on each call, so mappings added to it are not
			' kept.
			Return New DataTableMappingCollection()
		End Get
	End Property

	''' <summary>
	''' You should use the equivalent method on the DataSet itself
	''' </summary>
	Public Overridable Function FillSchema(ByVal targetDataSet As System.Data.DataSet, _
		ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() _
				Implements IDataAdapter.FillSchema
		' Returns the tables already in the dataset and never reads the database; schemaType
		' is not used.
		Dim tables(targetDataSet.Tables.Count - 1) As DataTable
		targetDataSet.Tables.CopyTo(tables, 0)
		Return tables
	End Function

	''' <summary>
	''' You should use the equivalent method on the DataSet itself
	''' </summary>
	Public Overridable Function Update(ByVal targetDataSet As DataSet) As Integer _
		Implements IDataAdapter.Update

		' This class is a view class and cannot be updated

		Throw New InvalidOperationException()
	End Function

	''' <summary>
	''' The fill Parameters as defined in IDataAdapter
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() _
			Implements IDataAdapter.GetFillParameters
		' The parameter array is built once and cached, and later calls return the same array.
		If fillDataParameters Is Nothing Then
			Dim factory As DbProviderFactory
			factory = DbProviderFactories.GetFactory("System.Data.SqlClient")

			Dim pstrUserName As DbParameter
			pstrUserName = factory.CreateParameter()
			pstrUserName.ParameterName = "strUserName"
			pstrUserName.DbType = DbType.AnsiString
			' Size was not specified explicitly in the stored procedure.
			' Therefore we will not check the size here.
			fillDataParameters = New DbParameter() {pstrUserName}
		End If
		Return fillDataParameters
	End Function

	' This method sets the parameters array with the supplied values
	Private Sub SetFillParameters(ByVal strUserName As String)
		If fillDataParameters Is Nothing Then
			GetFillParameters()
		End If
		fillDataParameters(0).Value = strUserName
	End Sub

#End Region


	'##################################################
	' region		Public method Fill
	'##################################################

#Region "Public method Fill"

	''' <summary>
	'''Main data adapter method to retrieve rows in the datastore scope
	''' and load them into the supplied vwUserGetByNameExactDataSet
	'''<param name="strUserName"> This is a String type parameter.</param>
	'''</summary>
	'''<returns>
	'''On return, the 'targetDataSet' parameter contains the retrieved rows
	'''</returns>
	Public Overridable Function Fill(ByVal targetDataSet As vwUserGetByNameExactDataSet, ByVal strUserName As String) As Integer _
		Implements IvwUserGetByNameExactDataAdapter.Fill
		' Initialize clears the per-call fields and takes the thread's transaction when none
		' is set. It must run before GetReadWriteConnection, which enlists in
		' daCurrentTransaction.
		Initialize()

		' This code enlists the operations in the current transaction
		' and provides access to connections that can be used to retrieve data
		connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

		vwUserGetByNameExactSet = targetDataSet
		SetFillParameters(strUserName)

		' Initialize has just reset AV8strUser to "", so it is set here, after Initialize;
		' executePrivate binds it to @strUserName.
		AV8strUser = strUserName

		' Recomputed on every call so that Order changes made after construction take effect.
		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)

		Try
			' For a Fill
			executePrivate(0, -1)
		Finally
			Cleanup()
		End Try

		' Always returns 0, not the number of rows loaded.
		Return 0
	End Function


	''' <summary>
	'''For serial retrieval purpose, get maxrows starting at startrow and
	''' load them into the supplied vwUserGetByNameExactDataSet
	'''<param name="strUserName"> This is a String type parameter.</param>
	'''</summary>
	'''<returns>
	'''On return, the 'targetDataSet' parameter contains the retrieved rows
	'''</returns>
	Public Overridable Function FillPage(ByVal targetDataSet As vwUserGetByNameExactDataSet, ByVal strUserName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer _
		Implements IvwUserGetByNameExactDataAdapter.FillPage

		Initialize()

		connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

		vwUserGetByNameExactSet = targetDataSet
		SetFillParameters(strUserName)

		AV8strUser = strUserName

		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)

		Try
			executePrivate(startRow, maxRows)
		Finally
			Cleanup()
		End Try

		Return 0
	End Function

	'##################################################
	' region		Public Method GetRecordCount
	'##################################################

	''' <summary>
	'''Main data adapter method to retrieve the number of rows that satisfy
	''' the operation's selection criteria
	'''<param name="strUserName"> This is a String type parameter.</param>
	'''</summary>
	'''<returns>
	''' Number of rows
	'''</returns>
	Public Overridable Function GetRecordCount(ByVal strUserName As String) As Integer _
		Implements IvwUserGetByNameExactDataAdapter.GetRecordCount

		Try
			Initialize()
			SetFillParameters(strUserName)
			Return GetInternalRecordCount(strUserName)
		Finally
			Cleanup()
		End Try

	End Function

	''' <summary>
	''' The count uses only the exact name match; Filter and Order are not applied here.
	''' </summary>
	Private Function GetInternalRecordCount(ByVal strUserName As String) As Integer

		connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

		Dim sWhere As String


		sWhere = " WHERE [UserName] = @strUserName"

		scmdbuf = "SELECT COUNT(*) FROM [User]" + sWhere + "  "

		cmUserSelect1 = connDefault.GetCommand(scmdbuf, False)

		' The parameter is added only when the command has none, so index 0 below is always
		' @strUserName.
		If _
			cmUserSelect1.IDbCommand.Parameters.Count = 0 _
			Then cmUserSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserName", DbType.AnsiString, 50))

		cmUserSelect1.SetParameter(0, strUserName)
		cmUserSelect1.ErrorMask = cmUserSelect1.ErrorMask Or ErrorMask.NoRows
		UserSelect1 = cmUserSelect1.FetchData()

		' A NULL count is read as 0.
		If UserSelect1.IsDBNull(0) Then
			m_RecordCount = 0
		Else
			m_RecordCount = UserSelect1.GetInt32(0)
		End If

		UserSelect1.Close()

		Return m_RecordCount


	End Function


#End Region

	'##################################################
	' region		Public method Fill
	'##################################################

#Region "Public method Fill"

	''' <summary>
	'''Main data adapter method to retrieve rows in the datastore scope
	''' and load them into the supplied vwUserGetByNameExactDataSet
	''' This function can only be used when the Fill operation has no parameters
	'''</summary>
	'''<returns>
	'''On return, the 'targetDataSet' parameter contains the retrieved rows
	'''</returns>
	Public Overridable Function Fill(ByVal targetDataSet As DataSet) As Integer _
		Implements IDataAdapter.Fill, IvwUserGetByNameExactDataAdapter.Fill

		' A typed dataset is filled in place. Any other DataSet gets a fresh typed dataset
		' that is filled and then merged into it.
		vwUserGetByNameExactSet = TryCast(targetDataSet, vwUserGetByNameExactDataSet)
		If vwUserGetByNameExactSet IsNot Nothing Then
			Return Fill(vwUserGetByNameExactSet)
		End If

		vwUserGetByNameExactSet = New vwUserGetByNameExactDataSet()
		Fill(vwUserGetByNameExactSet)
		targetDataSet.Merge(vwUserGetByNameExactSet)
		Return 0
	End Function


	''' <summary>
	'''For serial retrieval purpose, get maxrows starting at startrow and
	''' load them into the supplied vwUserGetByNameExactDataSet
	''' This function can only be used when the Fill operation has no parameters
	'''</summary>
	'''<returns>
	'''On return, the 'targetDataSet' parameter contains the retrieved rows
	'''</returns>
	Public Overridable Function FillPage(ByVal targetDataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer _
		Implements IvwUserGetByNameExactDataAdapter.FillPage

		vwUserGetByNameExactSet = TryCast(targetDataSet, vwUserGetByNameExactDataSet)
		If vwUserGetByNameExactSet IsNot Nothing Then
			Return FillPage(vwUserGetByNameExactSet, startRow, maxRows)
		End If

		vwUserGetByNameExactSet = New vwUserGetByNameExactDataSet()
		FillPage(vwUserGetByNameExactSet, startRow, maxRows)
		targetDataSet.Merge(vwUserGetByNameExactSet)
		Return 0
	End Function

	''' <summary>
	'''Main data adapter method to retrieve rows in the datastore scope
	''' and load them into the supplied vwUserGetByNameExactDataSet
	'''</summary>
	'''<returns>
	'''On return, the 'targetDataSet' parameter contains the retrieved rows
	'''</returns>
	''' <remarks>
	'''This method is for convenience purposes, equivalent to the main fill
	'''method, but does not require the caller to setup the proper CommandParameters
	''' prior to call Fill.
	'''</remarks>
	Public Overridable Function Fill(ByVal targetDataSet As vwUserGetByNameExactDataSet) As Integer _
		Implements IvwUserGetByNameExactDataAdapter.Fill

		' Precondition: the fill parameters must already exist with a Value, set by an earlier
		' name-based Fill or through GetFillParameters. Otherwise this throws
		' ArgumentException, or fails on ToString when the Value is Nothing.
		If Me.fillDataParameters IsNot Nothing Then
			Fill(targetDataSet, Me.fillDataParameters(0).Value.ToString())
		Else
			Throw New ArgumentException()
		End If

		Return 0
	End Function

	''' <summary>
	'''For serial retrieval purpose, get maxrows starting at startrow and
	''' load them into the supplied vwUserGetByNameExactDataSet
	'''</summary>
	'''<returns>
	'''On return, the 'targetDataSet' parameter contains the retrieved rows
	'''</returns>
	''' <remarks>
	'''This method is for convenience purposes, equivalent to the main FillPage
	''' method, but does not require the caller to setup the proper CommandParameters
	''' prior to call Fill.
	'''</remarks>
	Public Overridable Function FillPage(ByVal targetDataSet As vwUserGetByNameExactDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer _
		Implements IvwUserGetByNameExactDataAdapter.FillPage

		' Same precondition as the parameterless Fill above.
		If Me.fillDataParameters IsNot Nothing Then
			FillPage(targetDataSet, Me.fillDataParameters(0).Value.ToString(), startRow, maxRows)
		Else
			Throw New ArgumentException()
		End If

		Return 0
	End Function

#End Region

	'##################################################
	' region		SELECT Method for the vwUserGetByNameExactFill Operation.
	'##################################################

#Region "Select Method for the vwUserGetByNameExact Fill Operation"

	''' <summary>
	''' Three modes. maxRows below 0 loads all rows; maxRows 0 or more with startRow 0 loads TOP
	''' maxRows; any other startRow loads one page through nested NOT IN subqueries.
	''' </summary>
	Public Sub executePrivate( _
		ByVal startRow As Integer, _
		ByVal maxRows As Integer _
		)

		' The Filter text from QueryHelper.AddFilterString goes in as is, right before the
		' name condition. With no Filter set, filterString is Nothing, which VB concatenates
		' as empty.
		m_WhereString = " WHERE " + filterString + "  TM1.[UserName] = @strUserName"


		If maxRows >= 0 Then

			If startRow = 0 Then

				' A startRow of 0 indicates that we are performing a simple Fill operation
				' and we can avoid complex techniques using Max Rows

				' Data selection will be performed using command : SELECT
				scmdbuf = "SELECT TOP " + maxRows.ToString + _
					"  TM1.[UserID], TM1.[UserName] FROM [User] TM1" + _
					m_WhereString + "" + orderString + ""
			Else

				' m_WhereString always starts with " WHERE " here, so sWhereSep is always "
				' AND ".
				If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

				' We want rows startRow+1 to startRow+maxRows
				' First we must retrieve the total count of eligible rows
				' Then we can figure out the exact number of rows to retrieve

				m_RecordCount = GetInternalRecordCount(AV8strUser)

				' Rows left for this page. Example with startRow 20 and maxRows 10: a count of
				' 40 gives 10, a count of 25 gives 5, and a count of 15 gives 0.
				m_TopRowCount = IIf(m_RecordCount >= (startRow + maxRows), maxRows, IIf(m_RecordCount >= startRow, (m_RecordCount - startRow), 0))

				' startRow is at or past the last match, so the target dataset is left
				' unchanged.
				If m_TopRowCount = 0 Then
					Return
				End If

				' The innermost TOP startRow IDs are the rows to skip. The middle query takes
				' the next maxRows IDs, and the outer query returns them in order; startRow 20
				' with maxRows 10 gives rows 21 to 30. Without an Order, TOP has no defined
				' row order in SQL Server, so set Order before paging.
				scmdbuf = _
					"SELECT TM1.[UserID], TM1.[UserName] FROM [User] TM1 WHERE TM1.[UserID] IN " + _
					"( SELECT TOP " + maxRows.ToString + " TM1.[UserID]  FROM [User] TM1" + _
					m_WhereString + "" + sWhereSep + "TM1.[UserID] NOT IN " + _
					"( SELECT TOP " + startRow.ToString + " TM1.[UserID]  FROM [User] TM1" + _
					m_WhereString + "" + orderString + ")" + orderString + ")" + orderString + ""

			End If

		Else

			scmdbuf = "SELECT TM1.[UserID], TM1.[UserName] FROM [User] TM1" + _
				m_WhereString + "" + orderString + " "
		End If

		cmUserSelect2 = connDefault.GetCommand(scmdbuf, False)

		If _
			cmUserSelect2.IDbCommand.Parameters.Count = 0 _
			Then cmUserSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserName", DbType.AnsiString, 50))

		' Bound from AV8strUser, not from the fill parameter array.
		cmUserSelect2.SetParameter(0, AV8strUser)
		cmUserSelect2.ErrorMask = cmUserSelect2.ErrorMask Or ErrorMask.NoRows
		UserSelect2 = cmUserSelect2.FetchData()

		Dim rowNumber As Integer = 0
		' rowNumber starts at 0 and only grows, so a maxRows of -1 never stops the loop early and
		' TOP maxRows still caps it.
		Do While cmUserSelect2.HasMoreRows AndAlso rowNumber <> maxRows
			m_UserID = dsDefault.Db.GetInt32(UserSelect2, 0, m__UserIDIsNull)
			m_UserName = dsDefault.Db.GetString(UserSelect2, 1, m__UserNameIsNull)


			rowUser = vwUserGetByNameExactSet.User.NewUserRow()

			' A NULL column becomes DBNull in the row instead of the default 0 or "".
			rowUser("UserID") = IIf(m__UserIDIsNull, System.Convert.DBNull, m_UserID)


			rowUser("UserName") = IIf(m__UserNameIsNull, System.Convert.DBNull, m_UserName)

			' AcceptChanges leaves each row Unchanged, so the dataset shows loaded rows, not
			' pending inserts.
			AddRowUser()

			rowNumber += 1
			cmUserSelect2.HasMoreRows = UserSelect2.Read()
		Loop

		UserSelect2.Close()

		Cleanup()

	End Sub

	Protected Sub Cleanup()
		' No more commands to execute
		' We can close the default datastore immediatly
		dsDefault.Dispose()
	End Sub

	Private Sub AddRowUser()
		vwUserGetByNameExactSet.User.AddUserRow(rowUser)
		rowUser.AcceptChanges()
	End Sub

#End Region

	'##################################################
	' region		Filter property
	'##################################################

#Region "Filter property"

	''' <summary>
	''' The attribute filter is defined as a string which will be added as is in the where
	''' clause of the query.
	''' Example : (UserId &gt; 10)
	''' </summary>
	Public Property Filter() As String Implements IvwUserGetByNameExactDataAdapter.Filter
		Get
			Return Me.filterCondition
		End Get
		Set(ByVal value As String)
			Me.filterCondition = value
			' The raw text and its SQL form are stored together, so Filter returns exactly
			' what the caller set.
			Me.filterString = QueryHelper.AddFilterString(Me.filterCondition)
		End Set
	End Property

#End Region

	'##################################################
	' region		Order by helpper methods
	'##################################################

#Region "Order by helpper methods"

	' This method is used to initalize the sort specification for a
	Private Sub Init_order_User()
		' An empty list means no ORDER BY clause.
		Me.Order = New ArrayList()
	End Sub

#End Region


	'##################################################
	' region		Attribute enumeration type
	'##################################################

#Region "Attribute enumeration type"

	''' <summary>
	''' You can refer to the attributes of a vwUserGetByNameExact object using the enumeration SampleTrackingSystemDK.vwUserGetByNameExactDataAdapter.Attribute.
	''' </summary>
	''' <remarks>
	''' Items which are internal to the system look like : __ItemName. These are using during code generation and we do not recommend that you rely on
	''' specific code being generated for these items which is subject to change.
	''' </remarks>
	Public Enum Attribute
		''' <summary>
		''' Attribute UserID. This can be referred using the x-path expression : User.UserID.
		''' </summary>
		UserID
		''' <summary>
		''' Attribute UserName. This can be referred using the x-path expression : User.UserName.
		''' </summary>
		UserName
	End Enum

#End Region

	' List of attribute names in attribute string notation
	Private Shared attributeNames As String() = New String(1) {"TM1.[UserID]", "TM1.[UserName]"}

	''' <summary>
	''' Each attribute in the SampleTrackingSystemDK.vwUserGetByNameExactDataAdapter.Attribute enumeration can be translated into an attribute name in string format
	''' </summary>
	Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
		' Example: Attribute.UserName returns "TM1.[UserName]".
		Return attributeNames(CInt(attributeValue))
	End Function

	'-----------------------------------------------------------------------------------------
	' Private Initialization method
	'-----------------------------------------------------------------------------------------
	Private Sub Initialize()
		m_ResourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
		AV8strUser = ""
		scmdbuf = ""
		m_WhereString = ""
		m_RecordCount = 0
		sWhereSep = ""
		m_TopRowCount = 0
		m__UserIDIsNull = False
		m_UserID = 0
		m__UserNameIsNull = False
		m_UserName = ""

		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			' The thread's transaction is used only while none has been set. Once set, it
			' stays for later calls on this instance until it ends.
			Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

	' Internal class used as the type of elements in the ArrayList Order.
	Public Class OrderAttribute
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String


		Public Sub New(ByVal attributeName As Attribute, _
			ByVal isAscending As Boolean)
			Me.OrderAttributeName = attributeName
			Me.OrderAttributeAscending = isAscending
			' The column text is resolved when the object is built, from attributeNames.
			Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
		End Sub


		Public Sub New(ByVal attributeName As Attribute)
			Me.OrderAttributeName = attributeName
			Me.OrderAttributeAscending = True
			Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
		End Sub


	End Class

End Class
