' Loads rows of the Project table whose ProjectNo and ProjectIsActive equal two given values into
' the Project table of a vwProjectCheckDataSet, and can also count those rows. It can load all
' matching rows at once or one page at a time. Each Fill, FillPage or GetRecordCount call first
' runs Initialize, which resets the per-call fields and may take a transaction from the thread's
' named slot. The call then gets a connection from the DataStore, builds the SQL from the current
' Filter and Order, and finishes by disposing the DataStore through Cleanup. The parameterless
' Fill overloads reuse the values held in the array from GetFillParameters, and Update always
' throws.
Option Explicit On 

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Common
Imports System.Reflection
Imports System.Resources
Imports System.Text
Imports System.Threading

Imports Deklarit.Data
Imports Deklarit.Utils.ResourceManager

''' <summary>
''' Adapter for the vwProjectCheckDataSet dataset.
''' </summary>
Public Class vwProjectCheckDataAdapter
	Implements IDataAdapter
	Implements IvwProjectCheckDataAdapter
	''' <summary>
	''' Target dataset of the current call; executePrivate and AddRowProject add rows to its Project
	''' table.
	''' </summary>
	Private vwProjectCheckSet As vwProjectCheckDataSet
	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	''' <summary>
	''' Form of the Filter text returned by QueryHelper.AddFilterString, inserted right after WHERE
	''' in executePrivate.
	''' </summary>
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList
	''' <summary>
	''' Created once by GetFillParameters and kept for the adapter's lifetime; index 0 is the
	''' project number and index 1 the active flag.
	''' </summary>
	Private fillDataParameters As DbParameter()
	Private rowProject As vwProjectCheckDataSet.ProjectRow
	Private m_RecordCount As Integer
	Private m_TopRowCount As Integer
	Private m_ProjectID As Int32
	Private scmdbuf As String
	Private m_WhereString As String
	Private sWhereSep As String
	''' <summary>
	''' The current call's flag argument, read by executePrivate for binding and for the page count.
	''' </summary>
	Private AV9blnIsAc As Boolean
	''' <summary>
	''' Null flags filled by the DataStore getters for the row being read; they decide whether a
	''' column gets DBNull.
	''' </summary>
	Private m__ProjectIDIsNull As Boolean
	Private m__ProjectNoIsNull As Boolean
	Private m__ProjectNameIsNull As Boolean
	Private m__ProjectIsActiveIsNull As Boolean
	Private m_ProjectIsActive As Boolean
	''' <summary>
	''' The current call's project number argument, read by executePrivate for binding and for the
	''' page count.
	''' </summary>
	Private AV8strProj As String
	Private m_ProjectNo As String
	Private m_ProjectName As String
	Private dsDefault As DataStore
#Region " Data variables for sql, parameters, etc. "
	Private resourceManager As ResourceManager
	Private resourceManagerTables As ResourceManager

	Private connDefault As ReadWriteConnection
	Private cmProjectSelect1 As ReadWriteCommand
	Private ProjectSelect1 As IDataReader
	Private cmProjectSelect2 As ReadWriteCommand
	Private ProjectSelect2 As IDataReader
