Option Explicit On 
Option Strict On

Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Reflection
Imports System.Threading
Imports Deklarit.Utils
Imports Deklarit.Data
Imports Config = SampleTrackingSystemDK.Configuration

''' <summary>
''' Read-only adapter over the User table. Every query matches UserName and UserNo as contained text
''' and UserIsActive exactly, then adds the optional Filter text and the Order sorting. Update
''' always throws.
''' </summary>
Public Class vwUserDataAdapter
	Implements IDataAdapter, IvwUserDataAdapter

#Region " ### DECLARATIONS ###"


	#Region " ### Query's Orders"
    ''--------------------------------------------------
    '' <summary>
    '' Enumeration of order's field
    '' </summary>
    ''--------------------------------------------------
    Public Enum Attribute 
		''' <summary>
		''' These values index attributeNames, so a new member needs an entry at the same position
		''' there; otherwise OrderAttribute and GetAttributeName throw IndexOutOfRangeException.
		''' </summary>
		UserID = 0
		UserNo = 1
		UserName = 2
		UserPassword = 3
		UserIsActive = 4
	End Enum

    ''--------------------------------------------------
    '' <summary>
    '' Allows to create an order's field with the sort sense.
    '' </summary>
    ''--------------------------------------------------
    Public Class OrderAttribute
        ''--------------------------------------------------
        '' <summary>The field name</summary>
        ''--------------------------------------------------
        Public OrderAttributeName As Attribute

        ''--------------------------------------------------
        '' <summary>Descending or ascending order</summary>
        ''--------------------------------------------------
        Public OrderAttributeAscending As Boolean

        ''--------------------------------------------------
        '' <summary>The field string </summary>
        ''--------------------------------------------------
        Public OrderAttributeString As String

        ''--------------------------------------------------
        '' <summary>Creates an order's field</summary>
        '' <param name="orderAttributeName">The field name</param>
        '' <param name="orderAttributeAscending">Descending or ascending order</param>
        ''--------------------------------------------------
        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' The column text is looked up once here, so the object holds text such as
            ' "TM1.[UserName]" ready for the ORDER BY clause.
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        ''--------------------------------------------------
        '' <summary>Creates an order's field (by default, ascending order)</summary>
        '' <param name="orderAttributeName">The field name</param>
        ''--------------------------------------------------
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

#Region " Functions for helping to manage the orders."

    ''' <summary>
    ''' Builds the ORDER BY clause from OrderAttribute items. An empty list gives "", and Nothing
    ''' throws because Count is read. With AscendingOrder False every direction is flipped. Example:
    ''' [UserName ascending, UserNo descending] gives " ORDER BY  TM1.[UserName],  TM1.[UserNo]
    ''' DESC" for True and " ORDER BY  TM1.[UserName] DESC,  TM1.[UserNo]" for False.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim orderString As String = ""
        Dim sOrderSep As String = ""

        If ListOrder.Count > 0 Then
            sOrderSep = " ORDER BY "
        End If

        ' Every item must be this class's OrderAttribute. Any other object, including
        ' vwUserDataReader.OrderAttribute, fails the cast in this loop.
        For Each orderAttr In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderString = orderString & sOrderSep & " " & orderAttr.OrderAttributeString
            Else
                orderString = orderString & sOrderSep & " " & orderAttr.OrderAttributeString & " DESC"
            End If
            ' Only the first column gets " ORDER BY "; the rest are joined with ", ".
            sOrderSep = ", "
        Next

        Return orderString
    End Function
