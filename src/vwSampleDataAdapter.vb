' Reads rows from a SQL Server join of the Sample and Project tables into the Sample table of a
' vwSampleDataSet. The rows are filtered by substring matches on sample number, sample name,
' project name and location, and by a sample date range. Fill and FillPage call Initialize, which
' resets every field and picks up a transaction. They then store the six search values both in
' cached parameter objects and in the AV fields, and rebuild the ORDER BY text from Order. Finally
' they call executePrivate, which builds a plain, TOP or nested paging SELECT, binds the values
' and copies each reader row into a new data set row. GetRecordCount and paging share
' GetInternalRecordCount, a COUNT(*) over the same conditions. Update throws
' InvalidOperationException.
Imports Deklarit.Data
Imports Deklarit.Data.QueryHelper
Imports Deklarit.Utils
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Resources

Public Class vwSampleDataAdapter
	Implements System.Data.IDataAdapter, IvwSampleDataAdapter

#Region "Query Components Fields"
 
	'SELECT -----------------------------------
	Private vwSampleSet As vwSampleDataSet
	''' <summary>
	''' Used when a connection is requested. Initialize replaces it with the thread's transaction
	''' when it is Nothing or has no connection.
	''' </summary>
	Private daCurrentTransaction As System.Data.IDbTransaction 	
 	
 	'WHERE ------------------------------------
 	Private filterCondition As String
	''' <summary>
	''' Text derived from filterCondition by QueryHelper.AddFilterString. executePrivate places it
	''' directly after WHERE, ahead of the fixed search conditions.
	''' </summary>
	Private filterString As String
	Private filterStringCond As String
 	
 	'ORDER BY ---------------------------------
 	Private orderString As String
 	Private reverseOrderString As String
 	''' <summary>
 	''' List of OrderAttribute items. GetOrderString reads its Count, so it must not be Nothing when
 	''' a fill runs.
 	''' </summary>
 	Private orderArray As ArrayList
 	
 	'Private fields---------------------------------
	Private fillDataParameters As Data.Common.DbParameter()
	Private rowSample As vwSampleDataSet.SampleRow
	''' <summary>
	''' The AV fields carry the current search values from Fill or FillPage into executePrivate.
	''' They are set after Initialize has cleared them.
	''' </summary>
	Private AV8strSamp As String
	Private AV9strSamp As String
	Private AV10strPro As String
	Private AV11strSam As String
	Private AV12dtStar As DateTime
	Private AV13dtEndD As DateTime
	''' <summary>
	''' The lV fields hold the right-trimmed search strings after StringUtil.PadRight with width 50
	''' and "%" as fill. This is the form actually bound to the LIKE parameters.
	''' </summary>
	Private lV8strSamp As String
	Private lV9strSamp As String
	Private lV10strPro As String
	Private lV11strSam As String
	Private m_RecordCount As Integer
 	Private m_TopRowCount As Integer	
	Private sWhereSep As String
	Private m_ProjectID As Integer
	''' <summary>
	''' Each IsNull flag is filled by the dsDefault.Db read of its column and decides whether the
	''' matching row column gets DBNull.
	''' </summary>
	Private m__ProjectIDIsNull As Boolean
	Private m__ProjectNameIsNull As Boolean
	Private m_ProjectName As String
	Private m_SampleBarCode As String
	Private m__SampleBarCodeIsNull As Boolean
	Private m_SampleDate As DateTime
	Private m__SampleDateIsNull As Boolean
	Private m_SampleID As Long
	Private m__SampleIDIsNull As Boolean
	Private m_SampleLocation As String
	Private m__SampleLocationIsNull As Boolean
	Private m_SampleName As String
	Private m__SampleNameIsNull As Boolean
	Private m_SampleNo As String
	Private m__SampleNoIsNull As Boolean
	Private m_SampleNotes As String
	Private m__SampleNotesIsNull As Boolean
	Private m_SampleParentID As Long
	Private m__SampleParentIDIsNull As Boolean
	Private m_IsActive As Boolean
	Private m__IsActiveIsNull As Boolean

	'Query String  ------------------------------------
	Private scmdbuf As String
	''' <summary>
	''' WHERE clause of the current row query. It always begins with " WHERE " once executePrivate
	''' has built it.
	''' </summary>
	Private m_WhereString As String
	
	'Object Handler-----------------------------------
	Private dsDefault As Deklarit.Data.DataStore
	
	'Resource Manager-----------------------------------
	Private resourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager
	