#End Region

	''' <summary>
	''' Creates a SQL Server DataStore from the configured connection string and the thread slot
	''' name. Order starts empty, so both order strings are empty until sort attributes are added.
	''' </summary>
	Public Sub New()
		MyBase.New()
		dsDefault = New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		Init_order_Project()
		orderString = vwProjectCheckDataAdapter.GetOrderString(Order, True)
		reverseOrderString = vwProjectCheckDataAdapter.GetOrderString(Order, False)
	End Sub


	''' <summary>
	''' When this is Nothing or its connection has ended, Initialize replaces it with the
	''' transaction stored in the current thread's slot before each call.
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
	''' Holds OrderAttribute items. GetOrderString casts each element to OrderAttribute, so any
	''' other element type makes Fill throw. The order strings are rebuilt on every fill, so changes
	''' take effect on the next call.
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
	''' Example: items ProjectNo ascending and ProjectName descending give " ORDER BY
	''' TM1.[ProjectNo],  TM1.[ProjectName] DESC" for True, and " ORDER BY  TM1.[ProjectNo] DESC,
	''' TM1.[ProjectName]" for False.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim orderAttr As vwProjectCheckDataAdapter.OrderAttribute
		Dim ret, separator As String
		ret = ""
		separator = ""
		' With an empty list the separator stays empty and the loop does nothing, so the result is
		' an empty string and the query gets no ORDER BY.
		If ListOrder.Count > 0 Then
			separator = " ORDER BY "
		End If
		For Each orderAttr In ListOrder
			' With AscendingOrder False every direction is flipped: an ascending item gets DESC,
			' and a descending one gets none.
			If orderAttr.OrderAttributeAscending = AscendingOrder Then
				ret = ret & separator & " " & orderAttr.OrderAttributeString
			Else
				ret = ret & separator & " " & orderAttr.OrderAttributeString & " DESC"
			End If
			' After the first item the separator becomes a comma, so the ORDER BY keyword is
			' written only once.
			separator = ", "
		Next
		Return ret
	End Function

	''' <summary>
	''' Always reports Passthrough; assigned values are ignored.
	''' </summary>
	Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			' Get the missing mapping action
			Return MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)
			' Set the missing mapping action. We are using the default CLR implementation of this so no action is required
		End Set
	End Property

	''' <summary>
	''' Always reports Ignore; assigned values are ignored.
	''' </summary>
	Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			' Get the missing schema action
			Return MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)
			' Set the missing schema action. We are using the default CLR implementation of this so no action is required
		End Set
	End Property

	''' <summary>
	''' Returns a new empty collection on each read, so mappings added to it are neither kept nor
	''' used.
	''' </summary>
	ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			' Get the table mappings
			Return New DataTableMappingCollection()
		End Get
	End Property

	''' <summary>
	''' Returns the dataset's existing tables as an array; no schema is read from the database, and
	''' schemaType is ignored.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		Dim dtReturn(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(dtReturn, 0)
		Return dtReturn
	End Function

	''' <summary>
	''' The adapter only reads, so every Update call throws InvalidOperationException.
	''' </summary>
	Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
		Throw New InvalidOperationException
	End Function

	''' <summary>
	''' Creates the two parameters once through the SqlClient provider factory and returns the same
	''' array on later calls. Callers can set their Value fields so the parameterless Fill overloads
	''' have values to use.
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
		If (fillDataParameters Is Nothing) Then
			Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim paramstrProjectNo As DbParameter = factory.CreateParameter()
			paramstrProjectNo.ParameterName = "strProjectNo"
			paramstrProjectNo.DbType = DbType.AnsiString

			Dim paramblnIsActive As DbParameter = factory.CreateParameter()
			paramblnIsActive.ParameterName = "blnIsActive"
			paramblnIsActive.DbType = DbType.Boolean

			fillDataParameters = New DbParameter() {paramstrProjectNo, paramblnIsActive}
		End If

		Return fillDataParameters
	End Function

	''' <summary>
	''' Stores the call's arguments in the cached parameters, so a later Fill(dataSet) without
	''' arguments repeats the last filter values.
	''' </summary>
	Private Sub SetFillParameters(ByVal strProjectNo As String, ByVal blnIsActive As Boolean)
		If (fillDataParameters Is Nothing) Then
			GetFillParameters()
		End If

		fillDataParameters(0).Value = strProjectNo
		fillDataParameters(1).Value = blnIsActive
	End Sub

	''' <summary>
	''' Fills all matching rows; maxRows of -1 makes executePrivate use the unbounded query and read
	''' until the reader ends. Returns 0 whatever the number of rows added.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As vwProjectCheckDataSet, ByVal strProjectNo As String, ByVal blnIsActive As Boolean) As Integer Implements IvwProjectCheckDataAdapter.Fill
		' Initialize must come first: it may set the transaction the connection is taken with, and
		' it resets AV8strProj and AV9blnIsAc, which are assigned below.
		Initialize()
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		vwProjectCheckSet = dataSet
		SetFillParameters(strProjectNo, blnIsActive)
		AV8strProj = strProjectNo
		AV9blnIsAc = blnIsActive

		' Rebuilt here so that Order changes made after construction are used.
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
		Try
			' Method implementation
			executePrivate(0, -1)
		Finally
			' Runs even when the query throws, disposing the DataStore.
			Cleanup()
		End Try

		Return 0
	End Function

	''' <summary>
	''' Same steps as Fill, but passes startRow (counted from 0 in Order's sequence) and maxRows;
	''' returns 0 in every case.
	''' </summary>
	Public Overridable Function FillPage(ByVal dataSet As vwProjectCheckDataSet, ByVal strProjectNo As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectCheckDataAdapter.FillPage
		Initialize()
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		vwProjectCheckSet = dataSet
		SetFillParameters(strProjectNo, blnIsActive)
		AV8strProj = strProjectNo
		AV9blnIsAc = blnIsActive

		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
		Try
			' Page method implementation
			executePrivate(startRow, maxRows)
		Finally
			Cleanup()
		End Try

		Return 0
	End Function

	''' <summary>
	''' Counts matching rows without loading them; the DataStore is disposed afterwards.
	''' </summary>
	Public Overridable Function GetRecordCount(ByVal strProjectNo As String, ByVal blnIsActive As Boolean) As Integer Implements IvwProjectCheckDataAdapter.GetRecordCount
		Try
			Initialize()
			SetFillParameters(strProjectNo, blnIsActive)
			Return GetInternalRecordCount(strProjectNo, blnIsActive)
		Finally
			Cleanup()
		End Try
	End Function

	Private Function GetInternalRecordCount(ByVal strProjectNo As String, ByVal blnIsActive As Boolean) As Integer
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		' GetRecordCount method implementation		
		Dim sbuf As String
		' Only the two fixed conditions are used; the Filter text is not part of this count.
		sbuf = " WHERE ([ProjectNo] = @strProjectNo) AND ([ProjectIsActive] = @blnIsActive)"
		scmdbuf = "SELECT COUNT(*) FROM [Project]" & sbuf & "  "

		cmProjectSelect1 = connDefault.GetCommand(scmdbuf, False)
		' Parameters are added only when the returned command has none; a command that already
		' carries them just gets new values.
		If (cmProjectSelect1.IDbCommand.Parameters.Count = 0) Then
			cmProjectSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectNo", DbType.AnsiString, 50))
			cmProjectSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
		End If
		' Values are bound by position in the order they were added: 0 is the project number and 1
		' the flag.
		cmProjectSelect1.SetParameter(0, strProjectNo)
		cmProjectSelect1.SetParameter(1, blnIsActive)

		cmProjectSelect1.ErrorMask = cmProjectSelect1.ErrorMask Or ErrorMask.NoRows
		ProjectSelect1 = cmProjectSelect1.FetchData()
		' A DBNull count is taken as 0.
		If ProjectSelect1.IsDBNull(0) Then
			m_RecordCount = 0
		Else
			m_RecordCount = ProjectSelect1.GetInt32(0)
		End If
		ProjectSelect1.Close()
		Return m_RecordCount
	End Function

	''' <summary>
	''' A typed dataset is filled directly. Any other DataSet gets a new typed dataset filled and
	''' then merged into it, so it gains the Project table's schema and rows.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Fill, IvwProjectCheckDataAdapter.Fill
		vwProjectCheckSet = TryCast(dataSet, vwProjectCheckDataSet)

		If Not vwProjectCheckSet Is Nothing Then
			Return Fill(vwProjectCheckSet)
		Else
			vwProjectCheckSet = New vwProjectCheckDataSet()
			Fill(vwProjectCheckSet)
			dataSet.Merge(vwProjectCheckSet)
			Return 0
		End If
	End Function

	''' <summary>
	''' Same dispatch as Fill(DataSet), for one page.
	''' </summary>
	Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectCheckDataAdapter.FillPage
		vwProjectCheckSet = TryCast(dataSet, vwProjectCheckDataSet)

		If Not vwProjectCheckSet Is Nothing Then
			Return FillPage(vwProjectCheckSet, startRow, maxRows)
		Else
			vwProjectCheckSet = New vwProjectCheckDataSet()
			FillPage(vwProjectCheckSet, startRow, maxRows)
			dataSet.Merge(vwProjectCheckSet)
			Return 0
		End If
	End Function

	''' <summary>
	''' Reruns the query with the values held in the cached parameters, and throws ArgumentException
	''' when no parameter array exists yet. The flag is rebuilt by parsing its text, so True and
	''' False round-trip.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As vwProjectCheckDataSet) As Integer Implements IvwProjectCheckDataAdapter.Fill
		If Not fillDataParameters Is Nothing Then
			Fill(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()))
		Else
			Throw New ArgumentException
		End If

		Return 0
	End Function

	''' <summary>
	''' Paged form of the parameterless Fill, reading the same cached values.
	''' </summary>
	Public Overridable Function FillPage(ByVal dataSet As vwProjectCheckDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectCheckDataAdapter.FillPage
		If Not fillDataParameters Is Nothing Then
			FillPage(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()), startRow, maxRows)
		Else
			Throw New ArgumentException
		End If

		Return 0
	End Function

	''' <summary>
	''' Builds one of three SELECT statements, binds AV8strProj and AV9blnIsAc, and adds each
	''' returned row to the Project table. A negative maxRows means all rows; otherwise at most
	''' maxRows rows are read.
	''' </summary>
	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim i As Integer

		' filterString sits between WHERE and the fixed conditions; if Filter was never set it is
		' Nothing, which VB concatenates as an empty string.
		m_WhereString = " WHERE " & filterString & "  (TM1.[ProjectNo] = @strProjectNo) AND (TM1.[ProjectIsActive] = @blnIsActive)"

		If maxRows >= 0 Then
			' The first page is a plain TOP maxRows query; with maxRows 0 it returns no rows, and
			' the loop below stops at once.
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectIsActive] FROM [Project] TM1" & m_WhereString & "" & orderString & ""
			Else
				' m_WhereString always starts with WHERE at this point, so the comparison never
				' matches and the separator is AND.
				If String.Compare(m_WhereString.TrimEnd(" ".ToCharArray()), "".TrimEnd(" ".ToCharArray()), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				m_RecordCount = GetInternalRecordCount(AV8strProj, AV9blnIsAc)
				' Example: 25 rows, startRow 20 and maxRows 10 give 25 < 30 and 25 >= 20, so 5
				' rows remain; startRow 30 gives 0, and the method returns without running a
				' query.
				m_TopRowCount = IIf(m_RecordCount >= startRow + maxRows, maxRows, IIf(m_RecordCount >= startRow, m_RecordCount - startRow, 0))
				If m_TopRowCount = 0 Then Return
				' The inner query takes the first startRow IDs in order, the middle one takes the
				' next maxRows IDs not among them, and the outer query loads those rows and sorts
				' them again. For startRow 20 and maxRows 10, these are the 21st to 30th rows.
				scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectIsActive] FROM [Project] TM1 WHERE TM1.[ProjectID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[ProjectID]  FROM [Project] TM1" & m_WhereString & "" & sWhereSep & "TM1.[ProjectID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[ProjectID]  FROM [Project] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
			End If
		Else
			scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectIsActive] FROM [Project] TM1" & m_WhereString & "" & orderString & " "
		End If

		' Parameters are added only to a command that has none; values are then bound by position.
		cmProjectSelect2 = connDefault.GetCommand(scmdbuf, False)
		If (cmProjectSelect2.IDbCommand.Parameters.Count = 0) Then
			cmProjectSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectNo", DbType.AnsiString, 50))
			cmProjectSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
		End If
		cmProjectSelect2.SetParameter(0, AV8strProj)
		cmProjectSelect2.SetParameter(1, AV9blnIsAc)

		cmProjectSelect2.ErrorMask = cmProjectSelect2.ErrorMask Or ErrorMask.NoRows
		ProjectSelect2 = cmProjectSelect2.FetchData()
		i = 0
		' Reads until the reader ends or maxRows rows have been added; with maxRows -1 the count
		' never matches, so all rows are read.
		While cmProjectSelect2.HasMoreRows And i <> maxRows
			' Each getter also fills the matching null flag used below.
			m_ProjectID = dsDefault.Db.GetInt32(ProjectSelect2, 0, m__ProjectIDIsNull)
			m_ProjectNo = dsDefault.Db.GetString(ProjectSelect2, 1, m__ProjectNoIsNull)
			m_ProjectName = dsDefault.Db.GetString(ProjectSelect2, 2, m__ProjectNameIsNull)
			m_ProjectIsActive = dsDefault.Db.GetBoolean(ProjectSelect2, 3, m__ProjectIsActiveIsNull)
			rowProject = vwProjectCheckSet.Project.NewProjectRow
			' IIf returns Object, so the value is boxed; when the null flag is set, DBNull is
			' stored instead.
			rowProject("ProjectID") = IIf(m__ProjectIDIsNull, Convert.DBNull, m_ProjectID)
			rowProject("ProjectNo") = IIf(m__ProjectNoIsNull, Convert.DBNull, m_ProjectNo)
			rowProject("ProjectName") = IIf(m__ProjectNameIsNull, Convert.DBNull, m_ProjectName)
			rowProject("ProjectIsActive") = IIf(m__ProjectIsActiveIsNull, Convert.DBNull, m_ProjectIsActive)
			AddRowProject()
			i = i + 1
			' Advances the reader and records for the loop test whether another row exists.
			cmProjectSelect2.HasMoreRows = ProjectSelect2.Read()
		End While
		ProjectSelect2.Close()
		Cleanup()
	End Sub

	''' <summary>
	''' Disposes the DataStore created in the constructor, which all calls of this adapter share.
	''' </summary>
	Protected Sub Cleanup()
#Region " Close and dispose open database objects "
		dsDefault.Dispose()
#End Region
	End Sub

	''' <summary>
	''' AcceptChanges marks the new row Unchanged, so change tracking does not see loaded rows as
	''' pending inserts.
	''' </summary>
	Private Sub AddRowProject()
		vwProjectCheckSet.Project.AddProjectRow(rowProject)
		rowProject.AcceptChanges()
	End Sub

	''' <summary>
	''' Keeps the raw condition and its converted form; only the converted form goes into the SQL of
	''' executePrivate.
	''' </summary>
	Public Property Filter() As String Implements IvwProjectCheckDataAdapter.Filter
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

	''' <summary>
	''' Returns the column expression used in the SQL; the enum value indexes attributeNames.
	''' </summary>
	Public Shared Function GetAttributeName(ByVal attr As vwProjectCheckDataAdapter.Attribute) As String
		Return attributeNames(attr)
	End Function

	''' <summary>
	''' Initializes the class
	''' </summary>
	''' <remarks>
	''' Internal procedure which creates and initializes resource managers.
	''' </remarks>
	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New ResourceManager("Tables", Assembly.GetExecutingAssembly())

		' Clears the arguments, query text, counters, and the last row's values and null flags so
		' nothing carries over from an earlier call.
		AV8strProj = ""
		AV9blnIsAc = False
		scmdbuf = ""
		m_WhereString = ""
		m_RecordCount = 0
		sWhereSep = ""
		m_TopRowCount = 0
		m__ProjectIDIsNull = False
		m_ProjectID = 0
		m__ProjectNoIsNull = False
		m_ProjectNo = ""
		m__ProjectNameIsNull = False
		m_ProjectName = ""
		m__ProjectIsActiveIsNull = False
		m_ProjectIsActive = False

		' When no transaction was assigned, or it has ended, takes the one stored in the current
		' thread's named slot. If that slot is empty, Transaction stays Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

	''' <summary>
	''' Column expressions indexed by the Attribute enum, so their order must match the enum's
	''' member order; TM1 is the alias every query uses.
	''' </summary>
	Private Shared attributeNames() As String = {"TM1.[ProjectID]", "TM1.[ProjectNo]", "TM1.[ProjectName]", "TM1.[ProjectIsActive]"}

	''' <summary>
	''' One sort key for Order: the attribute, its direction, and its column text, looked up in
	''' attributeNames when the key is created.
	''' </summary>
	Public Class OrderAttribute
		Public OrderAttributeName As vwProjectCheckDataAdapter.Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String
		Public Sub New(ByVal orderAttrName As vwProjectCheckDataAdapter.Attribute, ByVal orderAttrAscending As Boolean)
			OrderAttributeName = orderAttrName
			OrderAttributeAscending = orderAttrAscending
			OrderAttributeString = attributeNames(OrderAttributeName)
		End Sub
		''' <summary>
		''' Creates an ascending sort key.
		''' </summary>
		Public Sub New(ByVal orderAttrName As vwProjectCheckDataAdapter.Attribute)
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
