' Loads the Project rows whose ProjectName equals a given name into a vwProjectByNameDataSet,
' either all at once or one page at a time, and can also count those rows. Every public Fill or
' FillPage overload ends at the string form. That form runs Initialize, opens a connection from
' the shared DataStore, stores the name, rebuilds the ORDER BY text from Order, and calls
' executePrivate inside a Try whose Finally runs Cleanup. executePrivate builds the SQL from
' Filter, Order and the page bounds, then adds each row to the typed set as already accepted.
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports System.Collections
Imports System.Reflection
Imports System.Resources
Imports System.Configuration
Imports Deklarit.Data

Public Class vwProjectByNameDataAdapter
    Implements System.Data.IDataAdapter
    Implements IvwProjectByNameDataAdapter

	#Region " Private fields "
    ''' <summary>
    ''' Target set used by executePrivate and AddRowProject; each Fill or FillPage overload replaces
    ''' it before reading.
    ''' </summary>
    Private vwProjectByNameSet As vwProjectByNameDataSet
    ''' <summary>
    ''' Passed to GetReadWriteConnection. Initialize refills it from the thread's transaction slot
    ''' when it is Nothing or its Connection is Nothing.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' Holds Filter exactly as set; filterString holds the text from AddFilterString that
    ''' executePrivate places in the WHERE clause.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    ''' <summary>
    ''' Each element is cast to OrderAttribute in GetOrderString, so any other element type fails
    ''' there.
    ''' </summary>
    Private orderArray As ArrayList

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

	#End Region ' Private fields

    ''' <summary>
    ''' Order starts empty, so both order strings are empty until items are added to Order.
    ''' </summary>
    Public Sub New()
        Init_order_Project()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' The order strings are rebuilt from this list on every Fill and FillPage, so changes made
    ''' after construction still apply.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

	#Region "GetOrderString method"

    ''' <summary>
    ''' Items whose direction matches AscendingOrder are written plain and the others get DESC, so
    ''' False gives the reverse order. Example: ProjectName ascending then ProjectID descending
    ''' gives " ORDER BY  TM1.[ProjectName],  TM1.[ProjectID] DESC" for True and " ORDER BY
    ''' TM1.[ProjectName] DESC,  TM1.[ProjectID]" for False. An empty list gives an empty string.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim strResult As String = ""
        Dim strSeparator As String = ""
		
        ' ORDER BY precedes the first item and a comma precedes each later one.
        If ListOrder.Count > 0 Then strSeparator = " ORDER BY "

        For Each orderAttr In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                strResult += strSeparator + " " + orderAttr.OrderAttributeString
            Else
                strResult += strSeparator + " " + orderAttr.OrderAttributeString + " DESC"
            End If
            strSeparator = ", "
        Next

        Return strResult

    End Function

	#End Region 'GetOrderString method

	#Region "System.Data.IDataAdapter"
    ''' <summary>
    ''' Always reports Passthrough; the setter discards the value.
    ''' </summary>
    Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)

        End Set
    End Property

    ''' <summary>
    ''' Always reports Ignore; the setter discards the value.
    ''' </summary>
    Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)

        End Set
    End Property

    ''' <summary>
    ''' A new empty collection is returned on every read, so mappings added to it are not kept.
    ''' </summary>
    ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Return New System.Data.Common.DataTableMappingCollection()
        End Get
    End Property

    ''' <summary>
    ''' Returns the tables already in dataSet without reading any schema from the database, and
    ''' schemaType is not used. A set with no tables gives an empty array.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim dataTableArray As System.Data.DataTable() = New System.Data.DataTable(dataSet.Tables.Count - 1) {}
        dataSet.Tables.CopyTo(dataTableArray, 0)
        Return dataTableArray
    End Function

    ''' <summary>
    ''' Always throws InvalidOperationException; rows are only read through this adapter.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        Throw New System.InvalidOperationException
    End Function
	#End Region ' System.Data.IDataAdapter

	#Region "Fill and FillPage methods"

    ''' <summary>
    ''' Holds one parameter named strProjectName. It is created on first use and then reused, so the
    ''' name from a named call remains available to the overloads that take no name.
    ''' </summary>
    Private fillDataParameters As DbParameter()

    ''' <summary>
    ''' The provider factory is looked up only on the first call; later calls return the same array.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory( _
            "System.Data.SqlClient")

            Dim pstrProjectName As DbParameter = factory.CreateParameter()
            pstrProjectName.ParameterName = "strProjectName"
            pstrProjectName.DbType = DbType.AnsiString
            fillDataParameters = New DbParameter() {pstrProjectName}
          
        End If

        Return fillDataParameters

    End Function

    ''' <summary>
    ''' Makes sure the array exists before storing the name in its only element.
    ''' </summary>
    Private Sub SetFillParameters(ByVal strProjectName As String)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strProjectName
    End Sub


	#End Region ' Fill and FillPage methods

	#Region "Fill method (with string)"

    ''' <summary>
    ''' Always returns 0, not a row count. Because Cleanup runs in Finally, the DataStore is
    ''' disposed even when the query throws.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwProjectByNameDataSet, ByVal strProjectName As String) As Integer Implements IvwProjectByNameDataAdapter.Fill
        ' Resets per-call state and picks up the thread's transaction before the connection is
        ' requested.
        Initialize()

        'load select routine commands
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        vwProjectByNameSet = dataSet
        SetFillParameters(strProjectName)
        ' executePrivate and its count query take the name from AV8strProj, not from the fill
        ' parameter.
        AV8strProj = strProjectName

        ' Recomputed here so that changes made to Order since construction take effect.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow 0 with maxRows -1 selects the unpaged query in executePrivate.
            executePrivate(0, -1)
        Finally
            Cleanup()
        End Try

        Return 0
    End Function

	#End Region ' Fill method (with string)

	#Region "FillPage method (with string)"

    ''' <summary>
    ''' startRow is the number of matching rows to skip and maxRows is the page size; a negative
    ''' maxRows reads every row. Returns 0.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwProjectByNameDataSet, ByVal strProjectName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectByNameDataAdapter.FillPage
        Initialize()

		'load select routine commands
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        vwProjectByNameSet = dataSet
        SetFillParameters(strProjectName)
        AV8strProj = strProjectName

        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try

        Return 0
    End Function

	#End Region ' FillPage method (with string)
	
	#Region "GetRecordCount method (with string)"

    ''' <summary>
    ''' Cleanup runs in Finally after the count has been read.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strProjectName As String) As Integer Implements IvwProjectByNameDataAdapter.GetRecordCount
        Try
            Initialize()
            SetFillParameters(strProjectName)
            Return GetInternalRecordCount(strProjectName)
        Finally
            Cleanup()
        End Try
    End Function

    Dim m_RecordCount As Integer

    Private Function GetInternalRecordCount(ByVal strProjectName As String) As Integer

        'load select routine commands
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        Dim strWhereString1 As String = " WHERE [ProjectName] = @strProjectName"
        scmdbuf = "SELECT COUNT(*) " & _
        "FROM [Project]" & _
        strWhereString1 & _
           "  "
        cmProjectSelect1 = connDefault.GetCommand(scmdbuf, False)

        ' The parameter is added only when the command has none, so a command that already carries
        ' it does not get a second one.
        If cmProjectSelect1.IDbCommand.Parameters.Count = 0 Then cmProjectSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString, 50))

        cmProjectSelect1.SetParameter(0, strProjectName)

        ' ORs the NoRows flag into the flags already set on the command.
        cmProjectSelect1.ErrorMask = cmProjectSelect1.ErrorMask Or Deklarit.Data.ErrorMask.NoRows


        ProjectSelect1 = cmProjectSelect1.FetchData()
        If ProjectSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ProjectSelect1.GetInt32(0)
        End If
        ' Closed here, before executePrivate issues its own query.
        ProjectSelect1.Close()

        Return m_RecordCount

    End Function

	#End Region ' GetRecordCount method (with string)

	#Region "Fill method (with DataSet)"

    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer _
    Implements System.Data.IDataAdapter.Fill, IvwProjectByNameDataAdapter.Fill
        ' A vwProjectByNameDataSet is filled in place; any other DataSet gets the rows through
        ' Merge from a new typed set.
        vwProjectByNameSet = TryCast(dataSet, vwProjectByNameDataSet)
        If (Not vwProjectByNameSet Is Nothing) Then
            Return Fill(vwProjectByNameSet)
        Else
            vwProjectByNameSet = New vwProjectByNameDataSet
            Fill(vwProjectByNameSet)
            ' Merge copies the rows into the caller's set, matching tables by name.
            dataSet.Merge(vwProjectByNameSet)
            Return 0
        End If
    End Function

	#End Region ' Fill method (with DataSet)

	#Region "FillPage method (with DataSet)"

    ' Fetches the requested page of database rows into the specified DataSet table.
    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectByNameDataAdapter.FillPage
        vwProjectByNameSet = TryCast(dataSet, vwProjectByNameDataSet)
        If (Not vwProjectByNameSet Is Nothing) Then
            Return FillPage(vwProjectByNameSet, startRow, maxRows)
        Else
            vwProjectByNameSet = New vwProjectByNameDataSet
            FillPage(vwProjectByNameSet, startRow, maxRows)
            dataSet.Merge(vwProjectByNameSet)
            Return 0
        End If
    End Function

	#End Region ' FillPage method (with DataSet)

	#Region "Fill method (with custom data set type)"

    ''' <summary>
    ''' Reuses the name stored in the fill parameter by an earlier call. If the parameter array was
    ''' never created, it throws ArgumentException.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwProjectByNameDataSet) As Integer Implements IvwProjectByNameDataAdapter.Fill
        If (Not fillDataParameters Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString)
        Else
            Throw New ArgumentException
        End If

        Return 0
    End Function

	#End Region ' Fill method (with custom data set type)

	#Region "FillPage method (with custom data set type)"

    ''' <summary>
    ''' Same rule as the unnamed Fill, with the page bounds passed through.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwProjectByNameDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwProjectByNameDataAdapter.FillPage
        If (Not fillDataParameters Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString, startRow, maxRows)
        Else
            Throw New ArgumentException
        End If

        Return 0
    End Function

	#End Region ' FillPage method (with custom data set type)

	#Region "executePrivate method"

    Dim m_WhereString As String
    ''' <summary>
    ''' Chooses one of three query shapes. A negative maxRows reads every match, startRow 0 uses
    ''' SELECT TOP maxRows, and any other start takes the TOP maxRows IDs that are not among the
    ''' first startRow IDs in the same order. At most maxRows rows are added to the Project table of
    ''' the target set.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        ' filterString sits between WHERE and the name test and goes into the SQL text unchanged.
        m_WhereString = " WHERE " + filterString + "  TM1.[ProjectName] = @strProjectName"

        ' fill DataSet
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  TM1.[ProjectID], TM1.[ProjectName]" & _
                " " & _
                "FROM [Project] TM1" & _
                m_WhereString & "" & _
                       orderString & "" _
                       & ""
            Else
                Dim recordCount As Integer


                ' m_WhereString always starts with WHERE at this point, so the comparison is never
                ' equal and the separator becomes AND.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' calculate row number in current page
                recordCount = GetInternalRecordCount(AV8strProj)
                ' Rows left for this page. Example: with 25 matches, startRow 20 and maxRows 10,
                ' the test 25 >= 30 fails and 25 >= 20 holds, giving 5. With startRow 30 it is 0
                ' and nothing is read. Only this zero test uses the value; the query still asks
                ' for TOP maxRows.
                m_TopRowCount = IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
                If m_TopRowCount = 0 Then
                    Return
                End If

                ' The innermost subquery takes the first startRow IDs in Order, the middle one
                ' takes the next maxRows IDs, and the outer query returns their columns sorted
                ' again by orderString.
                scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectName]" & _
                " FROM [Project] TM1 WHERE TM1.[ProjectID] IN ( " & _
                "SELECT TOP " + maxRows.ToString() + " TM1.[ProjectID] " & _
                " FROM [Project] TM1" & _
                m_WhereString & "" & _
                sWhereSep & "TM1.[ProjectID] NOT IN ( " & "SELECT TOP " + startRow.ToString() + " TM1.[ProjectID] " & _
                " FROM [Project] TM1" & _
                m_WhereString & "" & _
                orderString & ")" & _
                  orderString & ")" & _
                  orderString & "" _
                  & ""
            End If
        Else
            ' With a negative maxRows there is no TOP, so every matching row is read.
            scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectName] FROM [Project] TM1" & _