#End Region

#Region "Data Access Components"

	''' <summary>
	''' Obtained from dsDefault for daCurrentTransaction at the start of every fill and count, and
	''' never reused between calls.
	''' </summary>
	Private connDefault As Deklarit.Data.ReadWriteConnection
	Private cmSampleSelect1 As ReadWriteCommand
	Private SampleSelect1 as IDataReader
    Private cmSampleSelect2 As ReadWriteCommand
    Private SampleSelect2 As IDataReader


#End Region

#Region "Order Components"
	
	''' <summary>
	''' One sort key for the Order list. OrderAttributeString is looked up in attributeNames at
	''' construction, so the enum value must index that array.
	''' </summary>
	Public Class OrderAttribute
	
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String
	
		Public Sub New(ByVal orderAttributeName as Attribute, ByVal orderAttributeAscending As Boolean)
			Me.OrderAttributeName = orderAttributeName
			Me.OrderAttributeAscending = orderAttributeAscending
			' Example: Attribute.ProjectName is 8, which selects "T2.[ProjectName]".
			Me.OrderAttributeString = attributeNames(CType(orderAttributeName, Integer))
		End Sub
		
		Public Sub New(ByVal orderAttributeName as Attribute)
			Me.OrderAttributeName = orderAttributeName
			Me.OrderAttributeAscending = True
			Me.OrderAttributeString = attributeNames(CType(orderAttributeName, Integer))
		End Sub
	End Class

	''' <summary>
	''' Fill and FillPage turn this list into ORDER BY text on every call. Changes made between
	''' calls take effect on the next fill.
	''' </summary>
	Public Property Order as ArrayList	
	    Get	          
	    	Return Me.orderArray
	    End Get	    
	    Set(ByVal Value as ArrayList)
	    	Me.orderArray = Value
	    End Set
	End Property
	
	''' <summary>
	''' Builds ORDER BY text, adding " DESC" to every key whose direction differs from
	''' AscendingOrder. For example, [SampleDate ascending, SampleNo descending] with True gives "
	''' ORDER BY  TM1.[SampleDate],  TM1.[SampleNo] DESC"; with False, the DESC moves to SampleDate.
	''' An empty list gives "".
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder as ArrayList, ByVal AscendingOrder as Boolean) As String
		Dim orderAttr As OrderAttribute
		Dim sOrder As String = ""
		Dim sSep As String = ""

		If ListOrder.Count > 0 then
			sSep = " ORDER BY "
		End If
		For Each orderAttr In ListOrder
			If orderAttr.OrderAttributeAscending = AscendingOrder then
				sOrder = sOrder & sSep & " " & orderAttr.OrderAttributeString
			Else
				sOrder = sOrder & sSep & " " & orderAttr.OrderAttributeString & " DESC"
			End If
			sSep = ", "
		Next
		Return sOrder
		
	End Function
	
	Private Sub Init_order_Sample()
		Order = new ArrayList
	End Sub
	
#End Region

#Region "Constructors"

	''' <summary>
	''' The data store uses the SQL Server 2005 handler and the configured connection string. Order
	''' starts empty, so both order strings are "" until keys are added.
	''' </summary>
	Public Sub New()
		MyBase.New()
		dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServer2005Handler, "System.Data.SqlClient", _
			          SampleTrackingSystemDK.Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		Init_order_Sample
		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)

	End Sub

#End Region

#Region "Overloading Tolerance"

	''' <summary>
	''' Always reports Passthrough; assigned values are discarded.
	''' </summary>
	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements _
	System.Data.IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)
		End Set
	End Property

	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements _
	System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)
		End Set
	End Property

	''' <summary>
	''' Each read returns a new, empty collection, so mappings added to it are not kept.
	''' </summary>
	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements _
	System.Data.IDataAdapter.TableMappings
		Get
			Return New System.Data.Common.DataTableMappingCollection()
		End Get
	End Property

	''' <summary>
	''' Returns the data set's existing tables as they are, ignoring schemaType. A data set with no
	''' tables yields an empty array, since the bound is -1.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal _
	schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements _
	System.Data.IDataAdapter.FillSchema

		Dim tables(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(tables, 0)

		FillSchema = tables
	End Function

	Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements _
	System.Data.IDataAdapter.Update
		Throw New InvalidOperationException
	End Function

#End Region

#Region "FillDataParameters"

	''' <summary>
	''' Builds the six parameters once, through the registered SqlClient provider factory, and
	''' returns the same array on later calls. The names carry no "@" prefix, unlike the command
	''' parameters in the queries.
	''' </summary>
	Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements _
	System.Data.IDataAdapter.GetFillParameters

		If fillDataParameters Is Nothing Then
			Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")			

			Dim dbpstrSampleNo As Data.Common.DbParameter
			dbpstrSampleNo = factory.CreateParameter
			dbpstrSampleNo.ParameterName = "strSampleNo"
			dbpstrSampleNo.DbType = DbType.AnsiString

			Dim dbpstrSampleName As Data.Common.DbParameter
			dbpstrSampleName = factory.CreateParameter
			dbpstrSampleName.ParameterName = "strSampleName"
			dbpstrSampleName.DbType = DbType.AnsiString
			
			Dim dbpstrProjectName As Data.Common.DbParameter
			dbpstrProjectName = factory.CreateParameter
			dbpstrProjectName.ParameterName = "strProjectName"
			dbpstrProjectName.DbType = DbType.AnsiString
			
			Dim dbpstrSampleLocation As Data.Common.DbParameter
			dbpstrSampleLocation = factory.CreateParameter
			dbpstrSampleLocation.ParameterName = "strSampleLocation"
			dbpstrSampleLocation.DbType = DbType.AnsiString
			
			Dim dbpdtStartDate As Data.Common.DbParameter
			dbpdtStartDate = factory.CreateParameter
			dbpdtStartDate.ParameterName = "dtStartDate"
			dbpdtStartDate.DbType = DbType.Date
			
			Dim dbpdtEndDate As Data.Common.DbParameter
			dbpdtEndDate = factory.CreateParameter
			dbpdtEndDate.ParameterName = "dtEndDate"
			dbpdtEndDate.DbType = DbType.Date
 			 			 			
			fillDataParameters = New DbParameter() {dbpstrSampleNo, dbpstrSampleName, dbpstrProjectName, dbpstrSampleLocation, dbpdtStartDate, dbpdtEndDate}
		End If
		Return fillDataParameters
	End Function

	''' <summary>
	''' Writes the values into the cached parameters by position, so a later parameterless Fill or
	''' FillPage repeats this search.
	''' </summary>
	Private Sub SetFillParameters(ByVal strSampleNo As String, _
								ByVal strSampleName As String, _
								ByVal strProjectName As String, _
								ByVal strSampleLocation As String, _
								ByVal dtStartDate As DateTime, _
								ByVal dtEndDate As DateTime)
		If fillDataParameters Is Nothing Then
			GetFillParameters()
		End If
		fillDataParameters(0).Value = strSampleNo
		fillDataParameters(1).Value = strSampleName
		fillDataParameters(2).Value = strProjectName
		fillDataParameters(3).Value = strSampleLocation
		fillDataParameters(4).Value = dtStartDate
		fillDataParameters(5).Value = dtEndDate
			

	End Sub
#End Region

#Region "Main Fill"

	''' <summary>
	''' Returns 0 whatever number of rows was loaded. Initialize must come first, because it both
	''' clears the AV fields and chooses the transaction used to get the connection.
	''' </summary>
	Public Overridable Overloads Function Fill(ByVal dataSet As vwSampleDataSet, ByVal strSampleNo As String, _
								ByVal strSampleName As String, _
								ByVal strProjectName As String, _
								ByVal strSampleLocation As String, _
								ByVal dtStartDate As DateTime, _
								ByVal dtEndDate As DateTime) As Integer Implements IvwSampleDataAdapter.Fill

		Initialize

		connDefault = dsDefault.GetReadWriteConnection (daCurrentTransaction)
		vwSampleSet = dataSet
  		
		SetFillParameters(strSampleNo, strSampleName, strProjectName, strSampleLocation, dtStartDate, dtEndDate)
		AV8strSamp = strSampleNo
		AV9strSamp = strSampleName
		AV10strPro = strProjectName
		AV11strSam = strSampleLocation
		' The dates stored for the row query pass through DateTimeUtil.ResetTime. GetRecordCount
		' passes its dates to the count query without this step.
		AV12dtStar = Deklarit.Utils.DateTimeUtil.ResetTime (dtStartDate)
		AV13dtEndD = Deklarit.Utils.DateTimeUtil.ResetTime (dtEndDate)

		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)

		Try
			' A maxRows of -1 selects the unpaged query, and the read loop never stops on the row
			' counter.
			Call executePrivate (0, -1)
		Finally
			' Runs even when the query throws, so dsDefault is disposed on every path out of Fill.
			Cleanup()
		End Try
		
		Return 0
	End Function
#End Region

#Region "Main FillPage"

	''' <summary>
	''' startRow is the number of matching rows to skip and maxRows the page size. Like Fill, it
	''' returns 0 rather than a row count.
	''' </summary>
	Public Overridable Overloads Function FillPage(ByVal dataSet As vwSampleDataSet, ByVal strSampleNo As String, _
								ByVal strSampleName As String, _
								ByVal strProjectName As String, _
								ByVal strSampleLocation As String, _
								ByVal dtStartDate As DateTime, _
								ByVal dtEndDate As DateTime, _
		                        ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleDataAdapter.FillPage

		Initialize

		connDefault = dsDefault.GetReadWriteConnection (daCurrentTransaction)
		vwSampleSet = dataSet
  		
		SetFillParameters(strSampleNo, strSampleName, strProjectName, strSampleLocation, dtStartDate, dtEndDate)
		AV8strSamp = strSampleNo
		AV9strSamp = strSampleName
		AV10strPro = strProjectName
		AV11strSam = strSampleLocation
		AV12dtStar = Deklarit.Utils.DateTimeUtil.ResetTime (dtStartDate)
		AV13dtEndD = Deklarit.Utils.DateTimeUtil.ResetTime (dtEndDate)

		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)

		Try
			call executePrivate (startRow, maxRows)
		Finally
			Cleanup()
		End Try
		Return 0
		
	End Function
#End Region

#Region "Count RecordCount"

	''' <summary>
	''' Calls Initialize first, so the count joins the thread's transaction as a fill does.
	''' </summary>
	Public Overridable Overloads Function GetRecordCount(ByVal strSampleNo as String, _
								ByVal strSampleName as String, _
								ByVal strProjectName as String, _
								ByVal strSampleLocation as String, _
								ByVal dtStartDate as DateTime, _
								ByVal dtEndDate as DateTime ) as Integer Implements IvwSampleDataAdapter.GetRecordCount
		Try
			Initialize()
			' Also stores the values in the cached parameters, so a later parameterless Fill uses
			' this search.
			SetFillParameters(strSampleNo, strSampleName, strProjectName, strSampleLocation, dtStartDate, dtEndDate)
			Return GetInternalRecordCount(strSampleNo, strSampleName, strProjectName, strSampleLocation, dtStartDate, dtEndDate )
		Finally
			Cleanup()
		End Try
End Function

	''' <summary>
	''' Counts with the same substring and date conditions as the row query but without
	''' filterString, so a Filter set on the adapter does not narrow this count. It gets its own
	''' connection, because executePrivate calls it in the middle of a paged fill.
	''' </summary>
	Private Function GetInternalRecordCount(ByVal strSampleNo as String, _
								ByVal strSampleName as String, _
								ByVal strProjectName as String, _
								ByVal strSampleLocation as String, _
								ByVal dtStartDate as DateTime, _
								ByVal dtEndDate as DateTime ) as Integer

		Dim whereString as String

		connDefault = dsDefault.GetReadWriteConnection (daCurrentTransaction)

		
		whereString = " WHERE (T1.[SampleNo] like '%' + @strSampleNo + '%') AND (T1.[SampleName] like '%' + @strSampleName + '%') AND (T2.[ProjectName] like '%' + @strProjectName + '%') AND (T1.[SampleDate] >= @dtStartDate and T1.[SampleDate] <= @dtEndDate) AND (T1.[SampleLocation] like '%' + @strSampleLocation + '%')"
		scmdbuf = "SELECT COUNT(*) FROM ([Sample] T1 INNER JOIN [Project] T2 ON T2.[ProjectID] = T1.[ProjectID])" + whereString + "  "


		cmSampleSelect1 = connDefault.GetCommand (scmdbuf, False)
		
		' Parameters are added only when the command comes back without any, so a command that
		' already has them is not given duplicates.
		If cmSampleSelect1.IDbCommand.Parameters.Count = 0 Then		  
			cmSampleSelect1.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@strSampleNo", DbType.AnsiString , 50 ))
			cmSampleSelect1.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@strSampleName", DbType.AnsiString , 50 ))
			cmSampleSelect1.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString , 50 ))
			cmSampleSelect1.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@dtStartDate", DbType.Date ))
			cmSampleSelect1.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@dtEndDate", DbType.Date ))
			cmSampleSelect1.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@strSampleLocation", DbType.AnsiString , 50 ))
		End If

		' The parameters are declared AnsiString with size 50, matching this padding width. Any
		' "%" in the bound value acts as a LIKE wildcard.
		lV8strSamp = StringUtil.PadRight (StringUtil.RTrim (strSampleNo), 50, "%")
		lV9strSamp = StringUtil.PadRight (StringUtil.RTrim (strSampleName), 50, "%")
		lV10strPro = StringUtil.PadRight (StringUtil.RTrim (strProjectName), 50, "%")
		lV11strSam = StringUtil.PadRight (StringUtil.RTrim (strSampleLocation), 50, "%")
		' These positions follow the Add order above, where location is last, while
		' fillDataParameters holds it fourth.
		cmSampleSelect1.SetParameter(0, lV8strSamp)
		cmSampleSelect1.SetParameter(1, lV9strSamp)
		cmSampleSelect1.SetParameter(2, lV10strPro)
		cmSampleSelect1.SetParameterDateObject(3, dtStartDate)
		cmSampleSelect1.SetParameterDateObject(4, dtEndDate)
		cmSampleSelect1.SetParameter(5, lV11strSam)
		cmSampleSelect1.ErrorMask = cmSampleSelect1.ErrorMask Or ErrorMask.NoRows
          SampleSelect1 =  cmSampleSelect1.FetchData

			' COUNT(*) is read from column 0; a DBNull result is treated as zero rows.
			If SampleSelect1.IsDBNull(0) Then
				m_RecordCount = 0
			Else
				m_RecordCount = SampleSelect1.GetInt32(0)
			End If
			SampleSelect1.Close
		Return m_RecordCount

	End Function
#End Region

#Region "Datareader Fill Overloading"

	''' <summary>
	''' A typed data set is filled directly. Any other data set receives the rows through Merge from
	''' a temporary vwSampleDataSet. Both paths replay the cached search and throw ArgumentException
	''' when no search has run yet.
	''' </summary>
	Public Overridable Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements _
	System.Data.IDataAdapter.Fill, IvwSampleDataAdapter.Fill

		vwSampleSet = TryCast(dataSet, vwSampleDataSet)

		If (Not vwSampleSet Is Nothing) Then
			Return Fill(vwSampleSet)
		End If

		vwSampleSet = New vwSampleDataSet
		Fill(vwSampleSet)
		' Merge copies the temporary set's tables and rows into the caller's data set, creating
		' tables that are missing there.
		dataSet.Merge(vwSampleSet)
		Return 0
	End Function

	Public Overridable Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, _
	ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleDataAdapter.FillPage

		vwSampleSet = TryCast(dataSet, vwSampleDataSet)

		If (Not vwSampleSet Is Nothing) Then
			Return FillPage(vwSampleSet, startRow, maxRows)
		End If

		vwSampleSet = New vwSampleDataSet
		FillPage(vwSampleSet, startRow, maxRows)
		dataSet.Merge(vwSampleSet)
		Return 0
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As vwSampleDataSet) As Integer Implements IvwSampleDataAdapter.Fill
		If Not fillDataParameters Is Nothing Then
		' The cached values are turned back into arguments with ToString, and the dates with
		' DateTime.Parse. Both conversions use the current culture.
		Call Fill(dataSet, fillDataParameters(0).Value.ToString , fillDataParameters(1).Value.ToString , fillDataParameters(2).Value.ToString , fillDataParameters(3).Value.ToString , DateTime.Parse( fillDataParameters(4).Value.ToString ), DateTime.Parse( fillDataParameters(5).Value.ToString ))
		
		Else
			Throw New ArgumentException
		End If
		Return 0
	End Function

	''' <summary>
	''' Same replay as the parameterless Fill, but for one page; it needs a prior search to have set
	''' the cached parameters.
	''' </summary>
	Public Overridable Overloads Function FillPage(ByVal dataSet As vwSampleDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleDataAdapter.FillPage
		If Not fillDataParameters Is Nothing Then
		Call FillPage(dataSet, fillDataParameters(0).Value.ToString , fillDataParameters(1).Value.ToString , fillDataParameters(2).Value.ToString , fillDataParameters(3).Value.ToString , DateTime.Parse( fillDataParameters(4).Value.ToString ), DateTime.Parse( fillDataParameters(5).Value.ToString ), startRow, maxRows)
		
		Else
			Throw New ArgumentException
		End If
		Return 0
	End Function

#End Region

#Region "Query Commands Sections"

	''' <summary>
	''' Expects connDefault, vwSampleSet, the AV fields and orderString to be set by Fill or
	''' FillPage beforehand.
	''' </summary>
	Public Sub executePrivate (ByVal startRow as Integer, ByVal maxRows as Integer)

		Dim recCounter As Integer

    		' filterString is Nothing until Filter is set. VB concatenation treats it as empty,
    		' leaving only the fixed conditions after WHERE.
    		m_WhereString = " WHERE " + filterString + "  (TM1.[SampleNo] like '%' + @strSampleNo + '%') AND (TM1.[SampleName] like '%' + @strSampleName + '%') AND (T2.[ProjectName] like '%' + @strProjectName + '%') AND (TM1.[SampleDate] >= @dtStartDate and TM1.[SampleDate] <= @dtEndDate) AND (TM1.[SampleLocation] like '%' + @strSampleLocation + '%')"

			' Three cases. A negative maxRows reads everything. startRow 0 uses TOP maxRows, and
			' maxRows 0 therefore returns no rows. Any other startRow uses the nested query below.
			If maxRows >= 0 Then
				If startRow = 0 Then
					scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleParentID], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], T2.[ProjectName], TM1.[ProjectID], TM1.[IsActive] FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" + m_WhereString + "" & orderString & ""
				Else
					' m_WhereString was just built starting with " WHERE ", so it never trims to
					' empty here and sWhereSep becomes " AND ".
					If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
						sWhereSep = " WHERE "
					Else
						sWhereSep = " AND "
					End If

					m_RecordCount = GetInternalRecordCount (AV8strSamp, AV9strSamp, AV10strPro, AV11strSam, AV12dtStar, AV13dtEndD )
					' Size of the page actually available. With 25 matches, startRow 20 and
					' maxRows 10: 25 < 30 but 25 ≥ 20, giving 5. With 15 matches, startRow 20
					' gives 0, and the method returns without reading rows.
					m_TopRowCount = IIf(m_RecordCount >= startRow + maxRows, maxRows, IIf(m_RecordCount >= startRow, (m_RecordCount - startRow), 0))

					If m_TopRowCount = 0 Then			
						Return
					End If       

					' The innermost SELECT takes the first startRow IDs. The middle SELECT takes
					' the next maxRows IDs not among them. The outer SELECT fetches full columns
					' for those IDs. For example, startRow 20 and maxRows 10 gives rows 21 to 30.
					' All three levels use the same orderString, so "first" means the same in
					' each.
					scmdbuf = "SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleParentID], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], T2.[ProjectName], TM1.[ProjectID], TM1.[IsActive] FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID]) WHERE TM1.[SampleID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[SampleID]  FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" + m_WhereString + "" & sWhereSep & "TM1.[SampleID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[SampleID]  FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" + m_WhereString + "" & orderString & ")" & orderString & ")" & orderString & ""
				End If
			Else
				scmdbuf = "SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleParentID], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], T2.[ProjectName], TM1.[ProjectID], TM1.[IsActive] FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" + m_WhereString + "" & orderString & " "         
			End If          

	        cmSampleSelect2 = connDefault.GetCommand (scmdbuf, False)		
  			If cmSampleSelect2.IDbCommand.Parameters.Count = 0 Then 'proc Parameters			
				cmSampleSelect2.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@strSampleNo", DbType.AnsiString , 50 ))
				cmSampleSelect2.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@strSampleName", DbType.AnsiString , 50 ))
				cmSampleSelect2.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString , 50 ))
				cmSampleSelect2.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@dtStartDate", DbType.Date ))
				cmSampleSelect2.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@dtEndDate", DbType.Date ))
				cmSampleSelect2.IDbCommand.Parameters.Add (dsDefault.GetDbParameter("@strSampleLocation", DbType.AnsiString , 50 ))
			End If 

		lV8strSamp = StringUtil.PadRight (StringUtil.RTrim (AV8strSamp), 50, "%")
		lV9strSamp = StringUtil.PadRight (StringUtil.RTrim (AV9strSamp), 50, "%")
		lV10strPro = StringUtil.PadRight (StringUtil.RTrim (AV10strPro), 50, "%")
		lV11strSam = StringUtil.PadRight (StringUtil.RTrim (AV11strSam), 50, "%")
		' Positions follow the Add order above, where location is the last parameter.
		cmSampleSelect2.SetParameter(0, lV8strSamp)
		cmSampleSelect2.SetParameter(1, lV9strSamp)
		cmSampleSelect2.SetParameter(2, lV10strPro)
		cmSampleSelect2.SetParameterDateObject(3, AV12dtStar)
		cmSampleSelect2.SetParameterDateObject(4, AV13dtEndD)
		cmSampleSelect2.SetParameter(5, lV11strSam)

		cmSampleSelect2.ErrorMask = cmSampleSelect2.ErrorMask Or ErrorMask.NoRows
          SampleSelect2 =  cmSampleSelect2.FetchData
		
		recCounter = 0
	
	' The current row is copied first and Read is called afterwards, its result stored in
	' HasMoreRows. recCounter starts at 0 and only grows, so a maxRows of -1 is never reached.
	While (cmSampleSelect2.HasMoreRows AndAlso recCounter <> maxRows)
			m_SampleID = dsDefault.Db.GetInt64(SampleSelect2, 0, m__SampleIDIsNull)
			m_SampleNo = dsDefault.Db.GetString(SampleSelect2, 1, m__SampleNoIsNull)
			m_SampleName = dsDefault.Db.GetString(SampleSelect2, 2, m__SampleNameIsNull)
			m_SampleParentID = dsDefault.Db.GetInt64(SampleSelect2, 3, m__SampleParentIDIsNull)
			m_SampleBarCode = dsDefault.Db.GetString(SampleSelect2, 4, m__SampleBarCodeIsNull)
			m_SampleDate = dsDefault.Db.GetDateTime(SampleSelect2, 5, m__SampleDateIsNull)
			m_SampleLocation = dsDefault.Db.GetString(SampleSelect2, 6, m__SampleLocationIsNull)
			m_SampleNotes = dsDefault.Db.GetString(SampleSelect2, 7, m__SampleNotesIsNull)
			m_ProjectName = dsDefault.Db.GetString(SampleSelect2, 8, m__ProjectNameIsNull)
		    m_ProjectID = dsDefault.Db.GetInt32(SampleSelect2, 9, m__ProjectIDIsNull)
			m_IsActive =	 dsDefault.Db.GetBoolean(SampleSelect2, 10, m__IsActiveIsNull)
			m_ProjectName = dsDefault.Db.GetString(SampleSelect2, 8, m__ProjectNameIsNull)
	        
			rowSample = vwSampleSet.Sample.NewSampleRow
			' IIf evaluates both values and boxes them. The IsNull flag from the read decides
			' whether the column gets DBNull or the value.
			rowSample.Item("SampleID") = IIf(m__SampleIDIsNull, DBNull.Value, m_SampleID)
			rowSample.Item("SampleNo") = IIf(m__SampleNoIsNull, DBNull.Value, m_SampleNo)
			rowSample.Item("SampleName") = IIf(m__SampleNameIsNull, DBNull.Value, m_SampleName)
			rowSample.Item("SampleParentID") = IIf(m__SampleParentIDIsNull, DBNull.Value, m_SampleParentID)
			rowSample.Item("SampleBarCode") = IIf(m__SampleBarCodeIsNull, DBNull.Value, m_SampleBarCode)
			rowSample.Item("SampleDate") = IIf(m__SampleDateIsNull, DBNull.Value, m_SampleDate)
			rowSample.Item("SampleLocation") = IIf(m__SampleLocationIsNull, DBNull.Value, m_SampleLocation)
			rowSample.Item("SampleNotes") = IIf(m__SampleNotesIsNull, DBNull.Value, m_SampleNotes)
			rowSample.Item("ProjectName") = IIf(m__ProjectNameIsNull, DBNull.Value, m_ProjectName)
			rowSample.Item("ProjectID") = IIf(m__ProjectIDIsNull, DBNull.Value, m_ProjectID)
			rowSample.Item("IsActive") = IIf(m__IsActiveIsNull, DBNull.Value, m_IsActive)
	        Call AddRowSample()

	       recCounter = (recCounter + 1)
	       cmSampleSelect2.HasMoreRows = SampleSelect2.Read()            
	End While
		' Cleanup of cursor
			SampleSelect2.Close
		Call Cleanup()
    End Sub

    Protected Sub Cleanup()
    	dsDefault.Dispose
    End Sub

	Private Sub AddRowSample()
		' AcceptChanges marks the added row Unchanged, so the data set does not hold it as a
		' pending insert.
		vwSampleSet.Sample.AddSampleRow (rowSample)
		rowSample.AcceptChanges
	End Sub

