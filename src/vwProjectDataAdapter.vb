Option Strict Off
Option Explicit On 

Imports Deklarit.Data
Imports System.Data
Imports Deklarit.Utils
Imports System.Resources
Imports System.Reflection
Imports System.Data.Common
Imports System.Threading


''' <summary>
''' Reads rows of the Project table into a vwProjectDataSet. Rows match when the project number and
''' name contain the given texts and the active flag equals the given value; the Filter text and an
''' ORDER BY built from the Order list are added on top. Fill and FillPage store their arguments in
''' fields, rebuild both order strings, and call executePrivate inside Try/Finally with Cleanup.
''' executePrivate builds the SQL, binds three parameters, and copies each reader row into a new
''' accepted ProjectRow. For pages after the first, it first calls GetInternalRecordCount to size
''' the page. Update always throws, and the Fill overloads without search arguments reuse values
''' stored by SetFillParameters.
''' </summary>
Public Class vwProjectDataAdapter
    Implements IDataAdapter
    Implements IvwProjectDataAdapter

    'Dataset used to fill with records from the corresponding table
    Private vwProjectSet As vwProjectDataSet = Nothing
    'Database objects
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' Raw text given to Filter; filterString below is the form QueryHelper derives from it, and
    ''' only filterString reaches the SQL.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    ''' <summary>
    ''' Both order strings are rebuilt from Order at the start of each Fill or FillPage, so changes
    ''' to Order take effect on the next call.
    ''' </summary>
    Private orderString As String
    Private reverseOrderString As String
    ''' <summary>
    ''' List of OrderAttribute; starts empty, which yields no ORDER BY clause.
    ''' </summary>
    Private orderArray As ArrayList
    'Fill Parameters
    Private fillDataParameters() As DbParameter
    'Data Recordset Variables
    Private rowProject As vwProjectDataSet.ProjectRow
    'Variables used for error handling
    Private m_RecordCount As Integer
    ''' <summary>
    ''' Number of rows the requested page can hold, computed in executePrivate; zero ends the fill
    ''' before any row query runs.
    ''' </summary>
    Private m_TopRowCount As Integer
    Private m_ProjectID As Integer
    'Local variables
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m_ProjectDate As DateTime
    Private AV10blnIsA As Boolean
    ''' <summary>
    ''' Null flags are set by reference by the dsDefault.Db getters for the current row and decide
    ''' whether a column is written as DBNull.
    ''' </summary>
    Private m__ProjectIDIsNull As Boolean
    Private m__ProjectNoIsNull As Boolean
    Private m__ProjectNameIsNull As Boolean
    Private m__ProjectDateIsNull As Boolean
    Private m__ProjectIsActiveIsNull As Boolean
    Private m_ProjectIsActive As Boolean

    ''' <summary>
    ''' AV8strProj and AV9strProj hold the raw search texts from Fill; lV8strProj and lV9strProj
    ''' hold the right-trimmed, '%'-padded forms that are bound to the LIKE parameters.
    ''' </summary>
    Private AV8strProj As String
    Private AV9strProj As String
    Private lV8strProj As String
    Private lV9strProj As String
    Private m_ProjectNo As String
    Private m_ProjectName As String

    'Datastore object
    Private dsDefault As DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    Private connDefault As ReadWriteConnection
    Private cmProjectSelect1 As ReadWriteCommand
    Private ProjectSelect1 As IDataReader
    'Datastore object
    Private cmProjectSelect2 As ReadWriteCommand
    Private ProjectSelect2 As IDataReader

    'Constructor; <Init logic>
    Public Sub New()
    MyBase.New
    ' Uses the SQL Server handler, the configured connection string and the thread slot name under
    ' which a shared transaction may be stored.
    Me.dsDefault = New DataStore(New SqlServer2005Handler, "System.Data.SqlClient", Configuration.ConnectionString, SampleTrackingSystemDK.DeklaritTransaction.TransactionSlotName)
  
  ' Order starts as an empty list, so both order strings are empty until the caller adds
  ' OrderAttribute entries.
  Init_order_Project()
  orderString = GetOrderString(Order, True)
  reverseOrderString = GetOrderString(Order, False)
