Imports System.Data.Common
Imports System.Globalization
Imports System.Reflection
Imports System.Threading

Imports Deklarit.Data

''' <summary>
''' Reads the rows of [Sample] joined to [Project] for one sample number into the Sample table of a
''' vwSampleCheckDataSet, either all matching rows (Fill) or one page of them (FillPage). Each
''' public fill runs Initialize, takes a connection, builds the SQL, loads the rows and then calls
''' Cleanup.
''' </summary>
Public Class vwSampleCheckDataAdapter
    Implements IDataAdapter, IvwSampleCheckDataAdapter
    ' Define the data set to be loaded.
    Private vwSampleCheckSet As vwSampleCheckDataSet
    ''' <summary>
    ''' Transaction that the connection is taken from. When it is Nothing or no longer has a
    ''' connection, Initialize replaces it with the transaction stored in the thread's named data
    ''' slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ' Define the filter conditions and ordering.
    Private filterCondition As String
    ''' <summary>
    ''' SQL text that QueryHelper.AddFilterString returns for Filter. It is spliced verbatim between
    ''' " WHERE " and the sample number condition. Before Filter is set it is Nothing, which VB's
    ''' &amp; operator treats as empty text.
    ''' </summary>
    Private filterString As String
    Private filterStringCond As String
    ''' <summary>
    ''' ORDER BY text built from Order. Fill and FillPage rebuild it on every call, so changes made
    ''' to Order between fills take effect.
    ''' </summary>
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ' Data Adapter assigned parameters.
    Private fillDataParameters As DbParameter()
    ' Define variables on which needed for filling
    Private rowSample As vwSampleCheckDataSet.SampleRow
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    Private m_ProjectID As Integer
    Private m_SampleID As Long
    Private m_SampleParentID As Long
    ''' <summary>
    ''' Last SQL text passed to GetCommand. The count query and the row query share it, so the count
    ''' taken during paging overwrites it before the row query is built.
    ''' </summary>
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String

    Private m_SampleDate As Date
    ''' <summary>
    ''' One null flag per selected column. Each is handed to the matching DataStore Db read in
    ''' executePrivate and then decides whether that column of the new row gets DBNull.
    ''' </summary>
    Private m__SampleIDIsNull As Boolean
    Private m__SampleNoIsNull As Boolean
    Private m__SampleNameIsNull As Boolean
    Private m__SampleParentIDIsNull As Boolean
    Private m__SampleBarCodeIsNull As Boolean
    Private m__SampleDateIsNull As Boolean
    Private m__SampleLocationIsNull As Boolean
    Private m__SampleNotesIsNull As Boolean
    Private m__ProjectNameIsNull As Boolean
    Private m__ProjectIDIsNull As Boolean
    Private AV8strSamp As String
    Private m_SampleNo As String
    Private m_SampleName As String
    Private m_SampleBarCode As String
    Private m_SampleLocation As String
    Private m_SampleNotes As String
    Private m_ProjectName As String

    'Accessor
    Private dsDefault As DataStore
    Private defaultResourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    Private connDefault As ReadWriteConnection
    Private cmSampleSelect1 As ReadWriteCommand
    Private SampleSelect1 As IDataReader
    Private cmSampleSelect2 As ReadWriteCommand
    Private SampleSelect2 As IDataReader

    ''' <summary>
    ''' Builds the DataStore for SQL Server through System.Data.SqlClient, using the configured
    ''' connection string and the transaction slot name. Order starts as an empty list, so both
    ''' order strings start as empty text.
    ''' </summary>
    Public Sub New()
        dsDefault = New DataStore( _
                        New SqlServer2005Handler(), _
                        "System.Data.SqlClient", _
                        Configuration.ConnectionString, _
                        DeklaritTransaction.TransactionSlotName)
        Init_order_Sample()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal newTransaction As IDbTransaction)
            daCurrentTransaction = newTransaction
        End Set
    End Property

    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal newOrder As ArrayList)
            orderArray = newOrder
        End Set
    End Property

    ''' <summary>
    ''' Example: a list holding SampleDate (ascending False) and then SampleNo (ascending True),
    ''' with AscendingOrder True, gives " ORDER BY  TM1.[SampleDate] DESC,  TM1.[SampleNo]". The
    ''' same list with False gives " ORDER BY  TM1.[SampleDate],  TM1.[SampleNo] DESC".
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderByString As String = ""
        Dim OrderSep As String = ""
        ' An empty list leaves OrderSep empty, so the loop never runs and the result is "" with no
        ' ORDER BY clause. Otherwise the first item is prefixed with " ORDER BY " and each later
        ' item with ", ".
        If ListOrder.Count > 0 Then
            OrderSep = " ORDER BY "
        End If
        Dim orderAttr As OrderAttribute
        For Each orderAttr In ListOrder
            ' An item is written bare when its direction equals AscendingOrder and with DESC
            ' otherwise. Passing False therefore flips every item, which is how reverseOrderString
            ' is produced.
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderByString &= OrderSep & " " & orderAttr.OrderAttributeString
            Else
                orderByString &= OrderSep & " " & orderAttr.OrderAttributeString & " DESC"
            End If
            OrderSep = ", "
        Next
        Return orderByString
    End Function

    ''' <summary>
    ''' The setter discards its value, so this property is Passthrough on every read.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' As with MissingMappingAction, the setter discards its value and Ignore is returned.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty collection on each read, so any mapping a caller adds to it is lost.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Return New DataTableMappingCollection()
        End Get
    End Property

    ''' <summary>
    ''' Returns the tables the dataset already holds, copied into an array. schemaType is not used
    ''' and no schema is read from the database.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim tables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(tables, 0)
        Return tables
    End Function

    ''' <summary>
    ''' The adapter only reads, so every call throws InvalidOperationException.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Update
        Throw New InvalidOperationException()
    End Function

    ''' <summary>
    ''' On first use, creates a single AnsiString parameter named strSampleNo through the SqlClient
    ''' provider factory and caches it in fillDataParameters. Later calls return that same array, so
    ''' its Value persists from one fill to the next.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim factory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim strSampleNoParameter As DbParameter = factory.CreateParameter
            strSampleNoParameter.ParameterName = "strSampleNo"
            strSampleNoParameter.DbType = DbType.AnsiString
            fillDataParameters = New DbParameter() {strSampleNoParameter}
        End If
        Return fillDataParameters
    End Function

    Private Sub SetFillParameters(ByVal strSampleNo As String)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        ' The value stored here is what the parameterless Fill and FillPage overloads reuse.
        fillDataParameters(0).Value = strSampleNo
    End Sub

    '/ Fill Dataset with DataSet Component
    Public Overridable Function Fill(ByVal dataSet As vwSampleCheckDataSet, ByVal strSampleNo As String) As Integer Implements IvwSampleCheckDataAdapter.Fill
        ' Initialize must come first: it resets the per-call state and may replace the
        ' transaction, and GetReadWriteConnection then reads daCurrentTransaction. The dataset and
        ' AV8strSamp must be set before executePrivate, which reads both.
        Initialize()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        vwSampleCheckSet = dataSet
        SetFillParameters(strSampleNo)
        AV8strSamp = strSampleNo
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow 0 with maxRows -1 selects the unlimited query. The read loop then never
            ' stops on count, because extracted never equals -1.
            executePrivate(0, -1)
        Finally
            Cleanup()
        End Try
        ' Returns 0 whatever number of rows was loaded. Cleanup in the Finally above runs even
        ' when the query throws.
        Return 0
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwSampleCheckDataSet, ByVal strSampleNo As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleCheckDataAdapter.FillPage
        Initialize()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        vwSampleCheckSet = dataSet
        SetFillParameters(strSampleNo)
        AV8strSamp = strSampleNo
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow is the number of leading rows to skip and maxRows the page size. A negative
            ' maxRows loads every row, like Fill.
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' The count uses only the sample number condition; Filter and Order do not enter the count
    ''' query. Cleanup runs after the count whether or not it succeeds.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strSampleNo As String) As Integer Implements IvwSampleCheckDataAdapter.GetRecordCount
        Try
            Initialize()
            SetFillParameters(strSampleNo)
            Return GetInternalRecordCount(strSampleNo)
        Finally
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount(ByVal strSampleNo As String) As Integer

        ' The connection is taken here rather than by the caller, so this method works both from
        ' GetRecordCount and from inside executePrivate during paging.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        Dim whereString As String
        whereString = " WHERE T1.[SampleNo] = @strSampleNo"

        scmdbuf = "SELECT " & "COUNT(*)" & " FROM " & "([Sample] T1 INNER JOIN [Project] T2 ON T2.[ProjectID] = T1.[ProjectID])" & whereString & "  "

        cmSampleSelect1 = connDefault.GetCommand(scmdbuf, False)
        ' The parameter is added only when the command has none, so a command returned with it
        ' already in place is not given a second one. SetParameter(0, …) then writes the value at
        ' index 0.
        If cmSampleSelect1.IDbCommand.Parameters.Count = 0 Then
            cmSampleSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSampleNo", DbType.AnsiString, 50))
        End If

        cmSampleSelect1.SetParameter(0, strSampleNo)
        cmSampleSelect1.ErrorMask = cmSampleSelect1.ErrorMask Or _
                ErrorMask.NoRows

        SampleSelect1 = cmSampleSelect1.FetchData()

        ' Turns a DBNull count into 0 instead of letting GetInt32 read it.
        If SampleSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = SampleSelect1.GetInt32(0)
        End If
        SampleSelect1.Close()

        Return m_RecordCount

    End Function

    ''' <summary>
    ''' When the dataset is already typed, the call is passed to the typed overload. Otherwise a
    ''' fresh typed set is filled and merged into the caller's dataset. Both paths rely on an
    ''' earlier call having stored a sample number in fillDataParameters.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwSampleCheckDataAdapter.Fill
        vwSampleCheckSet = TryCast(dataSet, vwSampleCheckDataSet)
        If (Not vwSampleCheckSet Is Nothing) Then
            Return Fill(vwSampleCheckSet)
        End If
        vwSampleCheckSet = New vwSampleCheckDataSet
        Fill(vwSampleCheckSet)
        dataSet.Merge(vwSampleCheckSet)
        Return 0
    End Function

    ''' <summary>
    ''' Same routing as the untyped Fill, but loads one page: startRow rows are skipped and at most
    ''' maxRows are loaded.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleCheckDataAdapter.FillPage
        vwSampleCheckSet = TryCast(dataSet, vwSampleCheckDataSet)
        If (Not vwSampleCheckSet Is Nothing) Then
            Return FillPage(vwSampleCheckSet, startRow, maxRows)
        End If
        vwSampleCheckSet = New vwSampleCheckDataSet
        FillPage(vwSampleCheckSet, startRow, maxRows)
        dataSet.Merge(vwSampleCheckSet)
        Return 0
    End Function

    Public Overridable Function Fill(ByVal dataSet As vwSampleCheckDataSet) As Integer Implements IvwSampleCheckDataAdapter.Fill
        ' Reuses the sample number stored by the last typed Fill, FillPage or GetRecordCount.
        ' Throws ArgumentException when the parameter array was never created.
        If Not (fillDataParameters Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString)
        Else
            Throw New ArgumentException
        End If
        Return 0
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwSampleCheckDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSampleCheckDataAdapter.FillPage
        If Not (fillDataParameters Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString, startRow, maxRows)
        Else
            Throw New ArgumentException
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Picks one of three SQL shapes: no limit when maxRows is negative, TOP maxRows when startRow
    ''' is 0, and nested NOT IN subqueries for later pages. It then reads each result row into the
    ''' Sample table.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        '/ Build sqlstatement sCmd for selecting data
        m_WhereString = " WHERE " & filterString & "  TM1.[SampleNo] = @strSampleNo"

        ' maxRows 0 still counts as limited. With startRow 0 it builds SELECT TOP 0, and the read
        ' loop also stops at once because extracted already equals maxRows.
        If Not (maxRows < 0) Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleParentID], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], T2.[ProjectName], TM1.[ProjectID] FROM " & "([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" & m_WhereString & "" & orderString & ""
            Else
                ' Note that this does not work well if the join conditions are not in the where clauses.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' In order to ensure that the procedure returns the correct number of rows.
                Dim recordCount As Integer = GetInternalRecordCount(AV8strSamp)
                ' Example: with 25 matching rows, startRow 20 and maxRows 10, 25 >= 30 fails and
                ' 25 >= 20 holds, so m_TopRowCount is 25 - 20 = 5. With only 15 rows both tests
                ' fail and the result is 0.
                m_TopRowCount = CInt(IIf(recordCount >= (startRow + maxRows), maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
                ' With no rows left to return, the method exits before querying; Fill and FillPage
                ' still call Cleanup in their Finally.
                If m_TopRowCount = 0 Then
                    Return
                End If
                ' The innermost subquery takes the first startRow SampleIDs in orderString order.
                ' The middle one takes the next maxRows IDs not among those, and the outer query
                ' returns the full rows for them in the same order. Example: startRow 20 and
                ' maxRows 10 give rows 21 to 30. Without an Order, SQL Server does not fix which
                ' rows TOP picks.
                scmdbuf = "SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleParentID], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], T2.[ProjectName], TM1.[ProjectID] FROM " & "([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" & " WHERE TM1.[SampleID]" & " IN ( SELECT TOP " & maxRows.ToString & " TM1.[SampleID] " & " FROM " & "([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" & m_WhereString & "" & sWhereSep & "TM1.[SampleID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[SampleID] " & " FROM " & "([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else ' no maxrows
            scmdbuf = "SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleParentID], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], T2.[ProjectName], TM1.[ProjectID] FROM " & "([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" & m_WhereString & "" & orderString & " "
        End If

        cmSampleSelect2 = connDefault.GetCommand(scmdbuf, False)
        If cmSampleSelect2.IDbCommand.Parameters.Count = 0 Then
            cmSampleSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSampleNo", DbType.AnsiString, 50))
        End If

        ' Binds the same sample number that the paging count used, so the count and the rows refer
        ' to the same sample.
        cmSampleSelect2.SetParameter(0, AV8strSamp)
        cmSampleSelect2.ErrorMask = cmSampleSelect2.ErrorMask Or _
                ErrorMask.NoRows

        SampleSelect2 = cmSampleSelect2.FetchData()

        Dim extracted As Integer = 0
        ' Stops once the reader has no more rows or maxRows rows have been loaded. The first pass
        ' reads the current row before any Read call.
        Do While cmSampleSelect2.HasMoreRows AndAlso extracted <> maxRows

            ' Ordinals 0 to 9 follow the column order of every SELECT list above, so a change to
            ' those lists must be matched here and in the row assignments.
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
            m_ProjectName = dsDefault.Db.GetString(SampleSelect2, 8, m__ProjectNameIsNull)

            ' Add the row to memory and to the dataset.
            rowSample = vwSampleCheckSet.Sample.NewSampleRow()
            ' IIf evaluates both branches and returns Object, so each column receives either
            ' DBNull or the boxed value read for it.
            rowSample.Item("SampleID") = IIf(m__SampleIDIsNull, Convert.DBNull, m_SampleID)
            rowSample.Item("SampleNo") = IIf(m__SampleNoIsNull, Convert.DBNull, m_SampleNo)
            rowSample.Item("SampleName") = IIf(m__SampleNameIsNull, Convert.DBNull, m_SampleName)
            rowSample.Item("SampleParentID") = IIf(m__SampleParentIDIsNull, Convert.DBNull, m_SampleParentID)
            rowSample.Item("SampleBarCode") = IIf(m__SampleBarCodeIsNull, Convert.DBNull, m_SampleBarCode)
            rowSample.Item("SampleDate") = IIf(m__SampleDateIsNull, Convert.DBNull, m_SampleDate)
            rowSample.Item("SampleLocation") = IIf(m__SampleLocationIsNull, Convert.DBNull, m_SampleLocation)
            rowSample.Item("SampleNotes") = IIf(m__SampleNotesIsNull, Convert.DBNull, m_SampleNotes)
            rowSample.Item("ProjectName") = IIf(m__ProjectNameIsNull, Convert.DBNull, m_ProjectName)
            rowSample.Item("ProjectID") = IIf(m__ProjectIDIsNull, Convert.DBNull, m_ProjectID)
            AddRowSample()
            extracted += 1 ' for cursor processing.
            ' Read advances the reader, and its result decides whether the loop runs again.
            cmSampleSelect2.HasMoreRows = SampleSelect2.Read()
        Loop

        SampleSelect2.Close()

        Cleanup()
    End Sub

    ''' <summary>
    ''' Disposes the DataStore built in the constructor. Every Fill, FillPage and GetRecordCount
    ''' ends here.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' AcceptChanges marks the added row Unchanged, so rows loaded from the database do not appear
    ''' as pending inserts in the dataset.
    ''' </summary>
    Private Sub AddRowSample()
        vwSampleCheckSet.Sample.AddSampleRow(rowSample)
        rowSample.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Setting Filter stores the raw condition and its SQL form together. The SQL form reaches only
    ''' the row queries in executePrivate, from the next fill on.
    ''' </summary>
    Public Property Filter() As String Implements IvwSampleCheckDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Sample()
        Order = New ArrayList
    End Sub

    ''' <summary>
    ''' Each value is an index into attributeNames, so the enum and the array must stay in the same
    ''' order.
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
    End Enum

    ''' <summary>
    ''' Column expressions used for ORDER BY items. The TM1 and T2 aliases match the FROM clause of
    ''' the row queries in executePrivate.
    ''' </summary>
    Private Shared attributeNames As String() = { _
                                    "TM1.[SampleID]", _
                                    "TM1.[SampleNo]", _
                                    "TM1.[SampleName]", _
                                    "TM1.[SampleParentID]", _
                                    "TM1.[SampleBarCode]", _
                                    "TM1.[SampleDate]", _
                                    "TM1.[SampleLocation]", _
                                    "TM1.[SampleNotes]", _
                                    "T2.[ProjectName]", _
                                    "TM1.[ProjectID]"}

    ''' <summary>
    ''' One ORDER BY item. The column text is looked up once at construction; for example,
    ''' Attribute.ProjectName (8) gives "T2.[ProjectName]".
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String


        Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
            MyBase.New()
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            OrderAttributeString = vwSampleCheckDataAdapter.attributeNames(CInt(Me.OrderAttributeName))
        End Sub

        ''' <summary>
        ''' With no direction given, the item sorts ascending.
        ''' </summary>
        Public Sub New(ByVal attributeName As Attribute)
            MyBase.New()
            Me.OrderAttributeName = attributeName
            OrderAttributeAscending = True
            OrderAttributeString = vwSampleCheckDataAdapter.attributeNames(CInt(Me.OrderAttributeName))
        End Sub
    End Class

    ''' <summary>
    ''' Same lookup that OrderAttribute uses, by enum value as index.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
        Return attributeNames(CInt(attributeValue))
    End Function

    ''' <summary>
    ''' Resets every per-call and per-row field to its empty value before a fill or count. Order and
    ''' Filter are kept, and the transaction is replaced only when it is missing or detached.
    ''' </summary>
    Private Sub Initialize()
        defaultResourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly)
        AV8strSamp = ""
        scmdbuf = ""
        m_WhereString = ""


        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__SampleIDIsNull = False
        m_SampleID = 0
        m__SampleNoIsNull = False
        m_SampleNo = ""
        m__SampleNameIsNull = False
        m_SampleName = ""
        m__SampleParentIDIsNull = False
        m_SampleParentID = 0
        m__SampleBarCodeIsNull = False
        m_SampleBarCode = ""
        m__SampleDateIsNull = False
        m_SampleDate = Date.MinValue
        m__SampleLocationIsNull = False
        m_SampleLocation = ""
        m__SampleNotesIsNull = False
        m_SampleNotes = ""
        m__ProjectNameIsNull = False
        m_ProjectName = ""
        m__ProjectIDIsNull = False
        m_ProjectID = 0
        ' After a commit or rollback an ADO.NET transaction's Connection is Nothing, so a finished
        ' transaction is also replaced by the one in the thread slot.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

End Class

''' <summary>
''' Streaming counterpart of the adapter. Open returns a live IDataReader over the same Sample and
''' Project join, and the caller must Close or Dispose this object to release the reader, the
''' connection and the DataStore.
''' </summary>
Public Class vwSampleCheckDataReader
    Implements IDisposable
    ' Define the filter conditions and ordering.
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    Private scmdbuf As String
    Private m_WhereString As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    'Accessor
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmSampleSelect3 As ReadWriteCommand
    Private SampleSelect3 As IDataReader

    ''' <summary>
    ''' No DataStore exists until Open. Order starts empty, so the first query has no ORDER BY
    ''' unless Order is set before Open.
    ''' </summary>
    Public Sub New()
        Init_order_Sample()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Private Sub init_reader()
        ' Releases what an earlier Open left open.
        Dispose()
        ' Initialize sets m_Disposed back to False, so the Dispose done just above does not block
        ' the next one. It must come after that Dispose.
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        ' A new DataStore is built on every Open, because the Dispose above disposed the previous
        ' one.
        dsDefault = New DataStore( _
                        New SqlServer2005Handler(), _
                        "System.Data.SqlClient", _
                        Configuration.ConnectionString, _
                        DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub


    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal newTransaction As IDbTransaction)
            daCurrentTransaction = newTransaction
        End Set
    End Property

    ''' <summary>
    ''' Each call first releases whatever the previous Open left open, then runs the query with the
    ''' current Filter and Order.
    ''' </summary>
    Public Function Open(ByVal strSampleNo As String) As IDataReader
        init_reader()
        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Same filter splice as the adapter's row query, but with no paging.
        m_WhereString = " WHERE " & filterString & "  TM1.[SampleNo] = @strSampleNo"

        scmdbuf = "SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleParentID], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], T2.[ProjectName], TM1.[ProjectID] FROM " & "([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" & m_WhereString & " " & orderString & "  "

        cmSampleSelect3 = connDefault.GetCommand(scmdbuf, False)
        If cmSampleSelect3.IDbCommand.Parameters.Count = 0 Then
            cmSampleSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSampleNo", DbType.AnsiString, 50))
        End If

        cmSampleSelect3.SetParameter(0, strSampleNo)
        cmSampleSelect3.ErrorMask = cmSampleSelect3.ErrorMask Or _
                ErrorMask.NoRows

        ' Without a transaction the configured reader behavior is used; inside a transaction
        ' CommandBehavior.Default is used.
        SampleSelect3 = cmSampleSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
        ' The returned reader stays tied to connDefault and dsDefault until Dispose or the next
        ' Open.
        Return SampleSelect3
    End Function

    ''' <summary>
    ''' Setting m_Disposed first makes repeated calls do nothing until Initialize clears the flag
    ''' again.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Disposed = False Then
            m_Disposed = True
            ' The nested Finally blocks still close the connection and dispose the DataStore when
            ' closing the reader throws.
            Try
                If Not SampleSelect3 Is Nothing Then SampleSelect3.Close()
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same effect as Dispose.
    ''' </summary>
    Public Sub Close()
        Dispose()
    End Sub

    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal newOrder As ArrayList)
            orderArray = newOrder
        End Set
    End Property

    ''' <summary>
    ''' Same ORDER BY builder as the adapter's, but it reads this class's own OrderAttribute items.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderByString As String = ""
        Dim OrderSep As String = ""
        If ListOrder.Count > 0 Then
            OrderSep = " ORDER BY "
        End If
        Dim orderAttr As OrderAttribute
        For Each orderAttr In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderByString &= OrderSep & " " & orderAttr.OrderAttributeString
            Else
                orderByString &= OrderSep & " " & orderAttr.OrderAttributeString & " DESC"
            End If
            OrderSep = ", "
        Next
        Return orderByString
    End Function

    ''' <summary>
    ''' A new Filter takes effect at the next Open.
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

    Private Sub Init_order_Sample()
        Order = New ArrayList
    End Sub

    ''' <summary>
    ''' Each value indexes this class's attributeNames, so the enum and the array must keep the same
    ''' order.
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
    End Enum

    Private Shared attributeNames As String() = { _
                                    "TM1.[SampleID]", _
                                    "TM1.[SampleNo]", _
                                    "TM1.[SampleName]", _
                                    "TM1.[SampleParentID]", _
                                    "TM1.[SampleBarCode]", _
                                    "TM1.[SampleDate]", _
                                    "TM1.[SampleLocation]", _
                                    "TM1.[SampleNotes]", _
                                    "T2.[ProjectName]", _
                                    "TM1.[ProjectID]"}

    ''' <summary>
    ''' One ORDER BY item for the reader. Its column text comes from
    ''' vwSampleCheckDataReader.attributeNames.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
            MyBase.New()
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            OrderAttributeString = vwSampleCheckDataReader.attributeNames(CInt(Me.OrderAttributeName))
        End Sub

        Public Sub New(ByVal attributeName As Attribute)
            MyBase.New()
            Me.OrderAttributeName = attributeName
            OrderAttributeAscending = True
            OrderAttributeString = vwSampleCheckDataReader.attributeNames(CInt(Me.OrderAttributeName))
        End Sub
    End Class

    Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
        Return attributeNames(CInt(attributeValue))
    End Function

    ''' <summary>
    ''' The Nothing check is needed because Dispose also runs from init_reader on the first Open,
    ''' before any DataStore exists.
    ''' </summary>
    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the disposed and closed flags and the SQL text. The transaction is replaced by the
    ''' thread-slot transaction only when it is missing or has no connection.
    ''' </summary>
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
End Class