#End Region
    #End Region
    #Region " Local variables."
    Private vwUserSet As vwUserDataSet
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
	' ### We keep a set of parameters so we can fill the DataAdapter ###
	Private fillDataParameters As DbParameter()

	' ### We keep a local Row which is shared across all methods ###
	Private rowUser As vwUserDataSet.UserRow
	Private m_RecordCount As Integer
	Private m_TopRowCount As Integer
	Dim m_UserID As Integer
	' ### SELECT strings ### 
	Private scmdbuf As String
	' ### Where string and its parts ###
	Private m_WhereString As String
	Private sWhereSep As String

	' ### Where variables ###
	Dim AV10blnUse As Boolean
	' ### Nullability booleans, which are buffers for null values read from the database ###
	Dim m__UserIDIsNull As Boolean
	Dim m__UserNoIsNull As Boolean
	Dim m__UserNameIsNull As Boolean
	Dim m__UserPasswordIsNull As Boolean
	Dim m__UserIsActiveIsNull As Boolean

	'####
	' ### Non-null attribute variables ###
	'####
	Dim m_UserIsActive As Boolean

	'####
	' ### Pattern string variables ###
	'####
	' <summary>
	' A buffer for the current where filter value.
	' </summary>
	'####
	Dim AV8strUser As String
	'####
	' <summary>
	' A buffer for the current where filter value.
	' </summary>
	'####
	Dim AV9strUser As String
	'####
	' <summary>
	' A turned into usable form buffer for the current where filter value.
	' </summary>
	'####
	Dim lV8strUser As String
	'####
	' <summary>
	' A turned into usable form buffer for the current where filter value.
	' </summary>
	'####
	Dim lV9strUser As String
	Dim m_UserNo As String
	Dim m_UserName As String
	Dim m_UserPassword As String

	'### Recordset variables ###
	Private dsDefault As Deklarit.Data.DataStore
	Private resourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager
	Private connDefault As ReadWriteConnection
	Private cmUserSelect1 As ReadWriteCommand
	Private UserSelect1 As IDataReader
	Private cmUserSelect2 As ReadWriteCommand
	Private UserSelect2 As IDataReader
	#End Region
#End Region

#Region " ### Load time initializers ###"

#Region " ### Transaction support variables ###"
    ''' <summary>
    ''' When this is left as Nothing, Initialize takes it from the thread's DeklaritTransaction data
    ''' slot on the next read. Once set, it is kept for later calls.
    ''' </summary>
    Public Property Transaction As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
#End Region
    #Region " ### Sorted Attributes"
    ' ### Sorted Attributes ###
    Public Property Order As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            ' Fill and FillPage read this again on every call, so changes made after construction
            ' take effect. It must not be Nothing, because GetOrderString reads its Count.
            orderArray = Value
        End Set
    End Property


	#End Region
    Public Sub New()
        ' All reads go through this store. Cleanup disposes it at the end of each Fill, FillPage
        ' and GetRecordCount call.
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServer2005Handler(), "System.Data.SqlClient", Config.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Init_order_User()
        ' The list is still empty here, so both strings start as "".
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)
    End Sub
	''' <summary>
	'''  This method is here to satisfy the compiler, but this adapter
	'''  does never throw.
	''' </summary>
	Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			Return Data.MissingMappingAction.Passthrough
		End Get

		Set(ByVal Value As MissingMappingAction)
			' do nothing
		End Set
	End Property

	''' <summary>
	'''  This method is here to satisfy the compiler, but this adapter
	'''  does never throw.
	''' </summary>
	Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return Data.MissingSchemaAction.Ignore
		End Get

		Set(ByVal Value As MissingSchemaAction)
			' do nothing
		End Set
	End Property

	''' <summary>
	'''  This method is here to satisfy the compiler, but this adapter
	'''  does never throw.
	''' </summary>
	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			' A new empty collection is returned on every call, so mappings added to it are not
			' kept.
			Return New DataTableMappingCollection
		End Get

	End Property