End Sub

#Region "IDataAdapter Interface properties and methods"
    Public Property Transaction() As IDbTransaction
        Get
            ' Initialize replaces this value from the thread's transaction slot when it is Nothing
            ' or its connection is Nothing.
            Transaction = daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    'Order property, an arraylist of OrderAttributes
    Public Property Order() As ArrayList
        Get
            Order = orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property


    ' Function that returns a String containing the Attributes which are currently set for order
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
  ' For Ascending=True, [ProjectNo asc, ProjectDate desc] gives " ORDER BY  TM1.[ProjectNo],
  ' TM1.[ProjectDate] DESC", and for False each direction flips. An empty list gives "", and
  ' ListOrder must not be Nothing because Count is read first.
  Dim orderAttribute As OrderAttribute
  
  Dim strResult As String = ""
  Dim strSeparator As String = ""
  If listOrder.Count > 0 Then
    strSeparator = " ORDER BY "
  End If

  For Each orderAttribute In listOrder
    If orderAttribute.OrderAttributeAscending = AscendingOrder Then
      strResult = strResult + strSeparator + " " + orderAttribute.OrderAttributeString
    Else
      strResult = strResult + strSeparator + " " + orderAttribute.OrderAttributeString + " DESC"
    End If
    ' After the first entry, every later entry is joined with a comma instead of the ORDER BY
    ' keyword.
    strSeparator = ", "
  Next

  Return strResult
