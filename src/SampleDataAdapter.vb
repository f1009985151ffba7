' Moves rows of the Sample table between a SQL Server database and a typed SampleDataSet, through
' both IDataAdapter and ISampleDataAdapter. Each public operation rebuilds its working state with
' InitializeMembers, gets a connection tied to the current transaction, works through the shared
' rowSample cursor row, and ends with Cleanup, which disposes the data store. Reads build a SELECT
' in a Scan method, which can be paged with TOP or ROW_NUMBER, and LoadDataSample then copies each
' reader row into a fresh row and adds it to the table. Update saves every changed row inside one
' transaction. For each row, ReadRowSample captures the original values, a concurrency check
' re-reads the row under UPDLOCK, and then an INSERT, UPDATE or DELETE runs between the
' SampleUpdating and SampleUpdated events. Any exception rolls the whole batch back.
Option Strict On
Option Explicit On 
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Threading
Imports Deklarit.Utils
Imports DeklaritDB = Deklarit.Data

''' <summary>
''' The adapter keeps per-call state in fields: the cursor row, the readers, the mode flags and the
''' captured originals. One instance should therefore run one operation at a time, and each public
''' method resets those fields before it starts.
''' </summary>
Public Class SampleDataAdapter
	Implements System.Data.IDataAdapter, ISampleDataAdapter
	' generic stuff
	Private SampleSet As SampleDataSet
	''' <summary>
	''' Backing field of Transaction. Initialize may also fill it from the thread's transaction
	''' slot, so it can become non-Nothing without a caller ever setting it.
	''' </summary>
	Dim daCurrentTransaction As System.Data.IDbTransaction
	''' <summary>
	''' The single row that every private method reads and writes. During reads it is a detached new
	''' row that is filled from the reader and then added to the table. During Update it is the For
	''' Each variable, and for deleted rows it is replaced by a copy of the original values.
	''' </summary>
	Dim rowSample As SampleDataSet.SampleRow
	''' <summary>
	''' Created lazily by GetFillParameters. Once it is non-Nothing, Fill(SampleDataSet) loads only
	''' the row whose SampleID is held in its first element, instead of the whole table.
	''' </summary>
	Dim fillDataParameters() As System.Data.Common.DbParameter
	''' <summary>
	''' Set to 1 when the current reader row or key lookup produced data and to 0 otherwise;
	''' FillBySampleID turns it into its Boolean result.
	''' </summary>
	Dim RcdFound1 As Short
	''' <summary>
	''' Only ever set to 0 here, by Initialize and EndLevelSample.
	''' </summary>
	Dim IsModified As Short
	' temporary variables
	Dim recordCount As Integer
	''' <summary>
	''' SQL text built by the Scan methods; its shape depends on startRow and maxRows.
	''' </summary>
	Dim scmdbuf As String
	''' <summary>
	''' Filter text placed after the FROM clause. It is empty for the full-table scan and holds a
	''' parameterised WHERE for the keyed scans.
	''' </summary>
	Dim m_WhereString As String
	''' <summary>
	''' Sixteen columns in a fixed order, which ScanLoadSample reads by ordinal 0 to 15. Adding or
	''' reordering a column here needs the same change to the ordinals there. In the ROW_NUMBER
	''' query, DK_PAGENUM comes after these columns, so it is never read.
	''' </summary>
	Private ReadOnly m_SelectString1 As String = "TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], TM1.[SampleCustomField1], TM1.[SampleCustomField2], TM1.[SampleCustomField3], TM1.[SampleCustomField4], TM1.[SampleCustomField5], TM1.[IsActive], TM1.[ProjectID], TM1.[UserID], TM1.[SampleParentID] AS SampleParentID"
	''' <summary>
	''' True while the row being saved was Deleted in the dataset; Update uses it to call Delete
	''' instead of UpdateSample.
	''' </summary>
	Dim _Gxremove As Boolean
	''' <summary>
	''' Initialize resets it, and CheckOptimisticConcurrencySample clears it again before its first
	''' comparison.
	''' </summary>
	Dim rowChanged As Boolean

	''' <summary>
	''' Contains the run time context based on which the adapter is executing
	''' </summary>
	''' <remarks></remarks>
	Dim dsDefault As DeklaritDB.DataStore

	''' <summary>
	''' Contains the messages of the respective language
	''' </summary>
	''' <remarks></remarks>
	Dim messageResourceManager As System.Resources.ResourceManager

	''' <summary>
	''' Contains table names from Tables.resx resource file of the
	''' respective language
	''' </summary>
	''' <remarks></remarks>
	Dim resourceManagerTables As System.Resources.ResourceManager

#Region "Sql Connection and Sql Command Members"
	''' <summary>
	''' Database connection
	''' </summary>
	''' <remarks></remarks>
	Dim connDefault As DeklaritDB.ReadWriteConnection

	''' <summary>
	''' Database command- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim cmSampleSelect1 As DeklaritDB.ReadWriteCommand

	''' <summary>
	''' Reader- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim SampleSelect1 As IDataReader

	''' <summary>
	''' Database command- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim cmSampleSelect2 As DeklaritDB.ReadWriteCommand

	''' <summary>
	''' Reader- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim SampleSelect2 As IDataReader

	''' <summary>
	''' Database command- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim cmSampleSelect3 As DeklaritDB.ReadWriteCommand

	''' <summary>
	''' Reader- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim SampleSelect3 As IDataReader

	''' <summary>
	''' Database command- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim cmSampleSelect4 As DeklaritDB.ReadWriteCommand

	''' <summary>
	''' Reader- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim SampleSelect4 As IDataReader

	''' <summary>
	''' Database command- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim cmSampleSelect9 As DeklaritDB.ReadWriteCommand

	''' <summary>
	''' Reader- used for SELECT statements
	''' </summary>
	''' <remarks></remarks>
	Dim SampleSelect9 As IDataReader

	''' <summary>
	''' Statement type of the row currently processed
	''' </summary>
	''' <remarks></remarks>
	Dim Gx_mode As System.Data.StatementType

	''' <summary>
	''' Saved statement type of the row currently processed
	''' </summary>
	''' <remarks></remarks>
	Dim sMode1 As System.Data.StatementType

