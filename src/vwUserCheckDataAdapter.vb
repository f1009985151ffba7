' Reads the [User] rows whose UserNo and UserIsActive equal two given values into the User table
' of a vwUserCheckDataSet, either all of them or one page. The Fill and FillPage overloads that
' take a string and a boolean follow the same steps. They reset state with Initialize, get a
' connection from the DataStore under the current transaction, store the two values, rebuild the
' ORDER BY text from Order and call executePrivate. executePrivate builds the SQL, copies each row
' into the dataset and calls Cleanup. The overloads that take only a dataset reuse the values held
' in fillDataParameters. Update always throws, so the adapter only reads.
Option Strict Off
Option Explicit On 

Imports Deklarit.Data
Imports System
Imports System.Data
Imports System.Collections
Imports System.Resources
Imports Deklarit.Utils
Imports System.Reflection
Imports System.Data.Common
Imports System.Threading

Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection

Public Class vwUserCheckDataAdapter
   Implements IDataAdapter, IvwUserCheckDataAdapter

   ''' <summary>
   ''' Target dataset, set by each Fill or FillPage call and appended to by AddRowUser.
   ''' </summary>
   Private vwUserCheckSet As vwUserCheckDataSet

   ''' <summary>
   ''' Passed to GetReadWriteConnection; Initialize replaces it from the thread slot when it is
   ''' Nothing or its Connection is Nothing.
   ''' </summary>
   Private daCurrentTransaction As IDbTransaction

   ''' <summary>
   ''' Raw text given to Filter; filterString holds what QueryHelper.AddFilterString made of it and
   ''' is the one placed into the SQL.
   ''' </summary>
   Private filterCondition As String
   Private filterString As String
   Private filterStringCond As String

   ''' <summary>
   ''' orderString keeps each attribute's own direction; reverseOrderString flips every direction.
   ''' Both are rebuilt from orderArray before each fill.
   ''' </summary>
   Private orderString As String
   Private reverseOrderString As String
   ''' <summary>
   ''' OrderAttribute items; starts empty, which makes both order strings empty and leaves the
   ''' queries unsorted.
   ''' </summary>
   Private orderArray As ArrayList

   ''' <summary>
   ''' Built lazily by GetFillParameters. Index 0 holds the UserNo text and index 1 the UserIsActive
   ''' flag; the dataset-only Fill and FillPage overloads read them back from here.
   ''' </summary>
   Private fillDataParameters() As DbParameter

   ''' <summary>
   ''' Row being built in the read loop, shared with AddRowUser.
   ''' </summary>
   Private rowUser As vwUserCheckDataSet.UserRow

#Region "Declarations"

   ''' <summary>
   ''' Total of matching rows from GetInternalRecordCount, used to size a page.
   ''' </summary>
   Private m_RecordCount As Integer
   Private m_TopRowCount As Integer
   Private m_UserID As Integer
   Private scmdbuf As String
   Private m_WhereString As String
   Private sWhereSep As String
   ''' <summary>
   ''' AV8strUser and AV9blnUser carry the filter values from Fill or FillPage into executePrivate
   ''' and the paging count, after Initialize has blanked them.
   ''' </summary>
   Private AV9blnUser As Boolean
   ''' <summary>
   ''' Per-column null flags for the current row; the IIf lines in executePrivate test them to
   ''' decide between DBNull and the value.
   ''' </summary>
   Private m__UserIDIsNull As Boolean
   Private m__UserNoIsNull As Boolean
   Private m__UserNameIsNull As Boolean
   Private m__UserPasswordIsNull As Boolean
   Private m__UserIsActiveIsNull As Boolean
   Private m_UserIsActive As Boolean
   Private AV8strUser As String
   Private m_UserNo As String
   Private m_UserName As String
   Private m_UserPassword As String

   ''' <summary>
   ''' Created once in the constructor for SQL Server; Cleanup disposes it after each fill or count.
   ''' </summary>
   Private dsDefault As Deklarit.Data.DataStore

   Private resourceManager As System.Resources.ResourceManager
   Private resourceManagerTables As System.Resources.ResourceManager

   Private connDefault As ReadWriteConnection