#End Region
    ''' <summary>
    ''' Fill 
    ''' </summary>
    ''' <param name="dataSet">A DataSet containing the resultset
    ''' of the fill operation.</param>
    ''' <param name="schemaType">Part of the IDataAdapter.</param>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema

        Dim retval(dataSet.Tables.Count - 1) As DataTable

        ' ### I add the DataTable manually because otherwise I have some problems with DataReader ###
        dataSet.Tables.CopyTo(retval, 0)
        Return retval
    End Function
    ''' <summary>
    ''' Throws an exception, since this adapters is for <b>Reading</b> data.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        ' ### Programming Error, Notify the User ###
        Throw New System.InvalidOperationException
    End Function

    ''' <summary>
    ''' Creates the three parameters once and returns the same array afterwards. Their order is
    ''' name, number, active flag, and the parameterless Fill and FillPage overloads rely on that
    ''' order when they read indexes 0 to 2.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters

        If fillDataParameters Is Nothing Then
            Dim dbProvFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            ' ### Initializies Parameters and Actual Values ###
            Dim parmUserName As DbParameter = dbProvFactory.CreateParameter
            parmUserName.ParameterName = "strUserName"
            parmUserName.DbType = DbType.AnsiString
            Dim parmUserNo As DbParameter = dbProvFactory.CreateParameter
            parmUserNo.ParameterName = "strUserNo"
            parmUserNo.DbType = DbType.AnsiString
            Dim parmUserIsActive As DbParameter = dbProvFactory.CreateParameter
            parmUserIsActive.ParameterName = "blnUserIsActive"
            parmUserIsActive.DbType = DbType.[Boolean]
            fillDataParameters = New System.Data.Common.DbParameter() {parmUserName, parmUserNo, parmUserIsActive}
        End If
        Return fillDataParameters
    End Function

    Private Sub SetFillParameters(ByVal strUserName As String, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean)
        ' The array is created on the first call; every call writes the values, so a later
        ' Fill(dataSet) repeats the latest search.
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strUserName
        fillDataParameters(1).Value = strUserNo
        fillDataParameters(2).Value = blnUserIsActive
    End Sub
    ''' <summary>
    '''  This method performs a read of the <b>User</b> table and
    '''  returns the results in <paramref name="dataSet"/> (which must be
    '''  derived from <see cref="vwUserDataSet">Tables.vwUserDataSet</see>)
    Public Overridable Function Fill(ByVal dataSet As vwUserDataSet, ByVal strUserName As String, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As Integer Implements IvwUserDataAdapter.Fill

        ' ### Stage #1: Initializations ###
        Initialize()

        ' ### Usual initializations, they're repeated outside the try/catch because usually the ###
        ' ### compiler doesn't see usage of already initalized variables ###
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' ### Initialization for fields added to handle transactions ###
        vwUserSet = dataSet
        ' Stores these values for the Fill and FillPage overloads that take no filter arguments.
        SetFillParameters(strUserName, strUserNo, blnUserIsActive)

        ' ### Stage #2: WhereClause Initializations ###
        ' ### Where Variables ###
        AV8strUser = strUserName
        ' Initialize has just reset these buffers, so they must be assigned after it and before
        ' ExecutePrivate runs.
        AV9strUser = strUserNo
        AV10blnUse = blnUserIsActive
        ' Rebuilt on every call so that the current Order list is used.
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)

        ' A maxRows of -1 means no TOP and no row limit. The return value is always 0, not the
        ' number of rows read; GetRecordCount gives the count.
        Try
            ' ### Stage #3: Main Execution ###
            ExecutePrivate(0, -1)

        Finally
            ' ### Cleanup allocated objects, if they still need to be allocated ###
            Cleanup()
        End Try
        ' ### Stage #4: Managing of Return Values ###
        Return 0
    End Function
    ''' <summary>
    '''  This method performs a read with paging of the <b>User</b> table and
    '''  returns the results in <paramref name="dataSet"/> (which must be
    '''  derived from <see cref="vwUserDataSet">Tables.vwUserDataSet</see>)
    Public Overridable Function FillPage(ByVal dataSet As vwUserDataSet, ByVal strUserName As String, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUserDataAdapter.FillPage

        ' ### Stage #1: Initializations ###
        Initialize()

        ' ### Usual initializations, they're repeated outside the try/catch because usually the ###
        ' ### compiler doesn't see usage of already initalized variables ###
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' ### Initialization for fields added to handle transactions ###
        vwUserSet = dataSet
        SetFillParameters(strUserName, strUserNo, blnUserIsActive)

        ' ### Stage #2: WhereClause Initializations ###
        ' ### Where Variables ###
        AV8strUser = strUserName
        AV9strUser = strUserNo
        AV10blnUse = blnUserIsActive
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)

        ' startRow is the number of matching rows to skip and maxRows the page size. See
        ' executePrivate for how they become TOP clauses.
        Try
            ' ### Stage #3: Main Execution ###
            ExecutePrivate(startRow, maxRows)

        Finally
            ' ### Cleanup allocated objects, if they still need to be allocated ###
            Cleanup()
        End Try
        ' ### Stage #4: Managing of Return Values ###
        Return 0
    End Function

    ''' <summary>
    ''' Counts matching rows and also stores the values for the parameterless Fill overloads. The
    ''' data store is disposed when this returns.
    ''' </summary>
    Public Overridable Function GetRecordCount( _
    ByVal strUserName As String, _
    ByVal strUserNo As String, _
    ByVal blnUserIsActive As Boolean) As Integer Implements IvwUserDataAdapter.GetRecordCount
        Try
            Initialize()
            SetFillParameters( _
            strUserName, _
            strUserNo, _
            blnUserIsActive _
            )
            Return GetInternalRecordCount( _
            strUserName, _
            strUserNo, _
            blnUserIsActive _
            )
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Used by GetRecordCount and by executePrivate for page sizing. Only the three fixed
    ''' conditions appear in this WHERE clause.
    ''' </summary>
    Private Function GetInternalRecordCount( _
    ByVal strUserName As String, _
    ByVal strUserNo As String, _
    ByVal blnUserIsActive As Boolean) As Integer

        ' ### Connection Initialization ###
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' ### Where Clause String ###
        Dim strWhere As String = " WHERE ([UserName] like '%' + @strUserName + '%') AND ([UserIsActive] = @blnUserIsActive) AND ([UserNo] like '%' + @strUserNo + '%')"
        ' ### Prepares Command object with assigned SELECT string ###
        scmdbuf = "SELECT COUNT(*) FROM [User]" & strWhere & "  "
        ' ### Creates the Command object and then the DataReader object ###
        cmUserSelect1 = connDefault.GetCommand(scmdbuf, False)

        ' Parameters are added only when the command has none, so a command that already carries
        ' them does not get a second set. Their order must match the SetParameter indexes below:
        ' name, active flag, number.
        If cmUserSelect1.IDbCommand.Parameters.Count = 0 Then
            ' ### Specifies Parameter Setting ###
            cmUserSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserName", DbType.AnsiString, 50))
            cmUserSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnUserIsActive", DbType.Boolean))
            cmUserSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserNo", DbType.AnsiString, 50))
        End If

        ' ### Prepare Parameters for Execution ###
        lV8strUser = StringUtil.PadRight(StringUtil.RTrim(strUserName), 50, "%")
        ' Trailing spaces are trimmed, then the value is padded with % to 50 characters, the
        ' declared parameter size. Example: "Smi  " becomes "Smi" followed by 47 "%". Inside '%' +
        ' @p + '%' this is a contains match. An empty value matches every non-null value, and a
        ' NULL column never matches LIKE.
        lV9strUser = StringUtil.PadRight(StringUtil.RTrim(strUserNo), 50, "%")
        cmUserSelect1.SetParameter(0, lV8strUser)
        cmUserSelect1.SetParameter(1, blnUserIsActive)
        cmUserSelect1.SetParameter(2, lV9strUser)
        ' ### Activates errormask, for standard and custom error handling ###
        cmUserSelect1.ErrorMask = cmUserSelect1.ErrorMask Or Deklarit.Data.ErrorMask.NoRows
        ' ### Executes query with parameters previously set ###
        UserSelect1 = cmUserSelect1.FetchData()

        ' A NULL count is treated as zero.
        If UserSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = UserSelect1.GetInt32(0)
        End If

        UserSelect1.Close()
        Return m_RecordCount
    End Function


    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwUserDataAdapter.Fill
        ' A plain DataSet is filled through a temporary vwUserDataSet, which is then merged into
        ' it; 0 is returned in that case.
        vwUserSet = TryCast(dataSet, vwUserDataSet)
        If Not vwUserSet Is Nothing Then
            Return Fill(vwUserSet)
        Else
            vwUserSet = New vwUserDataSet

            Fill(vwUserSet)
            dataSet.Merge(vwUserSet)
            Return 0
        End If
    End Function

    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUserDataAdapter.FillPage
        vwUserSet = TryCast(dataSet, vwUserDataSet)
        If Not vwUserSet Is Nothing Then
            Return FillPage(vwUserSet, startRow, maxRows)
        Else
            vwUserSet = New vwUserDataSet

            FillPage(vwUserSet, startRow, maxRows)
            dataSet.Merge(vwUserSet)
            Return 0
        End If
    End Function

    Public Overridable Function Fill(ByVal dataSet As vwUserDataSet) As Integer Implements IvwUserDataAdapter.Fill
        ' Reuses the values stored by an earlier parameterized Fill, FillPage or GetRecordCount
        ' call; without such a call this throws ArgumentException. The flag round-trips as "True"
        ' or "False" through ToString and Boolean.Parse.
        If Not fillDataParameters Is Nothing Then
            Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), Boolean.Parse(fillDataParameters(2).Value.ToString()))
        Else
            Throw New ArgumentException
        End If
        Return 0
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwUserDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUserDataAdapter.FillPage
        If Not fillDataParameters Is Nothing Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), Boolean.Parse(fillDataParameters(2).Value.ToString()), startRow, maxRows)
        Else
            Throw New ArgumentException
        End If
        Return 0
    End Function

    ''' <summary>
    ''' A maxRows below 0 reads every match. A maxRows of 0 or more with startRow 0 uses a single
    ''' TOP query, and any later page uses nested TOP queries over UserID.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' ### Usual variable declaration, repeated because the compiler is usually unable to figure out ###
        ' ### that they may already been used. ###
        ' ### Where Clause String ###
        m_WhereString = " WHERE " & filterString & "  (TM1.[UserName] like '%' + @strUserName + '%') AND (TM1.[UserIsActive] = @blnUserIsActive) AND (TM1.[UserNo] like '%' + @strUserNo + '%')"
        ' ### Manages TOP clause and any needed SQL string concatenation ###
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1" & m_WhereString & "" & orderString & ""
            Else
                ' m_WhereString always holds the fixed conditions and is never empty here, so
                ' sWhereSep is always " AND ".
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Example: with 25 matches, startRow 20 and maxRows 10 give 5 rows; startRow 30
                ' gives 0, and the method returns without running the page query.
                Dim recordCount As Integer = GetInternalRecordCount(AV8strUser, AV9strUser, AV10blnUse)
                m_TopRowCount = CType(IIf((recordCount >= (startRow + maxRows)), maxRows, IIf((recordCount >= startRow), recordCount - startRow, 0)), Integer)
                If m_TopRowCount = 0 Then
                    Return
                End If
                ' The innermost query takes the first startRow IDs in sort order. The middle one
                ' takes the next maxRows IDs not among them, and the outer one reads those rows
                ' sorted. With startRow 20 and maxRows 10, this returns rows 21 to 30. With an
                ' empty Order no ORDER BY is emitted and TOP picks rows in no defined order, so
                ' pages are not guaranteed to be disjoint.
                scmdbuf = "SELECT TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1 WHERE TM1.[UserID] IN " + _
                    "( SELECT TOP " & maxRows.ToString() & " TM1.[UserID] " & _
                    " FROM [User] TM1" & m_WhereString & "" & sWhereSep & "TM1.[UserID] NOT IN " + _
                    "( SELECT TOP " & startRow.ToString() & " TM1.[UserID] " & _
                    " FROM [User] TM1" & m_WhereString & "" + _
                    orderString & ")" + _
                    orderString & ")" + _
                    orderString & ""
            End If
        Else
            scmdbuf = "SELECT TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1" & m_WhereString & "" + _
                orderString & " "
        End If

        cmUserSelect2 = connDefault.GetCommand(scmdbuf, False)
        ' Same rule as in GetInternalRecordCount: parameters are added only once, in the order
        ' name, active flag, number.
        If cmUserSelect2.IDbCommand.Parameters.Count = 0 Then
            ' ### Specifies Parameter Setting ###
            cmUserSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserName", DbType.AnsiString, 50))
            cmUserSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnUserIsActive", DbType.Boolean))
            cmUserSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserNo", DbType.AnsiString, 50))
        End If


        ' ### Prepare Parameters for Execution ###
        lV8strUser = StringUtil.PadRight(StringUtil.RTrim(AV8strUser), 50, "%")
        lV9strUser = StringUtil.PadRight(StringUtil.RTrim(AV9strUser), 50, "%")
        cmUserSelect2.SetParameter(0, lV8strUser)
        cmUserSelect2.SetParameter(1, AV10blnUse)
        cmUserSelect2.SetParameter(2, lV9strUser)
        ' ### Activates errormask, for standard and custom error handling ###
        cmUserSelect2.ErrorMask = cmUserSelect2.ErrorMask Or Deklarit.Data.ErrorMask.NoRows
        ' ### Executes query with parameters previously set ###
        UserSelect2 = cmUserSelect2.FetchData()
        ' ### Necessary initializations ###
        Dim rowNumber As Integer = 0

        ' ### This cycles resultset's rows and adds a row in the DataTable for each row ###
        While cmUserSelect2.HasMoreRows() AndAlso rowNumber <> maxRows
            ' The loop ends at the last row or once maxRows rows have been added. With maxRows -1
            ' only the end of the results stops it.
            m_UserID = dsDefault.Db.GetInt32(UserSelect2, 0, m__UserIDIsNull)
            m_UserNo = dsDefault.Db.GetString(UserSelect2, 1, m__UserNoIsNull)
            m_UserName = dsDefault.Db.GetString(UserSelect2, 2, m__UserNameIsNull)
            m_UserPassword = dsDefault.Db.GetString(UserSelect2, 3, m__UserPasswordIsNull)
            m_UserIsActive = dsDefault.Db.GetBoolean(UserSelect2, 4, m__UserIsActiveIsNull)
            ' UserNo is checked again against "%" + AV9strUser + "%" padded with % to 52
            ' characters. Rows rejected here are not added and do not count toward maxRows.
            If StringUtil.Like(m_UserNo, StringUtil.PadRight("%" & AV9strUser & "%", 52, "%")) Then
                rowUser = vwUserSet.User.NewUserRow
                ' When a null flag was set by the read above, DBNull is stored instead of the
                ' buffer's default value.
                rowUser("UserID") = IIf(m__UserIDIsNull, DBNull.Value, m_UserID)
                rowUser("UserNo") = IIf(m__UserNoIsNull, DBNull.Value, m_UserNo)
                rowUser("UserName") = IIf(m__UserNameIsNull, DBNull.Value, m_UserName)
                rowUser("UserPassword") = IIf(m__UserPasswordIsNull, DBNull.Value, m_UserPassword)
                rowUser("UserIsActive") = IIf(m__UserIsActiveIsNull, DBNull.Value, m_UserIsActive)


                AddRowUser()

                rowNumber = rowNumber + 1
            End If
            ' The loop condition reads HasMoreRows, so this assignment is what ends the loop.
            cmUserSelect2.HasMoreRows = UserSelect2.Read
        End While


        UserSelect2.Close()

        Cleanup()
        ' ### End of ExecutePrivate method ###
    End Sub

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowUser()
        ' ### Adds the Row to the DataTable ###
        vwUserSet.User.AddUserRow(rowUser)
        ' AcceptChanges marks the row Unchanged, so the filled set holds no pending inserts.
        rowUser.AcceptChanges()
    End Sub
#Region " ### Filter system ### "
    Public Property Filter() As String Implements IvwUserDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            ' Get returns the raw text. The converted filterString is placed between " WHERE " and
            ' the first fixed condition, so it has to be empty or end with a connector such as
            ' AND. A Nothing value adds nothing to the clause.
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
#End Region
#Region " ### Order's initializers ### "
    Private Sub Init_order_User()
        Order = New ArrayList
    End Sub
#End Region
#Region " ### Query Management Code ###"
    ''' <summary>
    ''' The order must match the Attribute values 0 to 4.
    ''' </summary>
    Private Shared attributeNames() As String = { _
    "TM1.[UserID]", "TM1.[UserNo]", "TM1.[UserName]", "TM1.[UserPassword]", "TM1.[UserIsActive]"}

    Public Shared Function GetAttributeName(ByVal attribute As vwUserDataAdapter.Attribute) As String
        Return attributeNames(attribute)
    End Function
#End Region

	''' <summary>
	''' Resets every buffer, so callers must assign the where values after calling it.
	''' </summary>
	Private Sub Initialize()
		' ### Usual initializations ###
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
        AV8strUser = ""
        AV9strUser = ""
        AV10blnUse = False

        scmdbuf = ""

        m_WhereString = ""
        lV8strUser = ""
        lV9strUser = ""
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

        ' ### Special initializer for transaction support. You can change its behavior if you have again ###
        ' ### the problem you had before adding automated transaction support ###
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            ' Only an unset or ended Transaction is taken from the thread slot, so one set by the
            ' caller wins. Fill obtains connDefault with this transaction, which is why Initialize
            ' runs before it.
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub


End Class