End Function

    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            ' Fixed value; the setter below discards whatever is assigned.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)

        End Set
    End Property

    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)

        End Set
    End Property


    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            ' A new empty collection is built on each read, so mappings added to it are not kept.
            Return New System.Data.Common.DataTableMappingCollection()
        End Get
    End Property


    Public Overridable Overloads Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' No database call; the result is simply the tables the dataset already holds, and
        ' schemaType is ignored. An empty dataset yields a zero-length array.
        Dim schemaTables(dataSet.Tables.Count - 1) As DataTable

        dataSet.Tables.CopyTo(schemaTables, 0)

        FillSchema = schemaTables
    End Function


    Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        'Not used for readonly views
        Throw New InvalidOperationException
    End Function


    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' Built once and cached; the values stay unset until SetFillParameters runs or a caller
        ' assigns them. These are holders for the last search, not the parameters bound to the SQL
        ' command.
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim pstrProjectNo As DbParameter = factory.CreateParameter
      pstrProjectNo.ParameterName = "strProjectNo"
      pstrProjectNo.DbType = DbType.AnsiString
            Dim pstrProjectName As DbParameter = factory.CreateParameter
      pstrProjectName.ParameterName = "strProjectName"
      pstrProjectName.DbType = DbType.AnsiString
            Dim pblnIsActive As DbParameter = factory.CreateParameter
      pblnIsActive.ParameterName = "blnIsActive"
      pblnIsActive.DbType = DbType.Boolean
            fillDataParameters = New DbParameter() {pstrProjectNo, pstrProjectName, pblnIsActive}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Stores the last search so Fill(vwProjectDataSet) and FillPage(vwProjectDataSet, ...) can
    ''' repeat it without arguments.
    ''' </summary>
    Private Sub SetFillParameters(ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strProjectNo
        fillDataParameters(1).Value = strProjectName
        fillDataParameters(2).Value = blnIsActive
    End Sub
#End Region

#Region "Fill methods"

    ''' <summary>
    ''' Rows are appended to the Project table of dataSet, and the result is always 0, not the
    ''' number of rows read.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As vwProjectDataSet, ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean) As Integer Implements IvwProjectDataAdapter.Fill
        
    Initialize()
  Me.connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
  Me.vwProjectSet = dataSet
    SetFillParameters(strProjectNo, strProjectName, blnIsActive)
  Me.AV8strProj = strProjectNo
  Me.AV9strProj = strProjectName
  Me.AV10blnIsA = blnIsActive

  'We will re-calculate the order string, taking into account that the user could have modified the Order
  orderString = GetOrderString(Order, True)
  reverseOrderString = GetOrderString(Order, False)
  Try
    ' startRow 0 with maxRows -1 selects the unpaged query, and the read loop never reaches -1, so
    ' every row is read.
    executePrivate(0, -1)
  Finally
    Cleanup
  End Try
  Return 0
End Function

    ''' <summary>
    ''' startRow is the number of matching rows to skip in Order order; a negative maxRows ignores
    ''' paging and reads all rows.
    ''' </summary>
    Public Overridable Overloads Function FillPage(ByVal dataSet As vwProjectDataSet, ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectDataAdapter.FillPage
        
    Initialize()
  Me.connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
  Me.vwProjectSet = dataSet
    SetFillParameters(strProjectNo, strProjectName, blnIsActive)
  Me.AV8strProj = strProjectNo
  Me.AV9strProj = strProjectName
  Me.AV10blnIsA = blnIsActive

  'We will re-calculate the order string, taking into account that the user could have modified the Order
  orderString = GetOrderString(Order, True)
  reverseOrderString = GetOrderString(Order, False)
  Try
    ' Cleanup runs even if the query fails, and also after executePrivate returns early for an
    ' empty page.
    executePrivate(startRow, maxRows)
  Finally
    Cleanup
  End Try
  Return 0
End Function

    ''' <summary>
    ''' Initialize also picks up the thread's transaction before counting. The count uses only the
    ''' three search conditions, not Filter.
    ''' </summary>
    Public Overridable Overloads Function GetRecordCount(ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean) As Integer Implements IvwProjectDataAdapter.GetRecordCount
  Try
    Initialize()
    SetFillParameters(strProjectNo, strProjectName, blnIsActive)
    Return GetInternalRecordCount(strProjectNo, strProjectName, blnIsActive)
  Finally
    Cleanup
  End Try
End Function

    Private Function GetInternalRecordCount(ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean) As Integer
        
  Me.connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
  Dim whereString As String
  ' Same conditions as executePrivate but without the TM1 alias and without filterString.
  whereString = " WHERE ([ProjectNo] like '%' + @strProjectNo + '%' and [ProjectName] like '%' + @strProjectName + '%') AND ([ProjectIsActive] = @blnIsActive)"
  
  scmdbuf = "SELECT COUNT(*) FROM [Project]" & whereString & "  "

  cmProjectSelect1 = Me.connDefault.GetCommand(scmdbuf, false)

  ' Parameters are added only when the command has none, so the same command never gets them
  ' twice.
  If cmProjectSelect1.IDbCommand.Parameters.Count = 0 Then
    cmProjectSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectNo", DbType.AnsiString, 50))
    cmProjectSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString, 50))
    cmProjectSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
  End If

  ' Example: "AB  " trims to "AB" and is padded with '%' to 50 characters. The extra '%' are LIKE
  ' wildcards, so the match stays "contains AB" and the value fits the declared size of 50. An
  ' empty text becomes all '%', which matches any non-null value.
  lV8strProj = StringUtil.PadRight(StringUtil.RTrim(strProjectNo), 50, "%")
  lV9strProj = StringUtil.PadRight(StringUtil.RTrim(strProjectName), 50, "%")
  cmProjectSelect1.SetParameter(0, lV8strProj)
  cmProjectSelect1.SetParameter(1, lV9strProj)
  cmProjectSelect1.SetParameter(2, blnIsActive)
  cmProjectSelect1.ErrorMask = cmProjectSelect1.ErrorMask Or ErrorMask.NoRows
  ProjectSelect1 = cmProjectSelect1.FetchData()

  ' COUNT(*) returns a single row; a null first column is read as a count of 0.
  If ProjectSelect1.IsDBNull(0) Then
    m_RecordCount = 0
  Else
    m_RecordCount = ProjectSelect1.GetInt32(0)
  End If
  ProjectSelect1.Close
  Return m_RecordCount
End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwProjectDataAdapter.Fill
        ' A typed set is filled directly. Any other DataSet is filled through a new
        ' vwProjectDataSet that is then merged into it.
        Me.vwProjectSet = TryCast(dataSet, vwProjectDataSet)
        If (Not (vwProjectSet) Is Nothing) Then
            Return Fill(vwProjectSet)
        Else
            vwProjectSet = New vwProjectDataSet
            Fill(vwProjectSet)
            dataSet.Merge(vwProjectSet)
            Return 0
        End If
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectDataAdapter.FillPage
        Me.vwProjectSet = TryCast(dataSet, vwProjectDataSet)
        If (Not (vwProjectSet) Is Nothing) Then
            Return FillPage(vwProjectSet, startRow, maxRows)
        Else
            vwProjectSet = New vwProjectDataSet
            FillPage(vwProjectSet, startRow, maxRows)
            dataSet.Merge(vwProjectSet)
            Return 0
        End If
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As vwProjectDataSet) As Integer Implements IvwProjectDataAdapter.Fill
        ' The stored values are turned back into arguments through ToString. A value left as
        ' Nothing throws on ToString, and the flag must read as "True" or "False" for
        ' Boolean.Parse.
        If (Not (fillDataParameters) Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), Boolean.Parse(fillDataParameters(2).Value.ToString()))
        Else
            ' Raised when no earlier Fill, FillPage or GetFillParameters call has created the
            ' stored parameters.
            Throw New ArgumentException
        End If
        Return 0
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As vwProjectDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectDataAdapter.FillPage
        If (Not (fillDataParameters) Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), Boolean.Parse(fillDataParameters(2).Value.ToString()), startRow, maxRows)
        Else
            Throw New ArgumentException
        End If
        Return 0
    End Function
#End Region

    Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
    
  Dim totalRowCount As Integer
        ' filterString from Filter is placed between WHERE and the fixed search conditions.
        Me.m_WhereString = " WHERE " + filterString + " " & _
    " (TM1.[ProjectNo] like '%' + @strProjectNo + '%' and TM1.[ProjectName] like '%' + @strProjectName + '%') AND (TM1.[ProjectIsActive] = @blnIsActive)"
    If maxRows >= 0 Then
    ' A first page needs no skipping, so a plain TOP maxRows query is enough; maxRows 0 gives TOP
    ' 0 and no rows.
    If startRow = 0 Then
            scmdbuf = "SELECT TOP " & maxRows.ToString & " " & _
      " TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectDate], TM1.[ProjectIsActive] FROM [Project] TM1" & _
      m_WhereString + "" + orderString + ""
    Else
      If String.Compare(m_WhereString.TrimEnd(New Char() {Chr(32)}), "".TrimEnd(New Char() {Chr(32)}), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
        Me.sWhereSep = " WHERE "
      Else
      Me.sWhereSep = " AND "
    End If
    totalRowCount = GetInternalRecordCount(Me.AV8strProj, Me.AV9strProj, Me.AV10blnIsA)
    ' Example: with 25 matches, startRow 20 and maxRows 10 give 5; startRow 30 gives 0; 40 matches
    ' give the full 10.
    Me.m_TopRowCount = CInt(IIf(totalRowCount >= startRow + maxRows, maxRows, IIf(totalRowCount >= startRow, totalRowCount - startRow, 0)))
    If m_TopRowCount = 0 Then Exit Sub
    ' The innermost TOP startRow query picks the IDs to skip, the middle query takes the next
    ' maxRows IDs not among them, and the outer query fetches their columns. Each level uses the
    ' same orderString, so pages follow the same order.
    scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectDate], TM1.[ProjectIsActive] FROM [Project] TM1 " & _
        "WHERE TM1.[ProjectID] IN ( " & _
      "SELECT TOP " & maxRows.ToString & " " & _
      " TM1.[ProjectID] " & _
      " FROM [Project] TM1" + _
      m_WhereString + "" + sWhereSep & "TM1.[ProjectID] NOT IN ( " & _
      "SELECT TOP " & startRow.ToString & " " & _
      " TM1.[ProjectID] " & _
      " FROM [Project] TM1" + _
      m_WhereString + "" + orderString & ")" & orderString & ")" + orderString + ""
    End If
    Else
        ' A negative maxRows reads every matching row with no TOP.
        scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectDate], TM1.[ProjectIsActive] FROM [Project] TM1" + _
      m_WhereString + "" + orderString + " "
    End If

  Me.cmProjectSelect2 = Me.connDefault.GetCommand(scmdbuf, false)

  If cmProjectSelect2.IDbCommand.Parameters.Count = 0 Then
    cmProjectSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectNo", DbType.AnsiString, 50))
    cmProjectSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString, 50))
    cmProjectSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
  End If

  ' Pads the texts stored by Fill or FillPage, in the same way as GetInternalRecordCount pads its
  ' arguments.
  Me.lV8strProj = StringUtil.PadRight(StringUtil.RTrim(Me.AV8strProj), 50, "%")
  Me.lV9strProj = StringUtil.PadRight(StringUtil.RTrim(Me.AV9strProj), 50, "%")
  cmProjectSelect2.SetParameter(0, lV8strProj)
  cmProjectSelect2.SetParameter(1, lV9strProj)
  cmProjectSelect2.SetParameter(2, Me.AV10blnIsA)
  cmProjectSelect2.ErrorMask = cmProjectSelect2.ErrorMask Or ErrorMask.NoRows
  ' The loop reads columns before its first Read, so it relies on FetchData leaving the reader on
  ' the first row and setting HasMoreRows.
  ProjectSelect2 = cmProjectSelect2.FetchData

  Dim iCount As Integer = 0
  ' The iCount test caps a page at maxRows rows; with maxRows -1 it never stops the loop.
  While cmProjectSelect2.HasMoreRows AndAlso (iCount <> maxRows)
    ' Each getter sets its null flag for this row, and the flag picks DBNull over the returned
    ' default value below.
    Me.m_ProjectID = dsDefault.Db.GetInt32(ProjectSelect2, 0, m__ProjectIDIsNull)
    Me.m_ProjectNo = dsDefault.Db.GetString(ProjectSelect2, 1, m__ProjectNoIsNull)
    Me.m_ProjectName = dsDefault.Db.GetString(ProjectSelect2, 2, m__ProjectNameIsNull)
    Me.m_ProjectDate = dsDefault.Db.GetDateTime (ProjectSelect2, 3, m__ProjectDateIsNull )
    Me.m_ProjectIsActive = dsDefault.Db.GetBoolean (ProjectSelect2, 4, m__ProjectIsActiveIsNull )
    ' The new row stays detached until AddRowProject adds it to the table.
    rowProject = vwProjectSet.Project.NewProjectRow()
    rowProject("ProjectID") = IIf ( m__ProjectIDIsNull, Convert.DBNull, Me.m_ProjectID )
    rowProject("ProjectNo") = IIf ( m__ProjectNoIsNull, Convert.DBNull, Me.m_ProjectNo )
    rowProject("ProjectName") = IIf ( m__ProjectNameIsNull, Convert.DBNull, Me.m_ProjectName )
    rowProject("ProjectDate") = IIf ( m__ProjectDateIsNull, Convert.DBNull, Me.m_ProjectDate )
    rowProject("ProjectIsActive") = IIf ( m__ProjectIsActiveIsNull, Convert.DBNull, Me.m_ProjectIsActive )
    AddRowProject()
    iCount = iCount + 1
    cmProjectSelect2.HasMoreRows = ProjectSelect2.Read()
  End While
  ProjectSelect2.Close
' Fill and FillPage call Cleanup again in their Finally blocks after this.
Cleanup
End Sub

    ' Cleanup procedure
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowProject()
        Me.vwProjectSet.Project.AddProjectRow(rowProject)
        ' Marks the added row Unchanged, so the dataset does not report it as a pending insert.
        rowProject.AcceptChanges()
    End Sub

#Region "FILTER"
    Public Property Filter() As String Implements IvwProjectDataAdapter.Filter
        Get
            Filter = filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' Only the derived string is used in SQL, and it takes effect at the next fill.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
#End Region

#Region "CODE GENERATOR PROGRAM"
    ' -------------------------------------------------------------------------------
    '    Begin: Code generator program
    ' -------------------------------------------------------------------------------
    Private Sub Init_order_Project()
        
    ' Assigns through the Order property, since Visual Basic names are case-insensitive.
    order = new ArrayList()    
  End Sub

    ''' <summary>
    ''' Member values 0 to 4 index attributeNames, so their order must match that array.
    ''' </summary>
    Enum Attribute
    ProjectID
    ProjectNo
    ProjectName
    ProjectDate
    ProjectIsActive
  End Enum
    ''' <summary>
    ''' Each name carries the TM1 alias used in executePrivate, so ORDER BY entries resolve inside
    ''' the aliased queries.
    ''' </summary>
    Private Shared attributeNames() As String = _
  New String(4) {"TM1.[ProjectID]", "TM1.[ProjectNo]", "TM1.[ProjectName]", "TM1.[ProjectDate]", "TM1.[ProjectIsActive]"}

    Public Overloads Shared Function GetAttributeName(ByVal attribute As vwProjectDataAdapter.Attribute) As String
        ' A value outside the enum range throws IndexOutOfRangeException.
        GetAttributeName = attributeNames(attribute)    
  End Function

    Public Class OrderAttribute
        Public OrderAttributeName As vwProjectDataAdapter.Attribute
    Public OrderAttributeAscending As Boolean
    Public OrderAttributeString As String
        Public Sub New(ByVal attributeName As vwProjectDataAdapter.Attribute, ByVal ascending As Boolean)
       OrderAttributeName = attributeName
      OrderAttributeAscending = ascending
      ' The column text is resolved when the attribute is created, so GetOrderString needs no
      ' lookup.
      OrderAttributeString = attributeNames(OrderAttributeName)
    End Sub
        Public Sub New(ByVal attributeName As vwProjectDataAdapter.Attribute)
       OrderAttributeName = attributeName
      OrderAttributeAscending = True
      OrderAttributeString = attributeNames(OrderAttributeName)
    End Sub
  End Class

    ''' <summary>
    ''' Resets all per-call fields so nothing from a previous fill carries into the next one.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
  resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly)
    AV8strProj = ""
  AV9strProj = ""
  AV10blnIsA = False
    scmdbuf = ""
    m_WhereString = ""
    lV8strProj = ""
    lV9strProj = ""
    m_RecordCount = 0
    sWhereSep = ""
    m_TopRowCount = 0
    m__ProjectIDIsNull = False
    m_ProjectID = 0
    m__ProjectNoIsNull = False
    m_ProjectNo = ""
    m__ProjectNameIsNull = False
    m_ProjectName = ""
    m__ProjectDateIsNull = False
    m_ProjectDate = New DateTime
    m__ProjectIsActiveIsNull = False
    m_ProjectIsActive = False
    ' A stored transaction is kept while it still has a connection; otherwise the thread slot's
    ' transaction, possibly Nothing, is used.
    If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
      Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(SampleTrackingSystemDK.DeklaritTransaction.TransactionSlotName)), IDbTransaction)
    End If
  
  End Sub

#End Region

End Class