m_WhereString & "" & _
               orderString & " " _
               & ""
        End If

        cmProjectSelect2 = connDefault.GetCommand(scmdbuf, False)

        ' As in the count query, the parameter is added only while the command has none.
        If cmProjectSelect2.IDbCommand.Parameters.Count = 0 Then cmProjectSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString, 50))

        cmProjectSelect2.SetParameter(0, AV8strProj)

        cmProjectSelect2.ErrorMask = cmProjectSelect2.ErrorMask Or Deklarit.Data.ErrorMask.NoRows


        ProjectSelect2 = cmProjectSelect2.FetchData()
        Dim intRow As Integer = 0
        ' intRow never equals a negative maxRows, so an unpaged fill ends only when the rows run
        ' out.
        Do While cmProjectSelect2.HasMoreRows AndAlso intRow <> maxRows
            ' These reads set the IsNull flags, which decide below whether DBNull is stored
            ' instead of the value.
            m_ProjectID = dsDefault.Db.GetInt32(ProjectSelect2, 0, m__ProjectIDIsNull)
            m_ProjectName = dsDefault.Db.GetString(ProjectSelect2, 1, m__ProjectNameIsNull)

            rowProject = vwProjectByNameSet.Project.NewProjectRow()
            rowProject("ProjectID") = IIf(m__ProjectIDIsNull, Convert.DBNull, m_ProjectID)
            rowProject("ProjectName") = IIf(m__ProjectNameIsNull, Convert.DBNull, m_ProjectName)

            AddRowProject()

			intRow += 1

            ' Moves to the next row; False ends the loop.
            cmProjectSelect2.HasMoreRows = ProjectSelect2.Read()
        Loop
        ProjectSelect2.Close()

        ' The DataStore is disposed here too; the calling Fill runs Cleanup again in its Finally.
        Cleanup()

    End Sub

	#End Region ' executePrivate method

	#Region "Cleanup method"

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

	#End Region ' Cleanup method

	#Region "AddRowProject method"

    ''' <summary>
    ''' AcceptChanges marks the row Unchanged, so loaded rows do not show up as additions to the
    ''' set.
    ''' </summary>
    Private Sub AddRowProject()
        vwProjectByNameSet.Project.AddProjectRow(rowProject)
        rowProject.AcceptChanges()
    End Sub

	#End Region ' AddRowProject method

	#Region "Filter property"

    ''' <summary>
    ''' The setter computes filterString immediately, and executePrivate reads only filterString.
    ''' </summary>
    Public Property Filter() As String Implements IvwProjectByNameDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

	#End Region ' Filter property

	#Region "Init_order_Project method"

    Private Sub Init_order_Project()
			Order = New ArrayList
	End Sub

	#End Region ' Init_order_Project method

	#Region "GetAttributeName method"

    ''' <summary>
    ''' Maps an Attribute to its column text by array index.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

	#End Region 'GetAttributeName method

	#Region " Data Access code "

    Private rowProject As vwProjectByNameDataSet.ProjectRow

	#Region "Private fields"

    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    ''' <summary>
    ''' Name used by executePrivate and the count query; set on each Fill and cleared by Initialize.
    ''' </summary>
    Private AV8strProj As String
    Private scmdbuf As String
	
	#Region "m__ProjectID member variable"

    Private m_ProjectID As Integer
    Private m__ProjectIDIsNull As Boolean

	#End Region '"m__ProjectID member variable"

	#Region "m__ProjectName member variable"

    Private m_ProjectName As String
    Private m__ProjectNameIsNull As Boolean
    Private sWhereSep As String
    Private m_TopRowCount As Integer

	#End Region '"m__ProjectName member variable"
	#End Region ' Private fields

	#Region "Attribute enum"

    Public Enum Attribute As Integer
        ProjectID
        ProjectName
    End Enum

    ''' <summary>
    ''' Indexed by Attribute value, so the entries must stay in the enum's order.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[ProjectID]", "TM1.[ProjectName]"}

	#End Region 'Attribute enum

	#Region "Class OrderAttribute"

    ''' <summary>
    ''' One sort key for Order; its column text is fixed at construction from attributeNames.
    ''' </summary>
    Public Class OrderAttribute

        ' Private fields 
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

        ''' <summary>
        ''' Direction defaults to ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

    End Class
	#End Region

	#Region "Initialize method"

    ''' <summary>
    ''' Clears the per-call fields so that no value from an earlier call reaches the SQL. Both
    ''' resource managers are assigned again on each call.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())

        AV8strProj = ""

        scmdbuf = ""
        m_WhereString = ""

        m_RecordCount = 0

        sWhereSep = ""
        m_TopRowCount = 0

        m__ProjectIDIsNull = False
        m_ProjectID = 0

        m__ProjectNameIsNull = False
        m_ProjectName = ""


        ' An explicitly set Transaction takes precedence. Otherwise, and once the kept one has
        ' ended, the thread's transaction slot is read again.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData( _
                                   System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub


	#End Region ' Initialize method

	#Region "Member variables"

    ''' <summary>
    ''' One DataStore per adapter, built from the SQL Server 2005 handler, the SqlClient provider,
    ''' Configuration.ConnectionString and the transaction slot name. Cleanup disposes it at the end
    ''' of each call.
    ''' </summary>
    Dim dsDefault As New Deklarit.Data.DataStore( _
        New SqlServer2005Handler, _
        "System.Data.SqlClient", _
        Configuration.ConnectionString, _
        DeklaritTransaction.TransactionSlotName)

    Dim connDefault As Deklarit.Data.ReadWriteConnection
    Dim cmProjectSelect1 As Deklarit.Data.ReadWriteCommand
    Dim ProjectSelect1 As IDataReader
    Dim cmProjectSelect2 As Deklarit.Data.ReadWriteCommand
    Dim ProjectSelect2 As IDataReader
#End Region

	#End Region ' Data Access code
End Class