#End Region

#Region "Attributes And Filter"

	'TM1 = Sample() 
	'T2 = Project() 
	Private Shared attributeNames As String() = {"TM1.[SampleID]", "TM1.[SampleNo]", "TM1.[SampleName]", "TM1.[SampleParentID]", "TM1.[SampleBarCode]", "TM1.[SampleDate]", "TM1.[SampleLocation]", "TM1.[SampleNotes]", "T2.[ProjectName]", "TM1.[ProjectID]", "TM1.[IsActive]"}

	
	''' <summary>
	''' The member order must stay aligned with attributeNames, since each value is used as an index
	''' into that array.
	''' </summary>
	Public Enum Attribute
		SampleID
		SampleNo
		SampleName
		SampleParentID
		SampleBarCode
		SampleDate
		SampleLocation
		SampleNotes
		ProjectName
		ProjectID
		IsActive
	End Enum
	
	''' <summary>
	''' The setter keeps the raw condition for the getter and stores the converted text that
	''' executePrivate places in the WHERE clause.
	''' </summary>
	Public Property Filter() As String Implements IvwSampleDataAdapter.Filter
		Get
			Return Me.filterCondition
		End Get
		Set(ByVal Value As String)
			Me.filterCondition = Value
			Me.filterString = Deklarit.Data.QueryHelper.AddFilterString (Me.filterCondition)
		End Set
	End Property
	
	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As string
		Return attributeNames(CType(attribute, Integer))
	End Function