#End Region

	' Members used for optimistic concurrency
	Private m__SampleNoOriginal As Object
	''' <summary>
	''' Together with m__SampleNoOriginal, these hold a changed row's values as they were when it
	''' was loaded, or the current values for an added row. ReadRowSample fills them, and
	''' CheckOptimisticConcurrencySample compares them with the locked database row.
	''' </summary>
	Private m__SampleNameOriginal As Object
	Private m__SampleBarCodeOriginal As Object
	Private m__SampleDateOriginal As Object
	Private m__SampleLocationOriginal As Object
	Private m__SampleNotesOriginal As Object
	Private m__SampleCustomField1Original As Object
	Private m__SampleCustomField2Original As Object
	Private m__SampleCustomField3Original As Object
	Private m__SampleCustomField4Original As Object
	Private m__SampleCustomField5Original As Object
	Private m__IsActiveOriginal As Object
	Private m__ProjectIDOriginal As Object
	Private m__UserIDOriginal As Object
	Private m__SampleParentIDOriginal As Object

	''' <summary>
	''' Initializes all common data tier objects
	''' </summary>
	''' <remarks></remarks>
	Private Sub InitializeMembers()
		' Order matters: first an empty typed set, then Initialize, which may pick up the thread's
		' transaction, and then a new data store. Cleanup disposes that store at the end of every
		' public operation, so each operation must begin here.
		SampleSet = New SampleDataSet
		Me.Initialize()
		' The data store is built from the SqlClient provider name, Configuration.ConnectionString
		' and the same thread slot name that Initialize reads the transaction from.
		dsDefault = New DeklaritDB.DataStore(New Deklarit.Data.SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub

	''' <summary>
	''' Property Transaction- Gets or sets the transaction for the data adapter
	''' </summary>
	''' <remarks></remarks>
	Public Property Transaction() As System.Data.IDbTransaction
		Get
			' Every operation passes this value to GetReadWriteConnection, so setting it before a
			' call makes the adapter run inside that transaction.
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As System.Data.IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property

	''' <summary>
	''' Gets how missing DataTables are handled when fetching data into a DataTable
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			' Always reports Passthrough; the setter discards what it is given.
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)

		End Set
	End Property

	''' <summary>
	''' Gets how missing tables and columns are handled when fetching data into a DataSet
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			' Always reports Ignore; the setter discards what it is given.
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)

		End Set
	End Property

	''' <summary>
	''' Gets a collection that provides the master mapping between a source table and a DataTable
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			' Each get returns a new empty collection, so mappings added to it are neither kept
			' nor used.
			Return New System.Data.Common.DataTableMappingCollection()
		End Get
	End Property

	''' <summary>
	''' Configures the schema of the specified DataTable based on 
	''' the specified SchemaType 
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="schemaType"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Function FillSchema(ByVal dataSet As Data.DataSet, _
	 ByVal schemaType As Data.SchemaType) As Data.DataTable() Implements Data.IDataAdapter.FillSchema
		' The schema is not changed and schemaType is ignored; the dataset's existing tables are
		' only copied out. With two tables the array's upper bound is 1; with none it is -1, which
		' gives an empty array.
		Dim tables(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(tables, 0)
		Return tables
	End Function

	''' <summary>
	''' Loads the Sample row identified by the SampleID of the record
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="dataRecord"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function Fill(ByVal dataSet As SampleDataSet, ByVal dataRecord As System.Data.IDataRecord) As Integer
		' CLng converts the record's SampleID. A DBNull value makes CLng throw
		' InvalidCastException before any query runs.
		Return Fill(dataSet, CLng(dataRecord("SampleID")))
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As SampleDataSet, ByVal dataRecord As System.Data.DataRow) As Integer
		' Same path as the IDataRecord overload, but it reads the current version of the DataRow's
		' SampleID column.
		Return Fill(dataSet, CLng(dataRecord("SampleID")))
	End Function

	''' <summary>
	''' Loads the Sample row with the given SampleID
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="sampleID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function Fill(ByVal dataSet As SampleDataSet, ByVal sampleID As Long) As Integer Implements ISampleDataAdapter.Fill
		' A missing row becomes SampleNotFoundException, with text from the "inex" resource
		' formatted with the localized table name. A found row returns 0, as every Fill overload
		' here does.
		If Not FillBySampleID(dataSet, sampleID) Then
			Throw New SampleNotFoundException(String.Format(Globalization.CultureInfo.InvariantCulture, messageResourceManager.GetString("inex"), _
			 resourceManagerTables.GetString("Sample")))
		End If
		Return 0
	End Function

	''' <summary>
	''' Fills the <see cref="SampleDataSet"/> with all Sample rows, or with the row given by the fill parameters when they are set.
	''' </summary>
	''' <param name="dataSet">the <see cref="SampleDataSet"/> to fill</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function Fill(ByVal dataSet As SampleDataSet) As Integer Implements ISampleDataAdapter.Fill
		' The parameter's Value must be set and its text must parse as a Long. For example, a
		' Value of 15 becomes "15" and then 15L, and only that row is loaded.
		If Not (Me.fillDataParameters Is Nothing) Then
			Fill(dataSet, Long.Parse(Me.fillDataParameters(0).Value.ToString()))
		Else
			Try
				' Reset member variables for optimistic concurrency
				Me.InitializeMembers()

				' LoadChildSample(0, -1) below means no TOP and no row limit, so every Sample row
				' is loaded in SampleID order.
				connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)

				' set the dataset
				SampleSet = dataSet

				LoadChildSample(0, -1)

				' Commit changes in the dataset
				dataSet.AcceptChanges()
			Finally
				' Cleanup runs in Finally, so the data store is disposed even when loading fails.
				Me.Cleanup()
			End Try
		End If
		Return 0
	End Function

	''' <summary>
	''' Select data using Primary Key
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="sampleID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function FillBySampleID(ByVal dataSet As SampleDataSet, ByVal sampleID As Long) As Boolean Implements ISampleDataAdapter.FillBySampleID
		Me.InitializeMembers()
		' The connection is taken before the Try block, so a failure here skips Cleanup.
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		SampleSet = dataSet

		' Create a new DataRow
		rowSample = SampleSet.Sample.NewSampleRow

		' Populate input fields
		rowSample.SampleID = sampleID

		' The new row only supplies SampleID as the query parameter. It is added to the table only
		' if the scan finds a matching row and overwrites its fields.
		Try
			LoadBySampleID(0, -1)

			' Commit changes
			dataSet.AcceptChanges()
		Finally
			Me.Cleanup()
		End Try
		' LoadDataSample leaves RcdFound1 at 1 when at least one row was loaded.
		If (RcdFound1 = 0) Then
			Return False
		End If
		Return True
	End Function

	''' <summary>
	''' Select data using criterion UserID
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="userID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function FillByUserID(ByVal dataSet As SampleDataSet, ByVal userID As Integer) As Integer Implements ISampleDataAdapter.FillByUserID
		Me.InitializeMembers()
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		SampleSet = dataSet

		' Create a new DataRow
		rowSample = SampleSet.Sample.NewSampleRow

		' Populate input fields
		rowSample.UserID = userID

		Try
			' A maxRows of -1 loads every row for the user, ordered by SampleID.
			LoadByUserID(0, -1)

			' Commit changes
			dataSet.AcceptChanges()
		Finally
			Me.Cleanup()
		End Try
		Return 0
	End Function

	''' <summary>
	''' Browse through the Sample table by UserID
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="userID"></param>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function FillPageByUserID(ByVal dataSet As SampleDataSet, ByVal userID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements ISampleDataAdapter.FillPageByUserID
		Me.InitializeMembers()
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		SampleSet = dataSet

		' Create a new DataRow
		rowSample = SampleSet.Sample.NewSampleRow

		' Populate input fields
		rowSample.UserID = userID

		Try
			' startRow is the number of matching rows to skip and maxRows is the page size. For
			' example, startRow 20 with maxRows 10 loads matches 21 to 30 in SampleID order.
			LoadByUserID(startRow, maxRows)

			' Commit changes
			dataSet.AcceptChanges()
		Finally
			Me.Cleanup()
		End Try
		Return 0
	End Function

	''' <summary>
	''' Returns the record count based on UserID
	''' </summary>
	''' <param name="userID"></param>
	''' <returns>number of records</returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function GetRecordCountByUserID(ByVal userID As Integer) As Integer Implements ISampleDataAdapter.GetRecordCountByUserID
		Try
			Me.InitializeMembers()
			' InitializeMembers sits inside Try, so Cleanup runs after the count whether or not it
			' succeeds.
			Return GetInternalRecordCountByUserID(userID)
		Finally
			Me.Cleanup()
		End Try
	End Function

	''' <summary>
	''' Produces record extract based on UserID
	''' </summary>
	''' <param name="userID"></param>
	''' <returns>record count</returns>
	''' <remarks></remarks>
	Private Overloads Function GetInternalRecordCountByUserID(ByVal userID As Integer) As Integer
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		' With NOLOCK the count can include uncommitted rows of other transactions, so it may not
		' match a page loaded afterwards.
		cmSampleSelect1 = connDefault.GetCommand("SELECT COUNT(*) FROM [Sample] WITH (NOLOCK) WHERE [UserID] = @UserID ", False)
		' Parameters are added only when the command has none, so a command handed back again by
		' GetCommand keeps its single parameter and index 0 stays valid.
		If cmSampleSelect1.IDbCommand.Parameters.Count = 0 Then
			cmSampleSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
		End If
		cmSampleSelect1.SetParameter(0, userID)
		SampleSelect1 = cmSampleSelect1.FetchData
		' A DBNull result counts as zero; otherwise the COUNT value is read as a 32-bit integer.
		If SampleSelect1.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = SampleSelect1.GetInt32(0)
		End If
		' The reader is closed before returning, so the connection is free for Cleanup.
		SampleSelect1.Close()
		Return recordCount
	End Function

	''' <summary>
	''' Select data using criterion ProjectID
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="projectID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function FillByProjectID(ByVal dataSet As SampleDataSet, ByVal projectID As Integer) As Integer Implements ISampleDataAdapter.FillByProjectID
		Me.InitializeMembers()
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		SampleSet = dataSet

		' Create a new DataRow
		rowSample = SampleSet.Sample.NewSampleRow

		' Populate input fields
		rowSample.ProjectID = projectID

		Try
			' Like FillByUserID, but the scan filters on ProjectID and loads every match.
			LoadByProjectID(0, -1)

			' Commit changes
			dataSet.AcceptChanges()
		Finally
			Me.Cleanup()
		End Try
		Return 0
	End Function

	''' <summary>
	''' Browse through the Sample table by ProjectID
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="projectID"></param>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function FillPageByProjectID(ByVal dataSet As SampleDataSet, ByVal projectID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements ISampleDataAdapter.FillPageByProjectID
		Me.InitializeMembers()
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		SampleSet = dataSet

		' Create a new DataRow
		rowSample = SampleSet.Sample.NewSampleRow

		' Populate input fields
		rowSample.ProjectID = projectID

		Try
			' Same paging as FillPageByUserID. For example, startRow 0 with maxRows 5 gives a TOP
			' 5 query ordered by SampleID.
			LoadByProjectID(startRow, maxRows)

			' Commit changes
			dataSet.AcceptChanges()
		Finally
			Me.Cleanup()
		End Try
		Return 0
	End Function

	''' <summary>
	''' Returns the record count based on ProjectID
	''' </summary>
	''' <param name="projectID"></param>
	''' <returns>number of records</returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function GetRecordCountByProjectID(ByVal projectID As Integer) As Integer Implements ISampleDataAdapter.GetRecordCountByProjectID
		Try
			Me.InitializeMembers()
			Return GetInternalRecordCountByProjectID(projectID)
		Finally
			Me.Cleanup()
		End Try
	End Function

	''' <summary>
	''' Produces record extract based on ProjectID
	''' </summary>
	''' <param name="projectID"></param>
	''' <returns>record count</returns>
	''' <remarks></remarks>
	Private Overloads Function GetInternalRecordCountByProjectID(ByVal projectID As Integer) As Integer
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		' The same COUNT(*) pattern as the UserID count, filtered on ProjectID with an Int32
		' parameter.
		cmSampleSelect2 = connDefault.GetCommand("SELECT COUNT(*) FROM [Sample] WITH (NOLOCK) WHERE [ProjectID] = @ProjectID ", False)
		If cmSampleSelect2.IDbCommand.Parameters.Count = 0 Then
			cmSampleSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
		End If
		cmSampleSelect2.SetParameter(0, projectID)
		SampleSelect2 = cmSampleSelect2.FetchData
		If SampleSelect2.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = SampleSelect2.GetInt32(0)
		End If
		SampleSelect2.Close()
		Return recordCount
	End Function

	''' <summary>
	''' Select data using criterion SampleParentID
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="sampleParentID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function FillBySampleParentID(ByVal dataSet As SampleDataSet, ByVal sampleParentID As Long) As Integer Implements ISampleDataAdapter.FillBySampleParentID
		Me.InitializeMembers()
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		SampleSet = dataSet

		' Create a new DataRow
		rowSample = SampleSet.Sample.NewSampleRow

		' Populate input fields
		rowSample.SampleParentID = sampleParentID

		Try
			' Loads every Sample whose SampleParentID equals the given value, so it loads the
			' direct children of one sample.
			LoadBySampleParentID(0, -1)

			' Commit changes
			dataSet.AcceptChanges()
		Finally
			Me.Cleanup()
		End Try
		Return 0
	End Function

	''' <summary>
	''' Browse through the Sample table by SampleParentID
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="sampleParentID"></param>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function FillPageBySampleParentID(ByVal dataSet As SampleDataSet, ByVal sampleParentID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements ISampleDataAdapter.FillPageBySampleParentID
		Me.InitializeMembers()
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		SampleSet = dataSet

		' Create a new DataRow
		rowSample = SampleSet.Sample.NewSampleRow

		' Populate input fields
		rowSample.SampleParentID = sampleParentID

		Try
			LoadBySampleParentID(startRow, maxRows)

			' Commit changes
			dataSet.AcceptChanges()
		Finally
			Me.Cleanup()
		End Try
		Return 0
	End Function

	''' <summary>
	''' Returns the record count based on SampleParentID
	''' </summary>
	''' <param name="sampleParentID"></param>
	''' <returns>number of records</returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function GetRecordCountBySampleParentID(ByVal sampleParentID As Long) As Integer Implements ISampleDataAdapter.GetRecordCountBySampleParentID
		Try
			Me.InitializeMembers()
			Return GetInternalRecordCountBySampleParentID(sampleParentID)
		Finally
			Me.Cleanup()
		End Try
	End Function

	''' <summary>
	''' Produces record extract based on SampleParentID
	''' </summary>
	''' <param name="sampleParentID"></param>
	''' <returns>record count</returns>
	''' <remarks></remarks>
	Private Overloads Function GetInternalRecordCountBySampleParentID(ByVal sampleParentID As Long) As Integer
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		cmSampleSelect3 = connDefault.GetCommand("SELECT COUNT(*) FROM [Sample] WITH (NOLOCK) WHERE [SampleParentID] = @SampleParentID ", False)
		If cmSampleSelect3.IDbCommand.Parameters.Count = 0 Then
			' SampleParentID is bound as Int64 to match SampleID, which is the column it refers
			' to.
			cmSampleSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleParentID", DbType.Int64))
		End If
		cmSampleSelect3.SetParameter(0, sampleParentID)
		SampleSelect3 = cmSampleSelect3.FetchData
		If SampleSelect3.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = SampleSelect3.GetInt32(0)
		End If
		SampleSelect3.Close()
		Return recordCount
	End Function

	''' <summary>
	''' Loads data into a live dataset from the database.
	''' </summary>
	''' <param name="dataSet"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements Data.IDataAdapter.Fill, ISampleDataAdapter.Fill
		' TryCast gives Nothing for any other DataSet type. Because SampleSet is declared as
		' SampleDataSet, the call below resolves to the typed overload rather than back to this
		' method.
		SampleSet = TryCast(dataSet, SampleDataSet)
		If Not (SampleSet Is Nothing) Then
			Return Fill(SampleSet)
		Else
			' For an untyped dataset, the rows are loaded into a private typed set and then merged
			' into the caller's set.
			SampleSet = New SampleDataSet
			Fill(SampleSet)
			dataSet.Merge(SampleSet)
		End If
		Return 0
	End Function

	''' <summary>
	''' Browse through the Sample table
	''' </summary>
	''' <param name="dataSet"></param>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Function FillPage(ByVal dataSet As SampleDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements ISampleDataAdapter.FillPage
		Me.InitializeMembers()
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		SampleSet = dataSet

		Try
			' Pages through the whole table in SampleID order, with the same startRow and maxRows
			' rules as the keyed pages.
			LoadChildSample(startRow, maxRows)

			' Commit changes
			dataSet.AcceptChanges()
		Finally
			Me.Cleanup()
		End Try
		Return 0
	End Function

	''' <summary>
	''' Returns the record count
	''' </summary>
	''' <returns>number of records</returns>
	''' <remarks></remarks>
	Public Overridable Function GetRecordCount() As Integer Implements ISampleDataAdapter.GetRecordCount
		Try
			Me.InitializeMembers()
			Return GetInternalRecordCount()
		Finally
			Me.Cleanup()
		End Try
	End Function

	''' <summary>
	''' Produces record extract
	''' </summary>
	''' <returns>record count</returns>
	''' <remarks></remarks>
	Private Function GetInternalRecordCount() As Integer
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		' Counts the whole table without a filter and with no parameters to bind.
		cmSampleSelect4 = connDefault.GetCommand("SELECT COUNT(*) FROM [Sample] WITH (NOLOCK) ", False)
		SampleSelect4 = cmSampleSelect4.FetchData
		If SampleSelect4.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = SampleSelect4.GetInt32(0)
		End If
		SampleSelect4.Close()
		Return recordCount
	End Function

	''' <summary>
	''' Returns parameters used for filling the data adapter
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements Data.IDataAdapter.GetFillParameters
		' The array is created once and the same instance is returned afterwards, so a caller can
		' set Value on element 0 and then call Fill to load a single row.
		If Me.fillDataParameters Is Nothing Then
			Dim factory As System.Data.Common.DbProviderFactory
			' GetFactory throws ArgumentException when the SqlClient provider is not registered.
			factory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim dataParameter As System.Data.Common.DbParameter
			dataParameter = factory.CreateParameter
			dataParameter.ParameterName = "SampleID"
			dataParameter.DbType = System.Data.DbType.Int64
			Me.fillDataParameters = New System.Data.Common.DbParameter() {dataParameter}
		End If
		Return Me.fillDataParameters
	End Function

	''' <summary>
	''' Calls the respective INSERT, UPDATE, or DELETE statement for each inserted, updated, or deleted row
	''' </summary>
	''' <param name="dataSet"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overridable Overloads Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update, ISampleDataAdapter.Update
		' CType throws InvalidCastException for a DataSet of another type. A Nothing argument
		' passes through as Nothing and reaches the ArgumentException branch below.
		Me.InitializeMembers()
		SampleSet = CType(dataSet, SampleDataSet)
		connDefault = dsDefault.GetReadWriteConnection(Me.Transaction)
		If Not (SampleSet Is Nothing) Then
			Try
				' A single transaction covers all rows, so one failing row undoes the rows saved
				' before it.
				connDefault.BeginTransaction()

				' Process all Sample rows.
				For Each rowSample In SampleSet.Sample
					' it's possible that some rows processed have already been deleted
					' via a cascaded or restricted relationship
					If Deklarit.Data.Helpers.IsRowChanged(rowSample) Then
						' ReadRowSample must run before the branch: it sets Gx_mode and _Gxremove,
						' captures the originals, and for deleted rows swaps rowSample.
						ReadRowSample()
						' Added rows are inserted, rows read as Deleted go to Delete, and every
						' other changed row goes to UpdateSample.
						If rowSample.RowState = DataRowState.Added Then
							Me.InsertSample()
						Else
							If Me._Gxremove Then
								Me.Delete()
							Else
								Me.UpdateSample()
							End If
						End If
					End If
				Next

				' The dataset is accepted only after the commit, so a failed commit leaves its
				' changes pending.
				connDefault.Commit()
				' Commit changes in the dataset
				dataSet.AcceptChanges()
			Catch e As Exception
				' The rollback undoes every statement in the batch, and because AcceptChanges was
				' not reached the dataset keeps its pending changes for another attempt.
				connDefault.Rollback()
				Throw e
			Finally
				Me.Cleanup()
			End Try
		Else
			' A Nothing dataset still disposes the data store before the exception is raised.
			Me.Cleanup()
			Throw New System.ArgumentException(messageResourceManager.GetString("nulldset"))
		End If
		Return 0
	End Function

	''' <summary>
	''' Adds the current row to the dataset
	''' </summary>
	''' <remarks></remarks>
	Private Sub LoadRowSample()
		' This is the only caller of AddRowSample and runs once for each row that LoadDataSample
		' accepts.
		Me.AddRowSample()
	End Sub

	''' <summary>
	''' Reads the original values of the current row
	''' </summary>
	''' <remarks></remarks>
	Private Sub ReadRowSample()
		' The mode is later used by the concurrency check and passed in the SampleUpdating event.
		Me.Gx_mode = Deklarit.Utils.Mode.FromRowState(rowSample.RowState)
		If Not (rowSample.RowState = DataRowState.Deleted) Then
			' SampleDate goes through DateTimeUtil.ResetTimeObject before its value is captured
			' and saved. Deleted rows are skipped because their current version cannot be
			' accessed.
			rowSample.Item("SampleDate") = DateTimeUtil.ResetTimeObject(rowSample.Item("SampleDate"))
		End If
		' Read current values prior to any updates
		If Not (rowSample.RowState = DataRowState.Added) Then
			' Modified and deleted rows supply their Original version for comparison with the
			' database.
			m__SampleNoOriginal = rowSample.Item("SampleNo", DataRowVersion.Original)
			m__SampleNameOriginal = rowSample.Item("SampleName", DataRowVersion.Original)
			m__SampleBarCodeOriginal = rowSample.Item("SampleBarCode", DataRowVersion.Original)
			m__SampleDateOriginal = rowSample.Item("SampleDate", DataRowVersion.Original)
			m__SampleLocationOriginal = rowSample.Item("SampleLocation", DataRowVersion.Original)
			m__SampleNotesOriginal = rowSample.Item("SampleNotes", DataRowVersion.Original)
			m__SampleCustomField1Original = rowSample.Item("SampleCustomField1", DataRowVersion.Original)
			m__SampleCustomField2Original = rowSample.Item("SampleCustomField2", DataRowVersion.Original)
			m__SampleCustomField3Original = rowSample.Item("SampleCustomField3", DataRowVersion.Original)
			m__SampleCustomField4Original = rowSample.Item("SampleCustomField4", DataRowVersion.Original)
			m__SampleCustomField5Original = rowSample.Item("SampleCustomField5", DataRowVersion.Original)
			m__IsActiveOriginal = rowSample.Item("IsActive", DataRowVersion.Original)
			m__ProjectIDOriginal = rowSample.Item("ProjectID", DataRowVersion.Original)
			m__UserIDOriginal = rowSample.Item("UserID", DataRowVersion.Original)
			m__SampleParentIDOriginal = rowSample.Item("SampleParentID", DataRowVersion.Original)
		Else
			' Added rows have no Original version, and reading one would throw, so their current
			' values are used instead.
			m__SampleNoOriginal = rowSample.Item("SampleNo")
			m__SampleNameOriginal = rowSample.Item("SampleName")
			m__SampleBarCodeOriginal = rowSample.Item("SampleBarCode")
			m__SampleDateOriginal = rowSample.Item("SampleDate")
			m__SampleLocationOriginal = rowSample.Item("SampleLocation")
			m__SampleNotesOriginal = rowSample.Item("SampleNotes")
			m__SampleCustomField1Original = rowSample.Item("SampleCustomField1")
			m__SampleCustomField2Original = rowSample.Item("SampleCustomField2")
			m__SampleCustomField3Original = rowSample.Item("SampleCustomField3")
			m__SampleCustomField4Original = rowSample.Item("SampleCustomField4")
			m__SampleCustomField5Original = rowSample.Item("SampleCustomField5")
			m__IsActiveOriginal = rowSample.Item("IsActive")
			m__ProjectIDOriginal = rowSample.Item("ProjectID")
			m__UserIDOriginal = rowSample.Item("UserID")
			m__SampleParentIDOriginal = rowSample.Item("SampleParentID")
		End If
		' The flag is set before rowSample is replaced, because the replacement is not itself in
		' the Deleted state.
		Me._Gxremove = (rowSample.RowState = DataRowState.Deleted)
		If Me._Gxremove Then
			' The concurrency check and the DELETE read rowSample's columns, which a Deleted row
			' no longer exposes, so they work on the row this helper returns.
			rowSample = DirectCast(DataSetUtil.CloneOriginalDataRow(rowSample), SampleDataSet.SampleRow)
		End If
	End Sub

	'''
	'''Check foreign keys and throw exceptions accordingly
	'''
	''' <remarks></remarks>
	Private Sub CheckIntegrityErrorsSample()
		' The parent check runs only when SampleParentID has a value.
		If Not rowSample.IsSampleParentIDNull() Then
			Dim foreignCmdSampleParentID As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("SELECT [SampleID] AS SampleParentID FROM [Sample] WITH (NOLOCK) WHERE [SampleID] = @SampleParentID ", False)
			If foreignCmdSampleParentID.IDbCommand.Parameters.Count = 0 Then
				foreignCmdSampleParentID.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleParentID", DbType.Int64))
			End If
			foreignCmdSampleParentID.SetParameter(0, rowSample("SampleParentID"))
			Dim foreignReaderSampleParentID As IDataReader = foreignCmdSampleParentID.FetchData()
			' A parent ID of 0 is never reported as missing. For example, SampleParentID 0 with no
			' Sample 0 raises nothing here, and checking moves on to the project.
			If Not foreignCmdSampleParentID.HasMoreRows AndAlso rowSample.SampleParentID <> 0 Then
				foreignReaderSampleParentID.Close()
				Throw New SampleForeignKeyNotFoundException(String.Format(Globalization.CultureInfo.InvariantCulture, messageResourceManager.GetString("inex"), _
				 resourceManagerTables.GetString("Sample")))
			End If
			foreignReaderSampleParentID.Close()
		End If
		' ProjectID and UserID are checked on every call, and each runs its own NOLOCK lookup.
		Dim foreignCmdProjectID As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("SELECT [ProjectID] FROM [Project] WITH (NOLOCK) WHERE [ProjectID] = @ProjectID ", False)
		If foreignCmdProjectID.IDbCommand.Parameters.Count = 0 Then
			foreignCmdProjectID.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
		End If
		foreignCmdProjectID.SetParameter(0, rowSample("ProjectID"))
		Dim foreignReaderProjectID As IDataReader = foreignCmdProjectID.FetchData()
		' No matching Project row raises ProjectForeignKeyNotFoundException, named with the
		' localized "Project" table text.
		If Not foreignCmdProjectID.HasMoreRows Then
			foreignReaderProjectID.Close()
			Throw New ProjectForeignKeyNotFoundException(String.Format(Globalization.CultureInfo.InvariantCulture, messageResourceManager.GetString("inex"), _
			 resourceManagerTables.GetString("Project")))
		End If
		foreignReaderProjectID.Close()
		Dim foreignCmdUserID As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("SELECT [UserID] FROM [User] WITH (NOLOCK) WHERE [UserID] = @UserID ", False)
		If foreignCmdUserID.IDbCommand.Parameters.Count = 0 Then
			foreignCmdUserID.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
		End If
		foreignCmdUserID.SetParameter(0, rowSample("UserID"))
		Dim foreignReaderUserID As IDataReader = foreignCmdUserID.FetchData()
		' No matching User row raises UserForeignKeyNotFoundException in the same way.
		If Not foreignCmdUserID.HasMoreRows Then
			foreignReaderUserID.Close()
			Throw New UserForeignKeyNotFoundException(String.Format(Globalization.CultureInfo.InvariantCulture, messageResourceManager.GetString("inex"), _
			 resourceManagerTables.GetString("User")))
		End If
		' Getting past all three lookups means each reference exists, so the generic "refinterror"
		' exception below is what reports the database's foreign-key error.
		foreignReaderUserID.Close()
		' better than not throwing anything at all
		Throw New ForeignKeyNotFoundException(messageResourceManager.GetString("refinterror"))
	End Sub

	''' <summary>
	''' Select data using Primary Key
	''' </summary>
	''' <remarks></remarks>
	Private Sub GetByPrimaryKey()
		' Reads one row by SampleID into rowSample and sets RcdFound1 to 1 or 0. It does not add
		' the row to the table.
		Dim pkCmdSample As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("SELECT [SampleID], [SampleNo], [SampleName], [SampleBarCode], [SampleDate], [SampleLocation], [SampleNotes], [SampleCustomField1], [SampleCustomField2], [SampleCustomField3], [SampleCustomField4], [SampleCustomField5], [IsActive], [ProjectID], [UserID], [SampleParentID] AS SampleParentID FROM [Sample] WITH (NOLOCK) WHERE [SampleID] = @SampleID ", False)
		Dim SampleGetByPrimaryKey As IDataReader

		If pkCmdSample.IDbCommand.Parameters.Count = 0 Then
			pkCmdSample.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleID", DbType.Int64))
		End If
		pkCmdSample.SetParameter(0, rowSample.Item("SampleID"))
		SampleGetByPrimaryKey = pkCmdSample.FetchData()

		' Column ordinals follow the SELECT list in the query above.
		If pkCmdSample.HasMoreRows Then
			RcdFound1 = 1
			rowSample.Item("SampleID") = dsDefault.Db.GetInt64(SampleGetByPrimaryKey, 0)
			rowSample.Item("SampleNo") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 1)
			rowSample.Item("SampleName") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 2)
			rowSample.Item("SampleBarCode") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 3)
			rowSample.Item("SampleDate") = dsDefault.Db.GetDateTime(SampleGetByPrimaryKey, 4)
			rowSample.Item("SampleLocation") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 5)
			rowSample.Item("SampleNotes") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 6)
			rowSample.Item("SampleCustomField1") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 7)
			rowSample.Item("SampleCustomField2") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 8)
			rowSample.Item("SampleCustomField3") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 9)
			rowSample.Item("SampleCustomField4") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 10)
			rowSample.Item("SampleCustomField5") = dsDefault.Db.GetString(SampleGetByPrimaryKey, 11)
			rowSample.Item("IsActive") = dsDefault.Db.GetBoolean(SampleGetByPrimaryKey, 12)
			rowSample.Item("ProjectID") = dsDefault.Db.GetInt32(SampleGetByPrimaryKey, 13)
			rowSample.Item("UserID") = dsDefault.Db.GetInt32(SampleGetByPrimaryKey, 14)
			rowSample.Item("SampleParentID") = dsDefault.Db.GetInt64(SampleGetByPrimaryKey, 15)
			sMode1 = Me.Gx_mode
			Me.Gx_mode = StatementType.Select
			Me.Gx_mode = sMode1
		Else
			RcdFound1 = 0
		End If
		SampleGetByPrimaryKey.Close()
	End Sub

	'''
	'''Check for collisions for the optimistic concurrency control
	'''
	''' <remarks></remarks>
	Private Sub CheckOptimisticConcurrencySample()
		' Inserts have no stored row to compare against, so the whole check is skipped in Insert
		' mode.
		If Me.Gx_mode <> StatementType.Insert Then
			' UPDLOCK keeps an update lock on the row until the transaction ends, so no other
			' transaction can change it between this check and the UPDATE or DELETE that follows.
			Dim lockCmdSample As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("SELECT [SampleID], [SampleNo], [SampleName], [SampleBarCode], [SampleDate], [SampleLocation], [SampleNotes], [SampleCustomField1], [SampleCustomField2], [SampleCustomField3], [SampleCustomField4], [SampleCustomField5], [IsActive], [ProjectID], [UserID], [SampleParentID] AS SampleParentID FROM [Sample] WITH (UPDLOCK) WHERE [SampleID] = @SampleID ", False)
			If lockCmdSample.IDbCommand.Parameters.Count = 0 Then
				lockCmdSample.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleID", DbType.Int64))
			End If
			lockCmdSample.SetParameter(0, rowSample.Item("SampleID"))
			Dim SampleLock As IDataReader = lockCmdSample.FetchData()
			' If the row is locked, SampleDataLockedException is raised with the "lock" message.
			If lockCmdSample.Locked Then
				SampleLock.Close()
				Throw New SampleDataLockedException(String.Format(Globalization.CultureInfo.InvariantCulture, messageResourceManager.GetString("lock"), _
				  resourceManagerTables.GetString("Sample")))
			End If
			' The comparison is split over three conditions, and rowChanged carries a mismatch
			' from one to the next. A row deleted by someone else fails HasMoreRows and
			' short-circuits to SampleDataChangedException without reading any column.
			rowChanged = False
			If Not lockCmdSample.HasMoreRows OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleNoOriginal, dsDefault.Db.GetString(SampleLock, 1))) OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleNameOriginal, dsDefault.Db.GetString(SampleLock, 2))) OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleBarCodeOriginal, dsDefault.Db.GetString(SampleLock, 3))) OrElse Not (DateTimeUtil.ObjectDateEquals(Me.m__SampleDateOriginal, dsDefault.Db.GetDateTime(SampleLock, 4))) OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleLocationOriginal, dsDefault.Db.GetString(SampleLock, 5))) Then
				rowChanged = True
			End If
			If rowChanged OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleNotesOriginal, dsDefault.Db.GetString(SampleLock, 6))) OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleCustomField1Original, dsDefault.Db.GetString(SampleLock, 7))) OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleCustomField2Original, dsDefault.Db.GetString(SampleLock, 8))) OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleCustomField3Original, dsDefault.Db.GetString(SampleLock, 9))) OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleCustomField4Original, dsDefault.Db.GetString(SampleLock, 10))) Then
				rowChanged = True
			End If
			' IsActive and the ID columns use Equals on boxed values, which is true only when both
			' the type and the value match. For example, an original ProjectID of 7 against a
			' stored 7 passes, while a stored 8 throws SampleDataChangedException.
			If rowChanged OrElse Not (StringUtil.ObjectStringEquals(Me.m__SampleCustomField5Original, dsDefault.Db.GetString(SampleLock, 11))) OrElse Not (Me.m__IsActiveOriginal.Equals(dsDefault.Db.GetBoolean(SampleLock, 12))) OrElse Not (Me.m__ProjectIDOriginal.Equals(dsDefault.Db.GetInt32(SampleLock, 13))) OrElse Not (Me.m__UserIDOriginal.Equals(dsDefault.Db.GetInt32(SampleLock, 14))) OrElse Not (Me.m__SampleParentIDOriginal.Equals(dsDefault.Db.GetInt64(SampleLock, 15))) Then
				SampleLock.Close()
				Throw New SampleDataChangedException(String.Format(Globalization.CultureInfo.InvariantCulture, messageResourceManager.GetString("waschg"), _
				  resourceManagerTables.GetString("Sample")))
			End If
			' If nothing differs, the reader is closed and the update lock stays in place for the
			' write.
			SampleLock.Close()
		End If
	End Sub

	''' <summary>
	''' Insert record
	''' </summary>
	''' <remarks></remarks>
	Private Sub InsertSample()
		' In Insert mode the concurrency call returns at once. SampleUpdating is raised before the
		' parameters are read, so any column values a handler writes into the row are the values
		' inserted.
		CheckOptimisticConcurrencySample()
		AfterConfirmSample()
		' The INSERT and SELECT SCOPE_IDENTITY() run as one batch. SampleID is left out of the
		' column list, and the value the database generates comes back as the batch's result.
		Dim cmSampleInsert As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("INSERT INTO [Sample] ([SampleNo], [SampleName], [SampleBarCode], [SampleDate], [SampleLocation], [SampleNotes], [SampleCustomField1], [SampleCustomField2], [SampleCustomField3], [SampleCustomField4], [SampleCustomField5], [IsActive], [ProjectID], [UserID], [SampleParentID]) VALUES (@SampleNo, @SampleName, @SampleBarCode, @SampleDate, @SampleLocation, @SampleNotes, @SampleCustomField1, @SampleCustomField2, @SampleCustomField3, @SampleCustomField4, @SampleCustomField5, @IsActive, @ProjectID, @UserID, @SampleParentID); SELECT SCOPE_IDENTITY()", False)
		Dim identity As IDataReader
		If cmSampleInsert.IDbCommand.Parameters.Count = 0 Then
			' Column sizes are fixed here at 50 or 256 characters; the INSERT and UPDATE
			' declarations must be changed together.
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleNo", DbType.AnsiString, 50))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleName", DbType.AnsiString, 256))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleBarCode", DbType.AnsiString, 256))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleDate", DbType.Date))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleLocation", DbType.AnsiString, 50))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleNotes", DbType.AnsiString, 256))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField1", DbType.AnsiString, 50))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField2", DbType.AnsiString, 50))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField3", DbType.AnsiString, 50))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField4", DbType.AnsiString, 50))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField5", DbType.AnsiString, 50))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@IsActive", DbType.Boolean))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
			cmSampleInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleParentID", DbType.Int64))
		End If
		' With these bits set, foreign-key and duplicate-key failures are read back through the
		' ForeignKeyError and DupKey flags below.
		cmSampleInsert.ErrorMask = cmSampleInsert.ErrorMask Or DeklaritDB.ErrorMask.ForeignKey
		cmSampleInsert.ErrorMask = cmSampleInsert.ErrorMask Or DeklaritDB.ErrorMask.DupKey
		' Parameter indexes follow the order of the Add calls above, so the two lists must stay in
		' step.
		cmSampleInsert.SetParameter(0, rowSample.Item("SampleNo"))
		cmSampleInsert.SetParameter(1, rowSample.Item("SampleName"))
		cmSampleInsert.SetParameter(2, rowSample.Item("SampleBarCode"))
		' The date goes through SetParameterDateObject rather than SetParameter.
		cmSampleInsert.SetParameterDateObject(3, rowSample.Item("SampleDate"))
		cmSampleInsert.SetParameter(4, rowSample.Item("SampleLocation"))
		cmSampleInsert.SetParameter(5, rowSample.Item("SampleNotes"))
		cmSampleInsert.SetParameter(6, rowSample.Item("SampleCustomField1"))
		cmSampleInsert.SetParameter(7, rowSample.Item("SampleCustomField2"))
		cmSampleInsert.SetParameter(8, rowSample.Item("SampleCustomField3"))
		cmSampleInsert.SetParameter(9, rowSample.Item("SampleCustomField4"))
		cmSampleInsert.SetParameter(10, rowSample.Item("SampleCustomField5"))
		cmSampleInsert.SetParameter(11, rowSample.Item("IsActive"))
		cmSampleInsert.SetParameter(12, rowSample.Item("ProjectID"))
		cmSampleInsert.SetParameter(13, rowSample.Item("UserID"))
		cmSampleInsert.SetParameter(14, rowSample.Item("SampleParentID"))
		identity = cmSampleInsert.FetchData()
		'if no error
		If Not cmSampleInsert.ForeignKeyError AndAlso Not cmSampleInsert.DupKey Then
			' SCOPE_IDENTITY returns a numeric value, so it is read as Decimal and converted. For
			' example, 1042D becomes 1042L. On an error, the row keeps the SampleID it already
			' had.
			rowSample.SampleID = Convert.ToInt64(identity.GetDecimal(0))
		End If
		identity.Close()
		' CheckIntegrityErrorsSample always throws. On a foreign-key or duplicate-key error the
		' SampleUpdated event is not raised, and Update rolls the transaction back.
		If cmSampleInsert.ForeignKeyError Then
			CheckIntegrityErrorsSample()
		End If
		' A duplicate key surfaces as a plain ConstraintException, without a message.
		If cmSampleInsert.DupKey Then
			Throw New ConstraintException()
		End If
		' SampleUpdated receives the row after its new SampleID has been written.
		OnSampleUpdated(New SampleEventArgs(rowSample, StatementType.Insert))
		EndLevelSample()
	End Sub

	''' <summary>
	''' Update record
	''' </summary>
	''' <remarks></remarks>
	Private Sub UpdateSample()
		' The concurrency check runs first, and then SampleUpdating lets handlers change the row
		' before its values become parameters.
		CheckOptimisticConcurrencySample()
		AfterConfirmSample()
		Dim cmSampleUpdate As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("UPDATE [Sample] SET [SampleNo]=@SampleNo, [SampleName]=@SampleName, [SampleBarCode]=@SampleBarCode, [SampleDate]=@SampleDate, [SampleLocation]=@SampleLocation, [SampleNotes]=@SampleNotes, [SampleCustomField1]=@SampleCustomField1, [SampleCustomField2]=@SampleCustomField2, [SampleCustomField3]=@SampleCustomField3, [SampleCustomField4]=@SampleCustomField4, [SampleCustomField5]=@SampleCustomField5, [IsActive]=@IsActive, [ProjectID]=@ProjectID, [UserID]=@UserID, [SampleParentID]=@SampleParentID  WHERE [SampleID] = @SampleID", False)
		If cmSampleUpdate.IDbCommand.Parameters.Count = 0 Then
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleNo", DbType.AnsiString, 50))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleName", DbType.AnsiString, 256))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleBarCode", DbType.AnsiString, 256))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleDate", DbType.Date))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleLocation", DbType.AnsiString, 50))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleNotes", DbType.AnsiString, 256))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField1", DbType.AnsiString, 50))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField2", DbType.AnsiString, 50))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField3", DbType.AnsiString, 50))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField4", DbType.AnsiString, 50))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleCustomField5", DbType.AnsiString, 50))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@IsActive", DbType.Boolean))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleParentID", DbType.Int64))
			' SampleID comes last, at index 15, because it is only used in the WHERE clause.
			cmSampleUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleID", DbType.Int64))
		End If
		' Only foreign-key errors are flagged for the UPDATE, since SampleID itself is not
		' changed.
		cmSampleUpdate.ErrorMask = cmSampleUpdate.ErrorMask Or DeklaritDB.ErrorMask.ForeignKey
		cmSampleUpdate.SetParameter(0, rowSample.Item("SampleNo"))
		cmSampleUpdate.SetParameter(1, rowSample.Item("SampleName"))
		cmSampleUpdate.SetParameter(2, rowSample.Item("SampleBarCode"))
		cmSampleUpdate.SetParameterDateObject(3, rowSample.Item("SampleDate"))
		cmSampleUpdate.SetParameter(4, rowSample.Item("SampleLocation"))
		cmSampleUpdate.SetParameter(5, rowSample.Item("SampleNotes"))
		cmSampleUpdate.SetParameter(6, rowSample.Item("SampleCustomField1"))
		cmSampleUpdate.SetParameter(7, rowSample.Item("SampleCustomField2"))
		cmSampleUpdate.SetParameter(8, rowSample.Item("SampleCustomField3"))
		cmSampleUpdate.SetParameter(9, rowSample.Item("SampleCustomField4"))
		cmSampleUpdate.SetParameter(10, rowSample.Item("SampleCustomField5"))
		cmSampleUpdate.SetParameter(11, rowSample.Item("IsActive"))
		cmSampleUpdate.SetParameter(12, rowSample.Item("ProjectID"))
		cmSampleUpdate.SetParameter(13, rowSample.Item("UserID"))
		cmSampleUpdate.SetParameter(14, rowSample.Item("SampleParentID"))
		cmSampleUpdate.SetParameter(15, rowSample.Item("SampleID"))
		' The number of affected rows is not read; the earlier UPDLOCK read already confirmed that
		' the row exists.
		cmSampleUpdate.ExecuteStmt()
		If cmSampleUpdate.ForeignKeyError Then
			CheckIntegrityErrorsSample()
		End If
		OnSampleUpdated(New SampleEventArgs(rowSample, StatementType.Update))
		EndLevelSample()
	End Sub

	''' <summary>
	''' Delete record
	''' </summary>
	''' <remarks></remarks>
	Private Sub Delete()
		' Delete sets the mode itself, so the concurrency check runs and SampleUpdating reports
		' Delete.
		Gx_mode = StatementType.Delete
		CheckOptimisticConcurrencySample()
		AfterConfirmSample()
		Dim cmSampleDelete As DeklaritDB.ReadWriteCommand = connDefault.GetCommand("DELETE FROM [Sample]  WHERE [SampleID] = @SampleID", False)
		If cmSampleDelete.IDbCommand.Parameters.Count = 0 Then
			cmSampleDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleID", DbType.Int64))
		End If
		cmSampleDelete.ErrorMask = cmSampleDelete.ErrorMask Or DeklaritDB.ErrorMask.ForeignKey

		cmSampleDelete.SetParameter(0, rowSample.Item("SampleID"))
		cmSampleDelete.ExecuteStmt()
		' A foreign-key error on DELETE leads to a check for child samples that still reference
		' this SampleID.
		If (cmSampleDelete.ForeignKeyError) Then
			CheckDeleteErrorsSample()
		End If
		OnSampleUpdated(New SampleEventArgs(rowSample, StatementType.Delete))
		' The row is marked deleted only after the database DELETE and the SampleUpdated event.
		rowSample.Delete()
		' The mode is saved and then restored around EndLevelSample.
		Me.sMode1 = Me.Gx_mode
		Me.Gx_mode = StatementType.Delete

		EndLevelSample()
		Me.Gx_mode = Me.sMode1
	End Sub

	''' <summary>
	''' Check Delete errors
	''' </summary>
	''' <remarks></remarks>
	Private Sub CheckDeleteErrorsSample()
		' TOP 1 is enough, because a single child row is enough to block the delete.
		Dim foreignDeleteCmdSample As DeklaritDB.ReadWriteCommand = connDefault.GetCommand("SELECT TOP 1 [SampleID] AS SampleParentID FROM [Sample] WITH (NOLOCK) WHERE [SampleParentID] = @SampleID ", False)
		If foreignDeleteCmdSample.IDbCommand.Parameters.Count = 0 Then
			foreignDeleteCmdSample.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleID", DbType.Int64))
		End If
		foreignDeleteCmdSample.SetParameter(0, rowSample.Item("SampleID"))
		Dim foreignReaderSample As IDataReader = foreignDeleteCmdSample.FetchData()
		If foreignDeleteCmdSample.HasMoreRows Then
			foreignReaderSample.Close()
			' The message is formatted from the "del" resource with the literal table name
			' "Sample".
			Throw New SampleInvalidDeleteException( _
			 String.Format(messageResourceManager.GetString("del"), "Sample"))
		End If
		foreignReaderSample.Close()
	End Sub

	''' <summary>
	''' Commits changes for the current level
	''' </summary>
	''' <remarks></remarks>
	Private Sub EndLevelSample()
		' Clears IsModified after each saved row.
		IsModified = 0
	End Sub

	'''
	'''Scan Select by primary key
	'''
	''' <remarks></remarks>
	Private Sub ScanBySampleID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' A non-negative maxRows gives a limited query and a negative one gives an unlimited
		' query; the row numbers are concatenated into the SQL text rather than bound as
		' parameters.
		m_WhereString = " WHERE TM1.[SampleID] = @SampleID"
		If maxRows >= 0 Then
			' With no rows to skip, TOP maxRows is enough. For example, maxRows 10 gives SELECT
			' TOP 10 ordered by SampleID.
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " & m_SelectString1 & "  FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID]"
			Else
				' ROW_NUMBER is 1-based, so skipping startRow rows means starting at startRow + 1.
				' For example, startRow 20 with maxRows 10 gives BETWEEN 21 AND 30.
				scmdbuf = " SELECT * FROM ( SELECT  " & m_SelectString1 & ", ROW_NUMBER() OVER  (  ORDER BY TM1.[SampleID] ) AS DK_PAGENUM   FROM [Sample] TM1 WITH (NOLOCK) " & m_WhereString & " ) AS DK_PAGE WHERE DK_PAGENUM BETWEEN " & (startRow + 1).ToString() & " AND " & (startRow + maxRows).ToString()
			End If
		Else
			' A negative maxRows ignores startRow and returns every match. For example, (0, -1)
			' from the Fill methods.
			scmdbuf = "SELECT " & m_SelectString1 & " FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID] "
		End If
		cmSampleSelect9 = connDefault.GetCommand(scmdbuf, False)
		If cmSampleSelect9.IDbCommand.Parameters.Count = 0 Then
			cmSampleSelect9.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleID", DbType.Int64))
		End If
		' The caller has already put the key value into rowSample, which is the source of this
		' parameter.
		cmSampleSelect9.SetParameter(0, rowSample.Item("SampleID"))
		SampleSelect9 = cmSampleSelect9.FetchData
		' RcdFound1 is cleared first so that ScanLoadSample alone decides whether the first reader
		' row exists; LoadDataSample then loads the rows.
		RcdFound1 = 0
		ScanLoadSample()
		LoadDataSample(maxRows)
	End Sub

	''' <summary>
	''' Scan select by BySampleParentID
	''' </summary>
	''' <remarks></remarks>
	Private Sub ScanBySampleParentID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Same three SQL shapes as ScanBySampleID, filtered on SampleParentID and still ordered by
		' SampleID.
		m_WhereString = " WHERE TM1.[SampleParentID] = @SampleParentID"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " & m_SelectString1 & "  FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID]"
			Else
				scmdbuf = " SELECT * FROM ( SELECT  " & m_SelectString1 & ", ROW_NUMBER() OVER  (  ORDER BY TM1.[SampleID] ) AS DK_PAGENUM   FROM [Sample] TM1 WITH (NOLOCK) " & m_WhereString & " ) AS DK_PAGE WHERE DK_PAGENUM BETWEEN " & (startRow + 1).ToString() & " AND " & (startRow + maxRows).ToString()
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString1 & " FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID] "
		End If
		cmSampleSelect9 = connDefault.GetCommand(scmdbuf, False)
		If cmSampleSelect9.IDbCommand.Parameters.Count = 0 Then
			cmSampleSelect9.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleParentID", DbType.Int64))
		End If
		cmSampleSelect9.SetParameter(0, rowSample.Item("SampleParentID"))
		SampleSelect9 = cmSampleSelect9.FetchData
		RcdFound1 = 0
		ScanLoadSample()
		LoadDataSample(maxRows)
	End Sub

	''' <summary>
	''' Scan select by ByProjectID
	''' </summary>
	''' <remarks></remarks>
	Private Sub ScanByProjectID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Same three SQL shapes, filtered on ProjectID with an Int32 parameter.
		m_WhereString = " WHERE TM1.[ProjectID] = @ProjectID"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " & m_SelectString1 & "  FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID]"
			Else
				scmdbuf = " SELECT * FROM ( SELECT  " & m_SelectString1 & ", ROW_NUMBER() OVER  (  ORDER BY TM1.[SampleID] ) AS DK_PAGENUM   FROM [Sample] TM1 WITH (NOLOCK) " & m_WhereString & " ) AS DK_PAGE WHERE DK_PAGENUM BETWEEN " & (startRow + 1).ToString() & " AND " & (startRow + maxRows).ToString()
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString1 & " FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID] "
		End If
		cmSampleSelect9 = connDefault.GetCommand(scmdbuf, False)
		If cmSampleSelect9.IDbCommand.Parameters.Count = 0 Then
			cmSampleSelect9.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
		End If
		cmSampleSelect9.SetParameter(0, rowSample.Item("ProjectID"))
		SampleSelect9 = cmSampleSelect9.FetchData
		RcdFound1 = 0
		ScanLoadSample()
		LoadDataSample(maxRows)
	End Sub

	''' <summary>
	''' Scan select by ByUserID
	''' </summary>
	''' <remarks></remarks>
	Private Sub ScanByUserID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Same three SQL shapes, filtered on UserID with an Int32 parameter.
		m_WhereString = " WHERE TM1.[UserID] = @UserID"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " & m_SelectString1 & "  FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID]"
			Else
				scmdbuf = " SELECT * FROM ( SELECT  " & m_SelectString1 & ", ROW_NUMBER() OVER  (  ORDER BY TM1.[SampleID] ) AS DK_PAGENUM   FROM [Sample] TM1 WITH (NOLOCK) " & m_WhereString & " ) AS DK_PAGE WHERE DK_PAGENUM BETWEEN " & (startRow + 1).ToString() & " AND " & (startRow + maxRows).ToString()
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString1 & " FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID] "
		End If
		cmSampleSelect9 = connDefault.GetCommand(scmdbuf, False)
		If cmSampleSelect9.IDbCommand.Parameters.Count = 0 Then
			cmSampleSelect9.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
		End If
		cmSampleSelect9.SetParameter(0, rowSample.Item("UserID"))
		SampleSelect9 = cmSampleSelect9.FetchData
		RcdFound1 = 0
		ScanLoadSample()
		LoadDataSample(maxRows)
	End Sub

	''' <summary>
	''' Scan select
	''' </summary>
	''' <remarks></remarks>
	Private Sub ScanStartSample(ByVal startRow As Integer, ByVal maxRows As Integer)
		' An empty filter scans the whole table, and the command has no parameters to bind.
		m_WhereString = ""
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " & m_SelectString1 & "  FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID]"
			Else
				scmdbuf = " SELECT * FROM ( SELECT  " & m_SelectString1 & ", ROW_NUMBER() OVER  (  ORDER BY TM1.[SampleID] ) AS DK_PAGENUM   FROM [Sample] TM1 WITH (NOLOCK) " & m_WhereString & " ) AS DK_PAGE WHERE DK_PAGENUM BETWEEN " & (startRow + 1).ToString() & " AND " & (startRow + maxRows).ToString()
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString1 & " FROM [Sample] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SampleID] "
		End If
		cmSampleSelect9 = connDefault.GetCommand(scmdbuf, False)
		SampleSelect9 = cmSampleSelect9.FetchData
		RcdFound1 = 0
		ScanLoadSample()
		LoadDataSample(maxRows)
	End Sub

	''' <summary>
	''' Scan next
	''' </summary>
	''' <remarks></remarks>
	Private Sub ScanNextSample()
		' Read moves to the next row and its result becomes HasMoreRows, which ScanLoadSample
		' checks before reading any column.
		cmSampleSelect9.HasMoreRows = SampleSelect9.Read()
		' RcdFound1 drops to 0 here and is set back to 1 only if a further row exists, which is
		' what ends the loop in LoadDataSample.
		RcdFound1 = 0
		ScanLoadSample()
	End Sub

	''' <summary>
	''' Load row from select
	''' </summary>
	''' <remarks></remarks>
	Private Sub ScanLoadSample()
		'output fields
		Gx_mode = StatementType.Select
		' Columns are read straight away without a Read call, so the first row must already be
		' current after FetchData.
		If cmSampleSelect9.HasMoreRows Then
			RcdFound1 = 1
			rowSample.Item("SampleID") = dsDefault.Db.GetInt64(SampleSelect9, 0)
			rowSample.Item("SampleNo") = dsDefault.Db.GetString(SampleSelect9, 1)
			rowSample.Item("SampleName") = dsDefault.Db.GetString(SampleSelect9, 2)
			rowSample.Item("SampleBarCode") = dsDefault.Db.GetString(SampleSelect9, 3)
			rowSample.Item("SampleDate") = dsDefault.Db.GetDateTime(SampleSelect9, 4)
			rowSample.Item("SampleLocation") = dsDefault.Db.GetString(SampleSelect9, 5)
			rowSample.Item("SampleNotes") = dsDefault.Db.GetString(SampleSelect9, 6)
			rowSample.Item("SampleCustomField1") = dsDefault.Db.GetString(SampleSelect9, 7)
			rowSample.Item("SampleCustomField2") = dsDefault.Db.GetString(SampleSelect9, 8)
			rowSample.Item("SampleCustomField3") = dsDefault.Db.GetString(SampleSelect9, 9)
			rowSample.Item("SampleCustomField4") = dsDefault.Db.GetString(SampleSelect9, 10)
			rowSample.Item("SampleCustomField5") = dsDefault.Db.GetString(SampleSelect9, 11)
			rowSample.Item("IsActive") = dsDefault.Db.GetBoolean(SampleSelect9, 12)
			rowSample.Item("ProjectID") = dsDefault.Db.GetInt32(SampleSelect9, 13)
			rowSample.Item("UserID") = dsDefault.Db.GetInt32(SampleSelect9, 14)
			rowSample.Item("SampleParentID") = dsDefault.Db.GetInt64(SampleSelect9, 15)
		End If
	End Sub

	''' <summary>
	''' End select
	''' </summary>
	''' <remarks></remarks>
	Private Sub ScanEndSample()
		' Every scan path ends here through LoadDataSample, which closes the reader.
		SampleSelect9.Close()
	End Sub

	''' <summary>
	''' Trigger Events before start confirm process
	''' </summary>
	''' <remarks></remarks>
	Private Sub AfterConfirmSample()
		' Handlers receive the same row object that is then saved, so changes they make to its
		' columns are written.
		OnSampleUpdating(New SampleEventArgs(rowSample, Me.Gx_mode))
	End Sub

	''' <summary>
	''' create new row for child level data
	''' </summary>
	''' <remarks></remarks>
	Private Sub CreateNewRowSample()
		' The new row stays detached until AddRowSample puts it into the table.
		rowSample = SampleSet.Sample.NewSampleRow()
	End Sub

	''' <summary>
	''' Loads child level data
	''' </summary>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <remarks></remarks>
	Private Sub LoadChildSample(ByVal startRow As Integer, ByVal maxRows As Integer)
		' A fresh row has to exist before the scan, because ScanStartSample writes the first
		' reader row into rowSample.
		CreateNewRowSample()
		Dim enforceConstraints As Boolean
		enforceConstraints = SampleSet.EnforceConstraints
		' BeginLoadData suspends notifications, index maintenance and constraints while rows are
		' added. EndLoadData turns them back on and throws ConstraintException if the loaded rows
		' break a constraint.
		SampleSet.Sample.BeginLoadData()
		ScanStartSample(startRow, maxRows)
		SampleSet.Sample.EndLoadData()
		' The saved EnforceConstraints value is restored so that the caller's setting survives the
		' load.
		SampleSet.EnforceConstraints = enforceConstraints
	End Sub

	''' <summary>
	''' Moves data from select statement to the dataset
	''' </summary>
	''' <param name="maxRows"></param>
	''' <remarks></remarks>
	Private Sub LoadDataSample(ByVal maxRows As Integer)
		Dim i As Integer

		i = 0
		If RcdFound1 <> 0 Then
			' This reloads the current reader row into rowSample; with no Read in between, it
			' repeats the values the scan already loaded.
			ScanLoadSample()
			' A trace with maxRows 2 and three reader rows: i becomes 1 and row 1 is added, then i
			' becomes 2 and row 2 is added, and the loop stops with row 3 unread. A maxRows of -1
			' never equals i, so every row is loaded.
			Do While (RcdFound1 <> 0) AndAlso (i <> maxRows)
				i += 1
				LoadRowSample()

				' After each add, a new detached row takes the next reader row. The last one stays
				' unadded when the reader runs out.
				CreateNewRowSample()
				ScanNextSample()
			Loop
		End If
		' RcdFound1 ends at 1 whenever at least one row was added, even though the final
		' ScanNextSample cleared it.
		If i > 0 Then
			Me.RcdFound1 = 1
		End If
		ScanEndSample()
		' rowSample points to the table's last row afterwards, which can be a row the caller's
		' dataset already held before this load.
		If (SampleSet.Sample.Count > 0) Then
			rowSample = SampleSet.Sample(SampleSet.Sample.Count - 1)
		End If
	End Sub

	'select using primary key

	''' <summary>
	''' Load records using the Primary key as criterion
	''' </summary>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <remarks></remarks>
	Private Sub LoadBySampleID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Same framing as LoadChildSample, but rowSample was already prepared by the caller, which
		' set the key value to search for.
		Dim enforceConstraints As Boolean
		enforceConstraints = SampleSet.EnforceConstraints
		SampleSet.Sample.BeginLoadData()
		ScanBySampleID(startRow, maxRows)
		SampleSet.Sample.EndLoadData()
		SampleSet.EnforceConstraints = enforceConstraints
		' This repeats the selection of the last row that LoadDataSample already made.
		If (SampleSet.Sample.Count > 0) Then
			rowSample = SampleSet.Sample(SampleSet.Sample.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Load records using UserID as criterion
	''' </summary>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <remarks></remarks>
	Private Sub LoadByUserID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Framing for the UserID scan: the load is suspended and EnforceConstraints is kept across
		' it.
		Dim enforceConstraints As Boolean
		enforceConstraints = SampleSet.EnforceConstraints
		SampleSet.Sample.BeginLoadData()
		ScanByUserID(startRow, maxRows)
		SampleSet.Sample.EndLoadData()
		SampleSet.EnforceConstraints = enforceConstraints
		If (SampleSet.Sample.Count > 0) Then
			rowSample = SampleSet.Sample(SampleSet.Sample.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Load records using ProjectID as criterion
	''' </summary>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <remarks></remarks>
	Private Sub LoadByProjectID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Framing for the ProjectID scan, with the same constraint handling.
		Dim enforceConstraints As Boolean
		enforceConstraints = SampleSet.EnforceConstraints
		SampleSet.Sample.BeginLoadData()
		ScanByProjectID(startRow, maxRows)
		SampleSet.Sample.EndLoadData()
		SampleSet.EnforceConstraints = enforceConstraints
		If (SampleSet.Sample.Count > 0) Then
			rowSample = SampleSet.Sample(SampleSet.Sample.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Load records using SampleParentID as criterion
	''' </summary>
	''' <param name="startRow"></param>
	''' <param name="maxRows"></param>
	''' <remarks></remarks>
	Private Sub LoadBySampleParentID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Framing for the SampleParentID scan, with the same constraint handling.
		Dim enforceConstraints As Boolean
		enforceConstraints = SampleSet.EnforceConstraints
		SampleSet.Sample.BeginLoadData()
		ScanBySampleParentID(startRow, maxRows)
		SampleSet.Sample.EndLoadData()
		SampleSet.EnforceConstraints = enforceConstraints
		If (SampleSet.Sample.Count > 0) Then
			rowSample = SampleSet.Sample(SampleSet.Sample.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Adds a Sample row to the dataset
	''' </summary>
	''' <remarks></remarks>
	Private Sub AddRowSample()
		' Adds the row to the typed table. The row must still be detached, which
		' CreateNewRowSample and the Fill methods ensure.
		SampleSet.Sample.AddSampleRow(rowSample)
	End Sub


	''' <summary>
	''' Occurs after a record is updated
	''' </summary>
	''' <remarks></remarks>
	Public Event SampleUpdated As SampleUpdateEventHandler

	''' <summary>
	''' Raise SampleUpdated event when a row has been updated
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub OnSampleUpdated(ByVal e As SampleEventArgs)
		' Raised after each INSERT, UPDATE or DELETE, inside the open transaction, so an exception
		' from a handler rolls back the whole Update.
		RaiseEvent SampleUpdated(Me, e)
	End Sub


	''' <summary>
	''' Occurs just before a record is updated
	''' </summary>
	''' <remarks></remarks>
	Public Event SampleUpdating As SampleUpdateEventHandler

	''' <summary>
	''' Raise SampleUpdating event after user  confirms the update process
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub OnSampleUpdating(ByVal e As SampleEventArgs)
		' With no handlers attached, RaiseEvent does nothing. An exception from a handler stops
		' the row before its statement runs.
		RaiseEvent SampleUpdating(Me, e)
	End Sub

	''' <summary>
	''' Releases resources used by the data adapter
	''' </summary>
	''' <remarks></remarks>
	Protected Sub Cleanup()
		' Disposes the data store created by InitializeMembers; the next public call builds a new
		' one.
		dsDefault.Dispose()
	End Sub

	''' <summary>
	''' Initializes member variables
	''' </summary>
	''' <remarks></remarks>
	Private Sub Initialize()
		' Messages come from a shared resource manager, and table names come from the "Tables"
		' resources in this assembly.
		messageResourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
		' Member variables
		RcdFound1 = 0
		'generic stuff
		scmdbuf = ""
		recordCount = 0
		_Gxremove = False
		' Reset member variables for optimistic concurrency
		Me.m__SampleNoOriginal = New Object
		Me.m__SampleNameOriginal = New Object
		Me.m__SampleBarCodeOriginal = New Object
		Me.m__SampleDateOriginal = New Object
		Me.m__SampleLocationOriginal = New Object
		Me.m__SampleNotesOriginal = New Object
		Me.m__SampleCustomField1Original = New Object
		Me.m__SampleCustomField2Original = New Object
		Me.m__SampleCustomField3Original = New Object
		Me.m__SampleCustomField4Original = New Object
		Me.m__SampleCustomField5Original = New Object
		Me.m__IsActiveOriginal = New Object
		Me.m__ProjectIDOriginal = New Object
		Me.m__UserIDOriginal = New Object
		Me.m__SampleParentIDOriginal = New Object
		rowChanged = False
		IsModified = 0
		m_WhereString = ""

		' Use this for the entire transaction
		If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
			Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub

	''' <summary>
	''' Event data for SampleUpdating and SampleUpdated. The adapter does not read Row back after
	''' raising an event, so assigning a different row here does not change what is saved.
	''' </summary>
	Public Class SampleEventArgs
		Inherits EventArgs

		Private m_statementType As System.Data.StatementType
		Private m_dataRow As SampleDataSet.SampleRow

		''' <summary>
		''' Stores the row and the statement type that the adapter is processing when it raises the
		''' event.
		''' </summary>
		Public Sub New(ByVal row As SampleDataSet.SampleRow, ByVal statementType As System.Data.StatementType)
			MyBase.New()
			m_dataRow = row
			m_statementType = statementType
		End Sub

		Public ReadOnly Property StatementType() As System.Data.StatementType
			Get
				Return m_statementType
			End Get
		End Property

		Public Property Row() As SampleDataSet.SampleRow
			Get
				Return m_dataRow
			End Get
			Set(ByVal Value As SampleDataSet.SampleRow)
				m_dataRow = Value
			End Set
		End Property

	End Class

	''' <summary>
	''' Raised by Fill(SampleDataSet, Long) when no row has the requested SampleID.
	''' </summary>
	<Serializable()> _
	Public Class SampleNotFoundException
		Inherits Deklarit.DataNotFoundException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		' A constructor is needed for serialization when an
		' exception propagates from a remoting server to the client. 
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		   ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Raised when SampleParentID is non-zero and names no existing Sample.
	''' </summary>
	<Serializable()> _
	Public Class SampleForeignKeyNotFoundException
		Inherits Deklarit.ForeignKeyNotFoundException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		   ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Raised when ProjectID names no existing Project row.
	''' </summary>
	<Serializable()> _
	Public Class ProjectForeignKeyNotFoundException
		Inherits Deklarit.ForeignKeyNotFoundException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		   ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Raised when UserID names no existing User row.
	''' </summary>
	<Serializable()> _
	Public Class UserForeignKeyNotFoundException
		Inherits Deklarit.ForeignKeyNotFoundException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		   ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Raised at the end of the integrity check when all three references exist. Its name matches
	''' the base class, which is why the base type is written with its full name.
	''' </summary>
	<Serializable()> _
	Public Class ForeignKeyNotFoundException
		Inherits Deklarit.ForeignKeyNotFoundException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		   ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Raised when the row cannot be locked during the concurrency check.
	''' </summary>
	<Serializable()> _
	Public Class SampleDataLockedException
		Inherits Deklarit.DataLockedException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		   ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Raised when the stored row is gone or differs from the captured original values.
	''' </summary>
	<Serializable()> _
	Public Class SampleDataChangedException
		Inherits Deklarit.DataChangedException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		   ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Raised when a delete is refused because another Sample still names this row as its parent.
	''' </summary>
	<Serializable()> _
	Public Class SampleInvalidDeleteException
		Inherits Deklarit.InvalidDeleteException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		   ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Handler signature shared by the SampleUpdating and SampleUpdated events.
	''' </summary>
	Public Delegate Sub SampleUpdateEventHandler(ByVal sender As Object, ByVal e As SampleEventArgs)

End Class