#End Region

   ''' <summary>
   ''' Order starts empty, so both order strings start as empty text.
   ''' </summary>
   Sub New()

      dsDefault = New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
      Init_order_User()
      orderString = GetOrderString(Me.Order, True)
      reverseOrderString = GetOrderString(Me.Order, False)

   End Sub

   Public Property Transaction() As IDbTransaction
      Get
         Return daCurrentTransaction
      End Get
      Set(ByVal Value As IDbTransaction)
         daCurrentTransaction = Value
      End Set
   End Property

#Region "OrderingSupport"

   ''' <summary>
   ''' cmUserSelect1 and UserSelect1 serve the COUNT query; cmUserSelect2 and UserSelect2 below
   ''' serve the row query.
   ''' </summary>
   Private cmUserSelect1 As ReadWriteCommand
   Private UserSelect1 As IDataReader


   Private cmUserSelect2 As ReadWriteCommand
   Private UserSelect2 As IDataReader

   Public Enum Attribute
      UserID
      UserNo
      UserName
      UserPassword
      UserIsActive
   End Enum

   ''' <summary>
   ''' Indexed by the numeric value of Attribute, so the entries must stay in the enum's order.
   ''' </summary>
   Private Shared attributeNames() As String = {
      "TM1.[UserID]", 
      "TM1.[UserNo]", 
      "TM1.[UserName]", 
      "TM1.[UserPassword]", 
      "TM1.[UserIsActive]"}

   Public Property Order() As ArrayList
      Get
         Return orderArray
      End Get
      Set(ByVal Value As ArrayList)
         orderArray = Value
      End Set
   End Property

   ''' <summary>
   ''' One sort key; the column text is looked up from attributeNames when the key is built. The
   ''' one-argument constructor sorts ascending.
   ''' </summary>
   Public Class OrderAttribute
      Public OrderAttributeName As Attribute
      Public OrderAttributeAscending As Boolean
      Public OrderAttributeString As String

      Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
         Me.OrderAttributeName = orderAttributeName
         Me.OrderAttributeAscending = orderAttributeAscending
         Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
      End Sub

      Public Sub New(ByVal orderAttributeName As Attribute)
         Me.OrderAttributeName = orderAttributeName
         Me.OrderAttributeAscending = True
         Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
      End Sub

   End Class

   ''' <summary>
   ''' Returns empty text for an empty list. A Nothing list throws on Count. Example: keys [UserNo
   ''' ascending, UserID descending] with AscendingOrder True give " ORDER BY  TM1.[UserNo],
   ''' TM1.[UserID] DESC"; with False they give " ORDER BY  TM1.[UserNo] DESC,  TM1.[UserID]".
   ''' </summary>
   Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

      Dim sOrder As String = "", strKeyWord As String = ""
      If ListOrder.Count > 0 Then
         strKeyWord = " ORDER BY "
      End If

      ' Order by clause
      Dim oOrder As OrderAttribute
      For Each oOrder In ListOrder

         If AscendingOrder = oOrder.OrderAttributeAscending Then
            sOrder = sOrder + strKeyWord + " " + oOrder.OrderAttributeString
         Else
            sOrder = sOrder + strKeyWord + " " + oOrder.OrderAttributeString + " DESC"
         End If

         strKeyWord = ", "
      Next oOrder

      Return sOrder

   End Function

#End Region

#Region "IDataAdapter Members"

   ''' <summary>
   ''' Always reports Passthrough; values written here are discarded.
   ''' </summary>
   Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
      Get
         Return System.Data.MissingMappingAction.Passthrough
      End Get
      Set(ByVal Value As MissingMappingAction)
         ' do nothing
      End Set
   End Property

   ''' <summary>
   ''' Always reports Ignore; values written here are discarded.
   ''' </summary>
   Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
      Get
         Return System.Data.MissingSchemaAction.Ignore
      End Get
      Set(ByVal Value As MissingSchemaAction)
         ' do nothing
      End Set
   End Property

   ''' <summary>
   ''' A new empty collection on each read, so mappings added to it are not kept.
   ''' </summary>
   Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
      Get
         Return New DataTableMappingCollection()
      End Get
   End Property


   ''' <summary>
   ''' Returns the tables the dataset already has, unchanged; schemaType is not used.
   ''' </summary>
   Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements IDataAdapter.FillSchema

      Dim tabs(dataSet.Tables.Count - 1) As DataTable
      dataSet.Tables.CopyTo(tabs, 0)
      Return tabs

   End Function

   ''' <summary>
   ''' Changes cannot be written back through this adapter.
   ''' </summary>
   Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Update

      Throw New InvalidOperationException()

   End Function
#End Region


   ''' <summary>
   ''' Callers may set Value on the two returned parameters and then call Fill(dataSet) or
   ''' FillPage(dataSet, ...), which parse those values back. The names here carry no @ and are not
   ''' the command parameters.
   ''' </summary>
   Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters

      If fillDataParameters Is Nothing Then
         Dim dbfactory As DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

         Dim strUserNo As DbParameter = dbfactory.CreateParameter
         strUserNo.ParameterName = "strUserNo"
         strUserNo.DbType = DbType.AnsiString


         Dim blnUserIsActive As DbParameter = dbfactory.CreateParameter
         blnUserIsActive.ParameterName = "blnUserIsActive"
         blnUserIsActive.DbType = DbType.Boolean


         fillDataParameters = New DbParameter() {strUserNo, blnUserIsActive}
      End If

      Return fillDataParameters

   End Function

   ''' <summary>
   ''' Creates the buffer first if needed, then stores the two filter values at indexes 0 and 1.
   ''' </summary>
   Private Sub SetFillParameters(ByVal strUserNo As String, ByVal blnUserIsActive As Boolean)

      If fillDataParameters Is Nothing Then
         GetFillParameters()
      End If
      fillDataParameters(0).Value = strUserNo
      fillDataParameters(1).Value = blnUserIsActive

   End Sub


   ' - Fill Overloadings -------------------------------------------

   Public Overridable Function Fill(ByVal dataSet As vwUserCheckDataSet, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As Integer Implements IvwUserCheckDataAdapter.Fill

      ' Returns 0 whatever the number of rows added.
      Initialize()
      connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
      vwUserCheckSet = dataSet
      SetFillParameters(strUserNo, blnUserIsActive)
      ' executePrivate reads these fields, not its own arguments.
      AV8strUser = strUserNo
      AV9blnUser = blnUserIsActive
      ' Recomputed here so that changes made to Order after construction take effect.
      orderString = GetOrderString(Me.Order, True)
      reverseOrderString = GetOrderString(Me.Order, False)
      Try
         ' A maxRows of -1 selects the unpaged query and lets the read loop run to the end.
         executePrivate(0, -1)
      Finally
         ' Runs even when executePrivate throws.
         Cleanup()
      End Try

      Return 0

   End Function

   ' - FillPage Overloadings -------------------------------------------

   Public Overridable Function FillPage(ByVal dataSet As vwUserCheckDataSet, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUserCheckDataAdapter.FillPage

      ' startRow is the number of matching rows to skip and maxRows the page size; for example, 20
      ' and 10 ask for rows 21 to 30.
      Initialize()
      connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
      vwUserCheckSet = dataSet
      SetFillParameters(strUserNo, blnUserIsActive)
      AV8strUser = strUserNo
      AV9blnUser = blnUserIsActive
      orderString = GetOrderString(Me.Order, True)
      reverseOrderString = GetOrderString(Me.Order, False)
      Try
         executePrivate(startRow, maxRows)
      Finally
         Cleanup()
      End Try

      Return 0

   End Function

   '-------------------------------------------------------------------------------------------

   Public Overridable Function GetRecordCount(ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As Integer Implements IvwUserCheckDataAdapter.GetRecordCount

      ' Returns the count directly; Cleanup in Finally runs after it.
      Try
         Initialize()
         SetFillParameters(strUserNo, blnUserIsActive)
         Return GetInternalRecordCount(strUserNo, blnUserIsActive)
      Finally
         Cleanup()
      End Try

   End Function

   ''' <summary>
   ''' Counts with only the two parameter conditions; filterString is not part of this query.
   ''' </summary>
   Private Function GetInternalRecordCount(ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As Integer

      connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
      Dim sWhere As String = " WHERE ([UserNo] = @strUserNo) AND ([UserIsActive] = @blnUserIsActive)"
      scmdbuf = "SELECT COUNT(*) FROM [User]" + sWhere + "  "
      cmUserSelect1 = connDefault.GetCommand(scmdbuf, False)
      ' Adds the two parameters only when the command has none yet, then sets their values by
      ' position.
      If ((cmUserSelect1.IDbCommand.Parameters.Count = 0)) Then
         cmUserSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserNo", DbType.AnsiString, 50))
         cmUserSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnUserIsActive", DbType.Boolean))
      End If
      cmUserSelect1.SetParameter(0, strUserNo)
      cmUserSelect1.SetParameter(1, blnUserIsActive)
      cmUserSelect1.ErrorMask = (cmUserSelect1.ErrorMask Or Deklarit.Data.ErrorMask.NoRows)
      UserSelect1 = cmUserSelect1.FetchData
      ' Maps a null result to 0.
      If UserSelect1.IsDBNull(0) Then
         m_RecordCount = 0
      Else
         m_RecordCount = UserSelect1.GetInt32(0)
      End If
      UserSelect1.Close()
      Return m_RecordCount

   End Function

   ' - Fill interfaces  - forwarding to actual fill functions ---------------------------------------------

   Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer
      ' A typed set is filled directly. Any other DataSet gets a new typed set filled from the
      ' buffered parameters and then merged in, and 0 is returned.
      vwUserCheckSet = TryCast(dataSet, vwUserCheckDataSet)
      If Not vwUserCheckSet Is Nothing Then
         Return Fill(vwUserCheckSet)
      Else
         vwUserCheckSet = New vwUserCheckDataSet
         Fill(vwUserCheckSet)
         dataSet.Merge(vwUserCheckSet)
         Return 0
      End If
   End Function

   ''' <summary>
   ''' IDataAdapter.Fill and the untyped IvwUserCheckDataAdapter.Fill both route to Fill(DataSet).
   ''' </summary>
   Private Overloads Function IDataAdapterFill(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Fill
      Return Fill(dataSet)
   End Function

   Private Overloads Function FillIvwUserCheckDataAdapter(ByVal dataSet As System.Data.DataSet) As Integer Implements IvwUserCheckDataAdapter.Fill
      Return Fill(dataSet)
   End Function

   '-------------------------------------------------------------------------------------------
   Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUserCheckDataAdapter.FillPage
      ' Same typed-or-merge split as Fill(DataSet), for one page.
      vwUserCheckSet = TryCast(dataSet, vwUserCheckDataSet)
      If Not vwUserCheckSet Is Nothing Then
         Return FillPage(vwUserCheckSet, startRow, maxRows)
      Else
         vwUserCheckSet = New vwUserCheckDataSet
         FillPage(vwUserCheckSet, startRow, maxRows)
         dataSet.Merge(vwUserCheckSet)
         Return 0
      End If
   End Function

   ' - IFill Internal Interfaces  - dataSet retrieving parameters from parameters buffer --------------------------------------------

   Public Overridable Function Fill(ByVal dataSet As vwUserCheckDataSet) As Integer Implements IvwUserCheckDataAdapter.Fill
      ' Rebuilds the filter from the buffer; the second value's text must parse as True or False,
      ' or Boolean.Parse throws FormatException.
      If Not fillDataParameters Is Nothing Then
         Fill(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()))
      Else
         ' Raised when no fill parameters were ever created.
         Throw New ArgumentException
      End If
      Return 0
   End Function

   '-------------------------------------------------------------------------------------------

   Public Overridable Function FillPage(ByVal dataSet As vwUserCheckDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUserCheckDataAdapter.FillPage
      If Not fillDataParameters Is Nothing Then
         FillPage(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()), startRow, maxRows)
      Else
         Throw New ArgumentException
      End If
      Return 0
   End Function

	''' <summary>
	''' Picks one of three SELECTs: unpaged when maxRows is negative, TOP maxRows for a page at row
	''' 0, or a nested ID query for later pages.
	''' </summary>
	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

		' filterString sits between WHERE and the parameter conditions, so whatever
		' AddFilterString returns must join onto them. When Filter was never set, it joins as
		' empty text.
		m_WhereString = " WHERE " & filterString & "  (TM1.[UserNo] = @strUserNo) AND (TM1.[UserIsActive] = @blnUserIsActive)"

		' Handling paged reads at database level
		If (maxRows >= 0) Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1" + m_WhereString + "" + orderString + ""
			Else
				' m_WhereString always begins with " WHERE ", so this test never passes and
				' sWhereSep is always " AND ".
				If m_WhereString.TrimEnd(" ") = "" Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				m_RecordCount = GetInternalRecordCount(AV8strUser, AV9blnUser)
				' Example: 25 matching rows, startRow 20 and maxRows 10: 25 < 30 but 25 >= 20, so
				' the value is 5. With 15 rows and startRow 20 it is 0 and nothing is read. Only
				' its zero test is used; the query still asks for maxRows.
				m_TopRowCount = IIf(m_RecordCount >= (startRow + maxRows), maxRows, IIf(m_RecordCount >= startRow, m_RecordCount - startRow, 0))

				' Managing return of 0 rows to reader, in case of fetching a page which do not overlap current data set
				If m_TopRowCount = 0 Then
						' Leaves the dataset unchanged and skips the Cleanup at the end; the
						' caller's Finally still runs Cleanup.
						Exit Sub
				End If

				' The innermost query takes the first startRow IDs in order, the middle one takes
				' the next maxRows IDs not among them, and the outer one loads those rows'
				' columns, sorted again. Any sorting comes only from orderString.
				scmdbuf = "SELECT TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1 WHERE TM1.[UserID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[UserID]  FROM [User] TM1" & m_WhereString & "" + sWhereSep + "TM1.[UserID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[UserID]  FROM [User] TM1" & m_WhereString & "" + orderString + ")" + orderString + ")" + orderString + ""
			End If
		Else
			' No TOP, so every matching row is read.
			scmdbuf = "SELECT TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1" + m_WhereString + "" + orderString + " "
		End If
		cmUserSelect2 = connDefault.GetCommand(scmdbuf, False)
		With cmUserSelect2
			If ((.IDbCommand.Parameters.Count = 0)) Then
				.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserNo", DbType.AnsiString, 50))
				.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnUserIsActive", DbType.Boolean))
			End If
			.SetParameter(0, AV8strUser)
			.SetParameter(1, AV9blnUser)
			' Adds the NoRows flag to the command's existing ErrorMask before fetching.
			.ErrorMask = (.ErrorMask Or Deklarit.Data.ErrorMask.NoRows)
			UserSelect2 = .FetchData()
		End With

		Dim rowNumber As Integer = 0
		' Columns are read before Read is called, so FetchData must leave the reader on the first
		' row with HasMoreRows set. With maxRows -1, rowNumber never equals it and the loop runs to
		' the end.
		While ((cmUserSelect2.HasMoreRows) And (rowNumber <> maxRows))
			' Each read fills the IsNull flag passed with it, which the IIf lines below test.
			m_UserID = dsDefault.Db.GetInt32(UserSelect2, 0, m__UserIDIsNull)
			m_UserNo = dsDefault.Db.GetString(UserSelect2, 1, m__UserNoIsNull)
			m_UserName = dsDefault.Db.GetString(UserSelect2, 2, m__UserNameIsNull)
			m_UserPassword = dsDefault.Db.GetString(UserSelect2, 3, m__UserPasswordIsNull)
			m_UserIsActive = dsDefault.Db.GetBoolean(UserSelect2, 4, m__UserIsActiveIsNull)
			rowUser = vwUserCheckSet.User.NewUserRow
			' Null columns are stored as DBNull rather than as the reset defaults.
			rowUser("UserID") = IIf(m__UserIDIsNull, System.Convert.DBNull, m_UserID)
			rowUser("UserNo") = IIf(m__UserNoIsNull, System.Convert.DBNull, m_UserNo)
			rowUser("UserName") = IIf(m__UserNameIsNull, System.Convert.DBNull, m_UserName)
			rowUser("UserPassword") = IIf(m__UserPasswordIsNull, System.Convert.DBNull, m_UserPassword)
			rowUser("UserIsActive") = IIf(m__UserIsActiveIsNull, System.Convert.DBNull, m_UserIsActive)
			AddRowUser()

			rowNumber = rowNumber + 1
			' The result of Read both advances the reader and ends the loop after the last row.
			cmUserSelect2.HasMoreRows = UserSelect2.Read()
		End While

		UserSelect2.Close()
		' Disposes the DataStore here; Fill and FillPage call Cleanup again in their Finally
		' blocks.
		Cleanup()

	End Sub

	''' <summary>
	''' Called from executePrivate and from the Finally blocks of Fill, FillPage and GetRecordCount.
	''' </summary>
	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

	''' <summary>
	''' AcceptChanges marks each loaded row Unchanged, so the rows do not show up as pending
	''' inserts.
	''' </summary>
	Private Sub AddRowUser()
		vwUserCheckSet.User.AddUserRow(rowUser)
		rowUser.AcceptChanges()
	End Sub

   ''' <summary>
   ''' Setting it rebuilds filterString; only executePrivate's WHERE clause uses it.
   ''' </summary>
   Public Property Filter() As String Implements IvwUserCheckDataAdapter.Filter
      Get
         Return filterCondition
      End Get
      Set(ByVal Value As String)
         filterCondition = Value
         filterString = QueryHelper.AddFilterString(filterCondition)
      End Set
   End Property

   Private Sub Init_order_User()
      Order = New ArrayList
   End Sub

   ''' <summary>
   ''' Gives the column text for an attribute; a value outside the enum throws
   ''' IndexOutOfRangeException.
   ''' </summary>
   Public Shared Function GetAttributeName(ByVal attribute As vwUserCheckDataAdapter.Attribute) As String
      Return attributeNames(attribute)
   End Function

   ''' <summary>
   ''' Resets all per-call state. Because AV8strUser and AV9blnUser are cleared here, callers must
   ''' assign them after calling this method.
   ''' </summary>
   Private Sub Initialize()
      resourceManager = Deklarit.Utils.ResourceManager.Instance
      resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
      AV8strUser = ""
      AV9blnUser = False
      scmdbuf = ""
      m_WhereString = ""
      m_RecordCount = 0
      sWhereSep = ""
      m_TopRowCount = 0
      m__UserIDIsNull = False
      m_UserID = 0
      m__UserNoIsNull = False
      m_UserNo = ""
      m__UserNameIsNull = False
      m_UserName = ""
      m__UserPasswordIsNull = False
      m_UserPassword = ""
      m__UserIsActiveIsNull = False
      m_UserIsActive = False
      ' A transaction taken from the thread slot stays in Transaction until it ends; then the
      ' slot is read again.
      If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
         Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
      End If
   End Sub


End Class