#End Region

#Region "Other Members"

	Public Property Transaction() As System.Data.IDbTransaction
		Get
			Return Me.daCurrentTransaction
		End Get
		Set(ByVal Value As System.Data.IDbTransaction)
			Me.daCurrentTransaction = Value
		End Set
	End Property

	''' <summary>
	''' Resets every query and row field so nothing carries over from an earlier call. It must run
	''' before the search values are stored.
	''' </summary>
	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance 
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
	
			AV8strSamp = ""
		AV9strSamp = ""
		AV10strPro = ""
		AV11strSam = ""
AV12dtStar = DateTime.MinValue
AV13dtEndD = DateTime.MinValue
	scmdbuf = ""
		m_WhereString = ""
	lV8strSamp = ""
	lV9strSamp = ""
	lV10strPro = ""
	lV11strSam = ""
	            m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
		m__SampleIDIsNull = false
		m_SampleID = 0
		m__SampleNoIsNull = false
		m_SampleNo = ""
		m__SampleNameIsNull = false
		m_SampleName = ""
		m__SampleParentIDIsNull = false
		m_SampleParentID = 0
		m__SampleBarCodeIsNull = false
		m_SampleBarCode = ""
		m__SampleDateIsNull = false
		m_SampleDate = DateTime.MinValue
		m__SampleLocationIsNull = false
		m_SampleLocation = ""
		m__SampleNotesIsNull = false
		m_SampleNotes = ""
		m__ProjectNameIsNull = false
		m_ProjectName = ""
		m__ProjectIDIsNull = false
		m_ProjectID = 0
		m__IsActiveIsNull = false
		m_IsActive = False
		' The thread's transaction is looked up in the named data slot
		' DeklaritTransaction.TransactionSlotName. The same slot name is given to the DataStore in
		' the constructor.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			'	use the thread transaction
			Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
		End If

	End Sub

#End Region

End Class
