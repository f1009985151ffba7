Imports System.Data.Common
Imports Deklarit.Data
Imports System.Resources

''' <summary>
''' vwSampleByProjectIDDataAdapter implements the default DataAdapter (or TableAdapter) for the vwSampleByProjectIDDataSet DataSet.
''' </summary>
Public Class vwSampleByProjectIDDataAdapter
    Implements IDataAdapter, IvwSampleByProjectIDDataAdapter

#Region " Member variables and properties "

    ''' <summary>
    ''' Target of the current fill; rows are added to its Sample table.
    ''' </summary>
    Private vwSampleByProjectIDSet As vwSampleByProjectIDDataSet
    Private daCurrentTransaction As IDbTransaction 'Current Transaction

#Region " Filters and orders "

    ''' <summary>
    ''' Returns or sets the current Transaction.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    'Strings to store parameters used for filters and orders.
    Private filterCondition As String 'String expression
    Private filterString As String 'Filter string

    'Parameters storing the where clauses and the orders for the Source to be used in case of paging
    Private filterStringCond As String
    ''' <summary>
    ''' Both strings are rebuilt from Order before each fill. Only orderString is used in the
    ''' queries built here.
    ''' </summary>
    Private orderString As String 'Specifies order for paging
    Private reverseOrderString As String 'Specifies reverse order for paging

    'Class storing order attributes
    Public Class OrderAttribute
        ''' <summary>
        ''' OrderAttributeString is looked up once, when the object is built. ProjectID, for
        ''' example, gives TM1.[ProjectID].
        ''' </summary>
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

        Public Sub New(ByVal attributeName As Attribute)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

    End Class

    'Array storing order attributes.
    Private orderArray As ArrayList

    ''' <summary>
    ''' Returns or sets the orders for the select statement.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

#End Region '/* Filters and orders */

#Region " FillParameters "

    Private fillDataParameters() As DbParameter

#End Region

#End Region '/* Member variables and properties */

#Region " Public Constructor "

    ''' <summary>
    ''' Constructor for the DataAdapter.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' dsDefault is created once here. Each fill takes its connection from it, passing the
        ' current transaction.
        dsDefault = New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        ' The default order is built here so orderString is set before the first fill. It is
        ' rebuilt on every fill.
        Init_order_Sample()
        Me.orderString = GetOrderString(Order, True)
        Me.reverseOrderString = GetOrderString(Order, False)
    End Sub

#End Region '/* Public Constructor */

#Region "OrderString and AttributeNames "

    ''' <summary>
    ''' Returns a string indicating the order in which data is to be displayed.
    ''' </summary>
    ''' <param name="ListOrder">Specifies an arraylist holding the order on attributes.</param>
    ''' <returns>The ORDER BY clause for the given attributes.</returns>
    Public Overloads Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        ' Example: Order = [ProjectID ascending, SampleName descending] with AscendingOrder
        ' True gives " ORDER BY  TM1.[ProjectID],  TM1.[SampleName] DESC".
        Dim orderAttr As OrderAttribute
        Dim orderByString As String = ""
        Dim separator As String = ""

        ' An empty list yields an empty string, so the query then has no ORDER BY at all.
        If ListOrder.Count > 0 Then
            separator = " ORDER BY "
        End If

        For Each orderAttr In ListOrder
            ' With AscendingOrder False every direction flips: ascending attributes get DESC
            ' and descending ones lose it. That gives the reverse order.
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderByString += separator + " " + orderAttr.OrderAttributeString
            Else
                orderByString += separator + " " + orderAttr.OrderAttributeString + " DESC"
            End If
            ' After the first attribute the prefix becomes a comma, so all attributes join
            ' into one clause.
            separator = ", "
        Next

        Return orderByString

    End Function

#End Region

#Region " IDataAdapter Members "

    ''' <summary>
    ''' Returns the way in which the source mapping is done.
    ''' </summary>
    Public Property MissingMappingAction() As MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            ' The setter is ignored; the value is always Passthrough.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' Returns the way in which the source schema is handled.
    ''' </summary>
    Public Property MissingSchemaAction() As MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            ' The setter is ignored; the value is always Ignore.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' Returns the schema table mappings.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            ' A new empty collection is returned on each call, so mappings added to it are not
            ' kept.
            Return New DataTableMappingCollection()

        End Get
    End Property

    ''' <summary>
    ''' Defines a schema in the Recordset Object.
    ''' </summary>
    ''' <param name="dataSet">Specifies the DataSet to be filled.</param>
    ''' <param name="schemaType">Specifies the schema to be used.</param>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim tables As DataTable() = New DataTable(dataSet.Tables.Count - 1) {}

        dataSet.Tables.CopyTo(tables, 0)
        Return tables

    End Function

    ''' <summary>
    ''' Updating is not supported; always throws an InvalidOperationException.
    ''' </summary>
    ''' <param name="dataSet">Specifies the DataSet that will be updated based on the virtual table.</param>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        Throw New InvalidOperationException
    End Function

    ''' <summary>
    ''' Returns an array of IDataParameter.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        ' The array is built once and then reused. Its single entry describes intProjectID as
        ' Int32 and has no value when created.
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim pintProjectID As DbParameter = factory.CreateParameter()
            pintProjectID.ParameterName = "intProjectID"
            pintProjectID.DbType = DbType.Int32
            fillDataParameters = New DbParameter() {pintProjectID}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Method setting the value of FillParameters.
    ''' </summary>
    ''' <param name="intProjectID">Parameter containing the FillParameters.</param>
    Private Sub SetFillParameters(ByVal intProjectID As System.Int32)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        Me.fillDataParameters(0).Value = intProjectID
    End Sub

#End Region '/* IDataAdapter */

#Region " Public Fill Methods "

    ''' <summary>
    ''' Fills the dataset with data returned by the query.
    ''' </summary>
    ''' <param name="dataSet">Specifies the Recordset.</param>
    ''' <returns>Always returns 0.</returns>
    Public Overridable Function Fill(ByVal dataSet As vwSampleByProjectIDDataSet, ByVal intProjectID As System.Int32) As Integer Implements IvwSampleByProjectIDDataAdapter.Fill
        ' Initialize must run first. It resets AV8intProj to 0 and takes the thread's
        ' transaction when none is set, and the connection call below then uses that
        ' transaction.
        Me.Initialize()
        connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.vwSampleByProjectIDSet = dataSet
        SetFillParameters(intProjectID)
        ' executePrivate reads the project ID from AV8intProj, not from its arguments, so it
        ' must be set after Initialize.
        AV8intProj = intProjectID

        ' Rebuilt here so changes made to Order after construction take effect.
        Me.orderString = GetOrderString(Order, True)
        Me.reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow 0 with maxRows -1 reads every row, because the row counter never equals
            ' -1.
            Me.executePrivate(0, -1)
        Finally
            Cleanup()
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Fills the dataset with data returned by the query supporting paging.
    ''' </summary>
    ''' <param name="dataSet">Specifies the Recordset.</param>
    ''' <returns>Always returns 0.</returns>
    Public Overridable Function FillPage(ByVal dataSet As vwSampleByProjectIDDataSet, ByVal intProjectID As System.Int32, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleByProjectIDDataAdapter.FillPage
        Me.Initialize()
        connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.vwSampleByProjectIDSet = dataSet
        SetFillParameters(intProjectID)
        AV8intProj = intProjectID

        Me.orderString = GetOrderString(Order, True)
        Me.reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow is zero-based; maxRows caps how many rows are added.
            Me.executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Returns the total number of records.
    ''' </summary>
    ''' <returns>Returns an integer value.</returns>
    Public Overridable Function GetRecordCount(ByVal intProjectID As System.Int32) As Integer Implements IvwSampleByProjectIDDataAdapter.GetRecordCount
        Try
            Me.Initialize()
            SetFillParameters(intProjectID)
            ' The count uses only the project ID. Filter and paging are not applied, so this
            ' is the total for the whole project.
            Return GetInternalRecordCount(intProjectID)
        Finally
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount(ByVal intProjectID As System.Int32) As Integer
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Dim sWhereClause As String = " WHERE T1.[ProjectID] = @intProjectID"
        Me.scmdbuf = "SELECT COUNT(*)" _
         & " FROM ([Sample] T1 INNER JOIN [Project] T2 ON T2.[ProjectID] = T1.[ProjectID])" _
         & sWhereClause & "  " 'Added spaces to prevent BOL.

        Me.cmSampleSelect1 = Me.connDefault.GetCommand(Me.scmdbuf, False)
        If Me.cmSampleSelect1.IDbCommand.Parameters.Count = 0 Then
            Me.cmSampleSelect1.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@intProjectID", DbType.Int32))
        End If
        ' SetParameter(0, ...) relies on @intProjectID being the only parameter, at index 0.
        Me.cmSampleSelect1.SetParameter(0, intProjectID)
        Me.cmSampleSelect1.ErrorMask = Me.cmSampleSelect1.ErrorMask Or Deklarit.Data.ErrorMask.NoRows
        Me.SampleSelect1 = Me.cmSampleSelect1.FetchData()
        If Me.SampleSelect1.IsDBNull(0) Then
            Me.m_RecordCount = 0
        Else
            Me.m_RecordCount = Me.SampleSelect1.GetInt32(0)
        End If
        Me.SampleSelect1.Close()
        Return Me.m_RecordCount


    End Function

    ''' <summary>
    ''' Fills the dataset with data returned by the query.
    ''' </summary>
    ''' <param name="dataSet">Specifies the DataSet to be filled.</param>
    ''' <returns>Always returns 0.</returns>
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IvwSampleByProjectIDDataAdapter.Fill, IDataAdapter.Fill

        ' Any DataSet that is not a vwSampleByProjectIDDataSet gets the rows through Merge from a
        ' new typed set.
        vwSampleByProjectIDSet = TryCast(dataSet, vwSampleByProjectIDDataSet)

        If Not vwSampleByProjectIDSet Is Nothing Then
            Return Fill(vwSampleByProjectIDSet)
        Else
            vwSampleByProjectIDSet = New vwSampleByProjectIDDataSet()
            Fill(vwSampleByProjectIDSet)
            dataSet.Merge(vwSampleByProjectIDSet)
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Fills the dataset with data returned by the query supporting paging.
    ''' </summary>
    ''' <param name="dataSet">Specifies the DataSet to be filled.</param>
    ''' <returns>Always returns 0.</returns>
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleByProjectIDDataAdapter.FillPage

        vwSampleByProjectIDSet = TryCast(dataSet, vwSampleByProjectIDDataSet)

        If Not vwSampleByProjectIDSet Is Nothing Then
            Return FillPage(vwSampleByProjectIDSet, startRow, maxRows)
        Else
            vwSampleByProjectIDSet = New vwSampleByProjectIDDataSet()
            FillPage(vwSampleByProjectIDSet, startRow, maxRows)
            dataSet.Merge(vwSampleByProjectIDSet)
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Fills the dataset with data returned by the query, using the stored fill parameters.
    ''' </summary>
    ''' <param name="dataSet">Specifies the DataSet to be filled.</param>
    ''' <returns>Always returns 0.</returns>
    Public Overridable Function Fill(ByVal dataSet As vwSampleByProjectIDDataSet) As Integer Implements IvwSampleByProjectIDDataAdapter.Fill

        ' Reuses the project ID held in the stored fill parameter. Throws ArgumentException
        ' when no parameters have been created yet.
        If Not Me.fillDataParameters Is Nothing Then
            Fill(dataSet, Int32.Parse(Me.fillDataParameters(0).Value.ToString()))
        Else
            Throw New System.ArgumentException
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Fills the dataset with data returned by the query supporting paging.
    ''' </summary>
    ''' <param name="dataSet">Specifies the DataSet to be filled.</param>
    ''' <returns>Always returns 0.</returns>
    Public Overridable Function FillPage(ByVal dataSet As vwSampleByProjectIDDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleByProjectIDDataAdapter.FillPage

        ' Same rule as Fill: the project ID comes from the stored fill parameter.
        If Not Me.fillDataParameters Is Nothing Then
            FillPage(dataSet, Int32.Parse(Me.fillDataParameters(0).Value.ToString()), startRow, maxRows)
        Else
            Throw New System.ArgumentException
        End If
        Return 0

    End Function

#End Region '/* Public Fill Methods */

#Region " Private Fill the dataset"

    ''' <summary>
    ''' This method performs Fill action on DataSet.
    ''' </summary>
    ''' <param name="startRow">Specifies the start row.</param>
    ''' <param name="maxRows">Specifies the Max number of rows.</param>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        ' filterString sits directly between WHERE and the ProjectID test, so it must be empty
        ' or end with a connective such as AND.
        m_WhereString = " WHERE " + filterString + "  TM1.[ProjectID] = @intProjectID" 'Added spaces to prevent BOL.

        ' A maxRows below 0 means no limit. A page starting at row 0 uses TOP. Later pages
        ' number the rows with ROW_NUMBER and keep only a window.
        If maxRows >= 0 Then
            If startRow = 0 Then
                Me.scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleLocation], TM1.[ProjectID], T2.[ProjectName] " _
                 & " FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" _
                 & m_WhereString & "" _
                 & orderString & "" 'Added spaces to prevent BOL.
            Else
                Dim sWhereClause As String = m_WhereString
                If sWhereClause.TrimEnd(" ") = "".TrimEnd(" ") Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' Example: startRow 20 with maxRows 10 keeps DK_PAGENUM 21 to 30. ROW_NUMBER
                ' needs an ORDER BY, so Order must not be empty on this path.
                Me.scmdbuf = " SELECT * FROM ( " _
                & "SELECT  TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleLocation], TM1.[ProjectID], T2.[ProjectName], ROW_NUMBER() OVER  ( " _
                & orderString _
                 & " ) AS DK_PAGENUM  " _
                 & " FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID]) " _
                 & m_WhereString _
                 & " ) AS DK_PAGE WHERE DK_PAGENUM BETWEEN " & (startRow + 1).ToString() & " AND " & (startRow + maxRows).ToString() 'Added spaces to prevent BOL.
            End If
        Else
            Me.scmdbuf = "SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleLocation], TM1.[ProjectID], T2.[ProjectName]" _
            & " FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" _
             & m_WhereString + "" _
             & orderString + " " 'Added spaces to prevent BOL.
        End If


        Me.cmSampleSelect2 = Me.connDefault.GetCommand(Me.scmdbuf, False)
        If Me.cmSampleSelect2.IDbCommand.Parameters.Count = 0 Then
            Me.cmSampleSelect2.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@intProjectID", DbType.Int32))
        End If
        ' The parameter value comes from AV8intProj, which is set by the public fill methods.
        Me.cmSampleSelect2.SetParameter(0, AV8intProj)
        Me.cmSampleSelect2.ErrorMask = Me.cmSampleSelect2.ErrorMask Or Deklarit.Data.ErrorMask.NoRows
        ' FetchData leaves the first row current. HasMoreRows is then refreshed from Read() at
        ' the end of each pass.
        Me.SampleSelect2 = Me.cmSampleSelect2.FetchData()

        Dim reccount As Integer = 0

        ' The counter stops the loop after maxRows rows. With maxRows -1 it never matches, so
        ' all rows are read.
        While Me.cmSampleSelect2.HasMoreRows And reccount <> maxRows
            ' Columns are read by position: 1 SampleNo, 2 SampleName, 3 SampleLocation, 4
            ' ProjectID, 5 ProjectName. Each read sets its IsNull flag.
            Me.m_SampleNo = Me.dsDefault.Db.GetString(Me.SampleSelect2, 1, Me.m__SampleNoIsNull)
            Me.m_SampleName = Me.dsDefault.Db.GetString(Me.SampleSelect2, 2, Me.m__SampleNameIsNull)
            Me.m_SampleLocation = Me.dsDefault.Db.GetString(Me.SampleSelect2, 3, Me.m__SampleLocationIsNull)
            Me.m_ProjectID = Me.dsDefault.Db.GetInt32(Me.SampleSelect2, 4, Me.m__ProjectIDIsNull)
            Me.m_ProjectName = Me.dsDefault.Db.GetString(Me.SampleSelect2, 5, Me.m__ProjectNameIsNull)

            Me.m_ProjectName = Me.dsDefault.Db.GetString(Me.SampleSelect2, 5, Me.m__ProjectNameIsNull)

            Me.rowSample = Me.vwSampleByProjectIDSet.Sample.NewSampleRow

            ' IIf returns Object. When the flag is set, the column gets DBNull instead of the
            ' field value.
            Me.rowSample.Item("SampleNo") = IIf(Me.m__SampleNoIsNull, System.Convert.DBNull, Me.m_SampleNo)
            Me.rowSample.Item("SampleName") = IIf(Me.m__SampleNameIsNull, System.Convert.DBNull, Me.m_SampleName)
            Me.rowSample.Item("SampleLocation") = IIf(Me.m__SampleLocationIsNull, System.Convert.DBNull, Me.m_SampleLocation)
            Me.rowSample.Item("ProjectID") = IIf(Me.m__ProjectIDIsNull, System.Convert.DBNull, Me.m_ProjectID)
            Me.rowSample.Item("ProjectName") = IIf(Me.m__ProjectNameIsNull, System.Convert.DBNull, Me.m_ProjectName)
            AddRowSample()
            reccount = reccount + 1
            Me.cmSampleSelect2.HasMoreRows = Me.SampleSelect2.Read()
        End While
        Me.SampleSelect2.Close()
        Cleanup()

    End Sub

    Private Sub AddRowSample()

        vwSampleByProjectIDSet.Sample.AddSampleRow(rowSample)
        ' AcceptChanges marks each loaded row Unchanged, so the filled dataset reports no
        ' pending changes.
        rowSample.AcceptChanges()

    End Sub

    Public Property Filter() As String Implements IvwSampleByProjectIDDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' Only the processed filterString goes into the SQL; filterCondition keeps the raw
            ' text for the getter.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property


    Private Sub Init_order_Sample()
        Me.Order = New ArrayList()
        ' ProjectID ascending is the default order. Replacing Order changes it for the next
        ' fill.
        Me.Order.Add(New OrderAttribute(Attribute.ProjectID, True))
    End Sub

    ' The attribute names, one for each order attribute.
    Private Shared attributeNames() As String = {"TM1.[SampleNo]", "TM1.[SampleName]", "TM1.[SampleLocation]", "TM1.[ProjectID]", "T2.[ProjectName]"}

    ' Type-safe enumeration of the order attributes.
    Enum Attribute
        ''' <summary>
        ''' The enum values index attributeNames, so both must stay in the same order. Adding an
        ''' attribute needs an entry in each.
        ''' </summary>
        SampleNo = 0
        SampleName = 1
        SampleLocation = 2
        ProjectID = 3
        ProjectName = 4
    End Enum

    ' Returns the name of the specified attribute.
    ' SampleNo; The name of the SampleNo attribute.
    ' SampleName; The name of the SampleName attribute.
    ' SampleLocation; The name of the SampleLocation attribute.
    ' ProjectID; The name of the ProjectID attribute.
    ' ProjectName; The name of the ProjectName attribute.
    Public Shared Function GetAttributeName(ByVal attr As Attribute) As String
        ' Throws IndexOutOfRangeException for a value outside 0 to 4.
        Return attributeNames(attr)
    End Function

#End Region '/* Private Fill the dataset */

#Region " Initialize and Cleanup "

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

#End Region '/* Initialize and Cleanup */

#Region " Variable Declarations "

    Private dsDefault As DataStore
    Dim resManager As ResourceManager
    Dim resourceManagerTables As ResourceManager
    Dim connDefault As ReadWriteConnection
    Dim cmSampleSelect1 As ReadWriteCommand
    Dim SampleSelect1 As IDataReader
    Dim AV8intProj As Integer
    Private m_RecordCount As Integer
    Private m_ProjectID As Integer
    Private cmSampleSelect2 As ReadWriteCommand
    Private SampleSelect2 As IDataReader
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m__SampleNoIsNull As Boolean
    Private m__SampleNameIsNull As Boolean
    Private m__SampleLocationIsNull As Boolean
    Private m__ProjectIDIsNull As Boolean
    Private m__ProjectNameIsNull As Boolean
    Private m_SampleNo As String
    Private m_SampleName As String
    Private m_SampleLocation As String
    Private m_ProjectName As String
    Private rowSample As vwSampleByProjectIDDataSet.SampleRow
#End Region

#Region " Initialize "

    Private Sub Initialize()
        Me.resManager = Deklarit.Utils.ResourceManager.Instance
        Me.resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        AV8intProj = 0
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m__SampleNoIsNull = False
        m_SampleNo = ""
        m__SampleNameIsNull = False
        m_SampleName = ""
        m__SampleLocationIsNull = False
        m_SampleLocation = ""
        m__ProjectIDIsNull = False
        m_ProjectID = 0
        m__ProjectNameIsNull = False
        m_ProjectName = ""
        ' An explicit Transaction takes precedence. Otherwise the one stored in the thread's
        ' named data slot is used, which may be Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

#End Region

End Class
