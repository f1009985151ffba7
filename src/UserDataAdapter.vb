Imports Deklarit.Data
Imports System.Data
Imports System.Globalization
Imports System.Data.Common
Imports System.Reflection
Imports System.Resources
Imports System.Threading

''' <summary>
''' Reads and writes rows of the [User] table through a DataStore, filling a typed UserDataSet and
''' sending its changes back inside one transaction. Each public Fill, FillPage, FillByUserID,
''' GetRecordCount and Update call rebuilds its working state with InitializeMembers and disposes
''' the DataStore in Cleanup. Fields such as rowUser, Gx_mode and RcdFound3 pass state only between
''' the private steps of one such call, so one instance must not run two calls at the same time.
''' </summary>
Public Class UserDataAdapter
    Implements System.Data.IDataAdapter, IUserDataAdapter

    ''' <summary>
    ''' Target typed dataset for the current call; it is replaced by a fresh UserDataSet in
    ''' InitializeMembers and then pointed at the caller's dataset.
    ''' </summary>
    Private UserSet As UserDataSet
    ''' <summary>
    ''' Transaction the connection is opened on; if it is Nothing or has lost its connection,
    ''' Initialize takes one from the thread's named data slot instead.
    ''' </summary>
    Private daCurrentTransaction As System.Data.IDbTransaction

    'Data Entry Page
    Private rowUser As UserDataSet.UserRow

    ''' <summary>
    ''' Created lazily by GetFillParameters; once it exists, Fill(UserDataSet) loads only the user
    ''' whose id is in its first parameter's Value.
    ''' </summary>
    Private fillDataParameters As DbParameter()

    ''' <summary>
    ''' The column order here fixes the reader ordinals 0 to 4 that ScanLoadUser reads, so a column
    ''' must not be moved without changing those reads.
    ''' </summary>
    Private ReadOnly m_SelectString3 As String = "TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive]"

    ''' <summary>
    ''' Runs at the start of each public data call, so each call gets a new dataset, freshly reset
    ''' state and a new SQL Server DataStore. The previous store was disposed by Cleanup.
    ''' </summary>
    Private Sub InitializeMembers()

        UserSet = New UserDataSet
        Initialize()
        dsDefault = New DataStore(New Deklarit.Data.SqlServer2005Handler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub


    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

#Region " Contained Data Adapters "

#End Region

#Region " XML Fill Support "
    ''' <summary>
    ''' The getter always reports Passthrough and the setter discards its value, because this
    ''' adapter maps columns itself and ignores this setting.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' Fixed at Ignore, and assigning has no effect.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty collection on each read, so mappings added to it are lost and never
    ''' used.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Return New DataTableMappingCollection()
        End Get
    End Property

    ''' <summary>
    ''' Builds no schema and ignores schemaType; it only returns the tables the dataset already has.
    ''' For a dataset with no tables the bound is -1, which yields an empty array.
    ''' </summary>
    Public Overridable Function [FillSchema](ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema

        Dim dataTables As Data.DataTable() = New Data.DataTable(dataSet.Tables.Count - 1) {}
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

    ''' <summary>
    ''' Pulls the key from the record's UserID column. A DBNull there makes CInt throw before any
    ''' database work.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As UserDataSet, ByVal dataRecord As System.Data.IDataRecord) As Integer
        Return Fill(dataSet, CInt(dataRecord("UserID")))
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As UserDataSet, ByVal dataRecord As System.Data.DataRow) As Integer
        Return Fill(dataSet, CInt(dataRecord("UserID")))
    End Function

    ''' <summary>
    ''' Returns 0 on success instead of a row count. A missing user becomes a UserNotFoundException
    ''' whose message is built from the "inex" resource and the localized table name.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As UserDataSet, ByVal userID As Int32) As Integer Implements IUserDataAdapter.Fill
        If Not FillByUserID(dataSet, userID) Then
            Throw New UserNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("User")))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' The parameter branch parses Value.ToString(), so Value must hold text for an integer. The
    ''' other branch loads every row, because maxRows -1 never matches the loop counter in
    ''' LoadDataUser.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As UserDataSet) As Integer Implements IUserDataAdapter.Fill
        If Not fillDataParameters Is Nothing Then
            Fill(dataSet, Integer.Parse(Me.fillDataParameters(0).Value.ToString()))
        Else
            Try
                InitializeMembers()
                connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
                UserSet = dataSet

                LoadChildUser(0, -1)
                ' Marks the loaded rows Unchanged so a later Update does not treat them as
                ' inserts.
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If
        Return 0
    End Function

    Public Overridable Overloads Function FillByUserID(ByVal dataSet As UserDataSet, ByVal userID As Int32) As Boolean Implements IUserDataAdapter.FillByUserID

        InitializeMembers()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        UserSet = dataSet
        rowUser = UserSet.User.NewUserRow()
        rowUser.UserID = userID


        Try
            LoadByUserID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        If RcdFound3 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' An untyped dataset is filled indirectly: all users go into a temporary UserDataSet, which is
    ''' then merged into the caller's dataset.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IUserDataAdapter.Fill
        UserSet = TryCast(dataSet, UserDataSet)
        If Not UserSet Is Nothing Then
            Return Fill(UserSet)
        Else
            UserSet = New UserDataSet
            Fill(UserSet)
            dataSet.Merge(UserSet)
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Loads one page of users ordered by UserID and returns 0, not the number of rows read. For
    ''' example, startRow 20 and maxRows 10 load rows 21 to 30, and a negative maxRows loads all
    ''' rows from startRow onward.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As UserDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IUserDataAdapter.FillPage

        InitializeMembers()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        UserSet = dataSet


        Try
            LoadChildUser(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' InitializeMembers runs inside the Try here, so Cleanup still disposes the store if opening
    ''' the connection fails.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Integer Implements IUserDataAdapter.GetRecordCount
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' COUNT(*) runs under NOLOCK, so it can include rows from transactions that have not
    ''' committed. A DBNull result is treated as 0.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmUserSelect1 = connDefault.GetCommand("SELECT COUNT(*) FROM [User] WITH (NOLOCK) ", False)
        UserSelect1 = cmUserSelect1.FetchData()

        If UserSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = UserSelect1.GetInt32(0)
        End If
        UserSelect1.Close()
        Return recordCount
    End Function

    ''' <summary>
    ''' Calling this once changes what later Fill(UserDataSet) calls do, because the same parameter
    ''' array is kept and its presence switches Fill to single-user loading.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If Me.fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parameter As DbParameter = factory.CreateParameter
            parameter.ParameterName = "UserID"
            parameter.DbType = System.Data.DbType.Int32
            Me.fillDataParameters = New DbParameter() {parameter}
        End If
        Return Me.fillDataParameters
    End Function
#End Region

#Region " XML Update Support "

    ''' <summary>
    ''' CType throws InvalidCastException for a DataSet that is not a UserDataSet, so the
    ''' ArgumentException branch is reached only when Nothing is passed. All changed rows are
    ''' written in one transaction: any failure rolls back every row already written and rethrows,
    ''' and AcceptChanges runs only after Commit succeeds.
    ''' </summary>
    Public Overridable Overloads Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update, IUserDataAdapter.Update
        InitializeMembers()
        UserSet = CType(dataSet, UserDataSet)

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        If Not UserSet Is Nothing Then
            Try

                Dim row As UserDataSet.UserRow
                connDefault.BeginTransaction()

                For Each row In UserSet.User

                    rowUser = row
                    ' For each changed row, ReadRowUser must run first, because it sets Gx_mode,
                    ' stores the original values for the concurrency check and swaps deleted rows
                    ' for a readable copy.
                    If Helpers.IsRowChanged(rowUser) Then
                        ReadRowUser()
                        If rowUser.RowState = DataRowState.Added Then
                            InsertUser()
                        Else
                            If _Gxremove Then
                                Delete()
                            Else
                                UpdateUser()
                            End If
                        End If
                    End If

                Next
                connDefault.Commit()

                dataSet.AcceptChanges()
            Catch ex As Exception
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try
        Else
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If
        Return 0
    End Function

#End Region

#Region " Data Entry Page Modular Methods "
    Private Sub LoadRowUser()
        AddRowUser()
    End Sub
    ''' <summary>
    ''' For rows that are not Added, the Original version is stored so
    ''' CheckOptimisticConcurrencyUser can compare it with the database. A Deleted row throws when
    ''' its current values are read, so rowUser is then replaced by the row returned by
    ''' CloneOriginalDataRow, and later reads of UserID work.
    ''' </summary>
    Private Sub ReadRowUser()
        Gx_mode = Deklarit.Utils.Mode.FromRowState(rowUser.RowState)
        'Original
        If rowUser.RowState <> DataRowState.Added Then
            m__UserNoOriginal = rowUser.Item(rowUser.Table.Columns("UserNo"), DataRowVersion.Original)
            m__UserNameOriginal = rowUser.Item(rowUser.Table.Columns("UserName"), DataRowVersion.Original)
            m__UserPasswordOriginal = rowUser.Item(rowUser.Table.Columns("UserPassword"), DataRowVersion.Original)
            m__UserIsActiveOriginal = rowUser.Item(rowUser.Table.Columns("UserIsActive"), DataRowVersion.Original)
        Else
            m__UserNoOriginal = rowUser("UserNo")
            m__UserNameOriginal = rowUser("UserName")
            m__UserPasswordOriginal = rowUser("UserPassword")
            m__UserIsActiveOriginal = rowUser("UserIsActive")
        End If
        _Gxremove = rowUser.RowState = DataRowState.Deleted
        If _Gxremove Then
            rowUser = CType(Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(rowUser), UserDataSet.UserRow)
        End If
    End Sub

    Private Sub GetByPrimaryKey()
        'Load key
        Dim cmUserSelect2 As ReadWriteCommand = connDefault.GetCommand("SELECT [UserID], [UserNo], [UserName], [UserPassword], [UserIsActive] FROM [User] WITH (NOLOCK) WHERE [UserID] = @UserID ", False)
        Dim UserSelect2 As IDataReader
        If cmUserSelect2.IDbCommand.Parameters.Count = 0 Then
            cmUserSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
        End If

        cmUserSelect2.SetParameter(0, rowUser("UserID"))
        UserSelect2 = cmUserSelect2.FetchData()
        If cmUserSelect2.HasMoreRows Then
            RcdFound3 = 1

            rowUser.UserID = dsDefault.Db.GetInt32(UserSelect2, 0)
            rowUser.UserNo = dsDefault.Db.GetString(UserSelect2, 1)
            rowUser.UserName = dsDefault.Db.GetString(UserSelect2, 2)
            rowUser.UserPassword = dsDefault.Db.GetString(UserSelect2, 3)
            rowUser.UserIsActive = dsDefault.Db.GetBoolean(UserSelect2, 4)
            sMode3 = Gx_mode

            Gx_mode = StatementType.Select
            Gx_mode = sMode3
        Else
            RcdFound3 = 0
        End If
        UserSelect2.Close()
    End Sub

    ''' <summary>
    ''' Runs inside Update's transaction. UPDLOCK keeps the selected row locked until commit, so
    ''' nothing can change it between this check and the write. Example: a user loaded with UserName
    ''' "Ann" and renamed "Bob" by someone else fails the name comparison, and the whole Update
    ''' rolls back with UserDataChangedException. A row that no longer exists fails the same way.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyUser()
        Dim cmUserSelect3 As ReadWriteCommand
        Dim UserSelect3 As IDataReader
        If Not (Gx_mode = StatementType.Insert) Then
            cmUserSelect3 = connDefault.GetCommand("SELECT [UserID], [UserNo], [UserName], [UserPassword], [UserIsActive] FROM [User] WITH (UPDLOCK) WHERE [UserID] = @UserID ", False)
            If cmUserSelect3.IDbCommand.Parameters.Count = 0 Then
                cmUserSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
            End If

            cmUserSelect3.SetParameter(0, rowUser("UserID"))
            UserSelect3 = cmUserSelect3.FetchData()
            If cmUserSelect3.Locked Then
                UserSelect3.Close()
                Throw New UserDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("User")))
            End If
            If Not (cmUserSelect3.HasMoreRows) OrElse Not (Deklarit.Utils.StringUtil.ObjectStringEquals(m__UserNoOriginal, dsDefault.Db.GetString(UserSelect3, 1))) OrElse Not (Deklarit.Utils.StringUtil.ObjectStringEquals(m__UserNameOriginal, dsDefault.Db.GetString(UserSelect3, 2))) OrElse Not (Deklarit.Utils.StringUtil.ObjectStringEquals(m__UserPasswordOriginal, dsDefault.Db.GetString(UserSelect3, 3))) OrElse Not (m__UserIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(UserSelect3, 4))) Then
                UserSelect3.Close()
                Throw New UserDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("User")))
            End If
            UserSelect3.Close()
        End If
    End Sub

    ''' <summary>
    ''' The concurrency check returns at once in Insert mode. UserUpdating is raised before the
    ''' INSERT and UserUpdated after it.
    ''' </summary>
    Private Sub InsertUser()
        CheckOptimisticConcurrencyUser()
        AfterConfirmUser()
        Dim cmUserInsert As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [User] ([UserNo], [UserName], [UserPassword], [UserIsActive]) VALUES (@UserNo, @UserName, @UserPassword, @UserIsActive); SELECT SCOPE_IDENTITY()", False)

        ' Parameters are added only when the command has none, so a command handed back with its
        ' parameters already set does not get duplicates.
        If cmUserInsert.IDbCommand.Parameters.Count = 0 Then
            cmUserInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserNo", DbType.AnsiString, 50))
            cmUserInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserName", DbType.AnsiString, 50))
            cmUserInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserPassword", DbType.AnsiString, 50))
            cmUserInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserIsActive", DbType.Boolean))
        End If

        cmUserInsert.ErrorMask = cmUserInsert.ErrorMask Or ErrorMask.DupKey

        cmUserInsert.SetParameter(0, rowUser("UserNo"))
        cmUserInsert.SetParameter(1, rowUser("UserName"))
        cmUserInsert.SetParameter(2, rowUser("UserPassword"))
        cmUserInsert.SetParameter(3, rowUser("UserIsActive"))

        ' SCOPE_IDENTITY() returns a decimal, so it is read with GetDecimal and converted to
        ' Int32. The new key is written back into the row, so the dataset holds the id the
        ' database assigned.
        Dim scopeReader As IDataReader = cmUserInsert.FetchData()
        rowUser.UserID = CInt(scopeReader.GetDecimal(0))
        scopeReader.Close()
        OnUserUpdated(New UserEventArgs(rowUser, StatementType.Insert))
        EndLevelUser()
    End Sub

    ''' <summary>
    ''' The WHERE uses only UserID; protection against lost updates comes from the value comparison
    ''' in CheckOptimisticConcurrencyUser just before it.
    ''' </summary>
    Private Sub UpdateUser()
        CheckOptimisticConcurrencyUser()
        AfterConfirmUser()

        Dim cmUserUpdate As ReadWriteCommand = connDefault.GetCommand("UPDATE [User] SET [UserNo]=@UserNo, [UserName]=@UserName, [UserPassword]=@UserPassword, [UserIsActive]=@UserIsActive  WHERE [UserID] = @UserID", False)

        If cmUserUpdate.IDbCommand.Parameters.Count = 0 Then
            cmUserUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserNo", DbType.AnsiString, 50))
            cmUserUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserName", DbType.AnsiString, 50))
            cmUserUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserPassword", DbType.AnsiString, 50))
            cmUserUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserIsActive", DbType.Boolean))
            cmUserUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
        End If

        cmUserUpdate.SetParameter(0, rowUser("UserNo"))
        cmUserUpdate.SetParameter(1, rowUser("UserName"))
        cmUserUpdate.SetParameter(2, rowUser("UserPassword"))
        cmUserUpdate.SetParameter(3, rowUser("UserIsActive"))
        cmUserUpdate.SetParameter(4, rowUser("UserID"))
        cmUserUpdate.ExecuteStmt()
        OnUserUpdated(New UserEventArgs(rowUser, StatementType.Update))
        EndLevelUser()
    End Sub

    ''' <summary>
    ''' Gx_mode is forced to Delete first, so the concurrency check runs and UserUpdating handlers
    ''' see Delete whatever ReadRowUser set.
    ''' </summary>
    Private Sub Delete()
        Gx_mode = StatementType.Delete
        CheckOptimisticConcurrencyUser()
        AfterConfirmUser()

        Dim cmUserDelete As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [User]  WHERE [UserID] = @UserID", False)
        If cmUserDelete.IDbCommand.Parameters.Count = 0 Then
            cmUserDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
        End If

        cmUserDelete.ErrorMask = cmUserDelete.ErrorMask Or ErrorMask.ForeignKey
        cmUserDelete.SetParameter(0, rowUser("UserID"))
        cmUserDelete.ExecuteStmt()


        ' A foreign-key failure is explained by CheckDeleteErrorsUser, which throws when a Sample
        ' row still refers to this user.
        If cmUserDelete.ForeignKeyError Then
            CheckDeleteErrorsUser()
        End If
        OnUserUpdated(New UserEventArgs(rowUser, StatementType.Delete))
        ' rowUser is the copy made in ReadRowUser, so this marks that copy deleted, not the row
        ' being enumerated in Update.
        rowUser.Delete()
        ' Gx_mode is saved and put back so EndLevelUser runs in Delete mode without changing the
        ' mode the caller had.
        sMode3 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelUser()
        Gx_mode = sMode3

    End Sub

    ''' <summary>
    ''' Finds at least one [Sample] row holding this UserID and reports it as
    ''' SampleInvalidDeleteException, using the "del" resource formatted with "Sample".
    ''' </summary>
    Private Sub CheckDeleteErrorsUser()
        'Check verifying strong relations
        'Del relate
        Dim cmUserSelect5 As ReadWriteCommand = connDefault.GetCommand("SELECT TOP 1 [SampleID] FROM [Sample] WITH (NOLOCK) WHERE [UserID] = @UserID ", False)
        Dim UserSelect5 As IDataReader
        If cmUserSelect5.IDbCommand.Parameters.Count = 0 Then
            cmUserSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
        End If

        cmUserSelect5.SetParameter(0, rowUser("UserID"))
        UserSelect5 = cmUserSelect5.FetchData()
        If cmUserSelect5.HasMoreRows Then
            UserSelect5.Close()
            Throw New SampleInvalidDeleteException(String.Format(resourceManager.GetString("del"), "Sample"))
        End If
        UserSelect5.Close()
    End Sub

    Private Sub EndLevelUser()
        IsModified = 0
    End Sub

    Private Sub ScanByUserID(ByVal startRow As Int32, ByVal maxRows As Int32)
        m_WhereString = " WHERE TM1.[UserID] = @UserID"
        If maxRows >= 0 Then
            If startRow = 0 Then
                Me.scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString3 + "  FROM [User] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[UserID]"
            Else
                ' ROW_NUMBER is 1-based, so startRow is shifted by one. For example, startRow 5
                ' and maxRows 3 select rows 6 to 8, ordered by UserID so pages do not overlap.
                Me.scmdbuf = " SELECT * FROM ( SELECT  " + m_SelectString3 + ", ROW_NUMBER() OVER  (" & "  ORDER BY TM1.[UserID] ) AS DK_PAGENUM " & "  FROM [User] TM1 WITH (NOLOCK) " & m_WhereString + " ) AS DK_PAGE WHERE DK_PAGENUM BETWEEN " + (startRow + 1).ToString() + " AND " + (startRow + maxRows).ToString()
            End If
        Else
            Me.scmdbuf = "SELECT " + m_SelectString3 + " FROM [User] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[UserID] "
        End If
        cmUserSelect4 = CType(connDefault.GetCommand(scmdbuf, False), ReadWriteCommand)
        If cmUserSelect4.IDbCommand.Parameters.Count = 0 Then
            cmUserSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
        End If

        cmUserSelect4.SetParameter(0, rowUser("UserID"))
        UserSelect4 = cmUserSelect4.FetchData()
        ' ScanLoadUser reads columns right after FetchData without calling Read, so this code
        ' expects FetchData to leave the first row current and to set HasMoreRows.
        RcdFound3 = 0
        ScanLoadUser()
        LoadDataUser(maxRows)
    End Sub

    ''' <summary>
    ''' The WHERE string is empty here, so every user row is a candidate, subject only to the paging
    ''' limits.
    ''' </summary>
    Private Sub ScanStartUser(ByVal startRow As Int32, ByVal maxRows As Int32)
        m_WhereString = ""
        If maxRows >= 0 Then
            If startRow = 0 Then
                Me.scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString3 + "  FROM [User] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[UserID]"
            Else
                Me.scmdbuf = " SELECT * FROM ( SELECT  " + m_SelectString3 + ", ROW_NUMBER() OVER  (" & "  ORDER BY TM1.[UserID] ) AS DK_PAGENUM " & "  FROM [User] TM1 WITH (NOLOCK) " & m_WhereString + " ) AS DK_PAGE WHERE DK_PAGENUM BETWEEN " + (startRow + 1).ToString() + " AND " + (startRow + maxRows).ToString()
            End If
        Else
            Me.scmdbuf = "SELECT " + m_SelectString3 + " FROM [User] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[UserID] "
        End If
        cmUserSelect4 = CType(connDefault.GetCommand(scmdbuf, False), ReadWriteCommand)

        UserSelect4 = cmUserSelect4.FetchData()
        RcdFound3 = 0
        ScanLoadUser()
        LoadDataUser(maxRows)
    End Sub

    ''' <summary>
    ''' Moves the reader forward and stores the result in HasMoreRows, which ScanLoadUser checks
    ''' before reading columns.
    ''' </summary>
    Private Sub ScanNextUser()
        cmUserSelect4.HasMoreRows = UserSelect4.Read()
        RcdFound3 = 0
        ScanLoadUser()
    End Sub

    ''' <summary>
    ''' Copies the current reader row into rowUser and sets RcdFound3 to 1. When the reader is
    ''' exhausted, rowUser is left as it was and RcdFound3 stays 0.
    ''' </summary>
    Private Sub ScanLoadUser()
        Gx_mode = StatementType.Select

        If cmUserSelect4.HasMoreRows Then
            RcdFound3 = 1

            rowUser.UserID = dsDefault.Db.GetInt32(UserSelect4, 0)
            rowUser.UserNo = dsDefault.Db.GetString(UserSelect4, 1)
            rowUser.UserName = dsDefault.Db.GetString(UserSelect4, 2)
            rowUser.UserPassword = dsDefault.Db.GetString(UserSelect4, 3)
            rowUser.UserIsActive = dsDefault.Db.GetBoolean(UserSelect4, 4)
        End If

    End Sub

    Private Sub ScanEndUser()
        UserSelect4.Close()
    End Sub

    Private Sub AfterConfirmUser()
        OnUserUpdating(New UserEventArgs(rowUser, Gx_mode))
    End Sub

    Private Sub CreateNewRowUser()
        rowUser = UserSet.User.NewUserRow()
    End Sub

    ''' <summary>
    ''' A new row must exist before scanning because ScanLoadUser writes into rowUser.
    ''' EnforceConstraints is saved and written back around BeginLoadData and EndLoadData.
    ''' </summary>
    Private Sub LoadChildUser(ByVal startRow As Int32, ByVal maxRows As Int32)
        CreateNewRowUser()
        Dim enforceConstraints As Boolean = UserSet.EnforceConstraints
        UserSet.User.BeginLoadData()
        ScanStartUser(startRow, maxRows)
        UserSet.User.EndLoadData()
        UserSet.EnforceConstraints = enforceConstraints
    End Sub

    ''' <summary>
    ''' Each pass adds the filled rowUser to the table, makes a fresh row and reads the next record.
    ''' It stops when the reader ends or i reaches maxRows, so a negative maxRows never limits it.
    ''' The loop always ends with RcdFound3 0, so it is set back to 1 when any row was added. That
    ''' is what FillByUserID uses to report success.
    ''' </summary>
    Private Sub LoadDataUser(ByVal maxRows As Int32)
        Dim i As Integer = 0

        If RcdFound3 <> 0 Then
            ScanLoadUser()
            Do While (RcdFound3 <> 0) AndAlso (i <> maxRows)
                i += 1
                LoadRowUser()
                CreateNewRowUser()
                ScanNextUser()
            Loop
        End If
        If i > 0 Then
            RcdFound3 = 1
        End If
        ScanEndUser()

        ' rowUser is left pointing at the last loaded row and not at the unused detached row made
        ' on the final pass.
        If UserSet.User.Count > 0 Then
            rowUser = UserSet.User.Item(UserSet.User.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' No new row is created here because FillByUserID already built the detached key row that
    ''' ScanByUserID reads.
    ''' </summary>
    Private Sub LoadByUserID(ByVal startRow As Int32, ByVal maxRows As Int32)
        Dim enforceConstraints As Boolean = UserSet.EnforceConstraints
        UserSet.User.BeginLoadData()
        ScanByUserID(startRow, maxRows)
        UserSet.User.EndLoadData()
        UserSet.EnforceConstraints = enforceConstraints
        If UserSet.User.Count > 0 Then
            rowUser = UserSet.User.Item(UserSet.User.Count - 1)
        End If

    End Sub

    Private Sub AddRowUser()
        UserSet.User.AddUserRow(rowUser)
    End Sub
#End Region

#Region "Main data entry member events"


    Public Event UserUpdated As UserUpdateEventHandler
    ''' <summary>
    ''' Raised after the INSERT, UPDATE or DELETE has run inside the still-open transaction. A
    ''' handler that throws makes Update roll back.
    ''' </summary>
    Private Sub OnUserUpdated(ByVal e As UserEventArgs)
        'Invokes the delegates.
        RaiseEvent UserUpdated(Me, e)
    End Sub

    Public Event UserUpdating As UserUpdateEventHandler
    ''' <summary>
    ''' Raised before the write. A handler that throws stops the write and makes Update roll back.
    ''' </summary>
    Private Sub OnUserUpdating(ByVal e As UserEventArgs)
        'Invokes the delegates.
        RaiseEvent UserUpdating(Me, e)
    End Sub


    ''' <summary>
    ''' Disposes the DataStore made for this call. The next public call builds a new one in
    ''' InitializeMembers.
    ''' </summary>
    Protected Sub Cleanup()

        dsDefault.Dispose()

    End Sub
#End Region

    ''' <summary>
    ''' Resets all per-call state. The stored original values become new placeholder objects, which
    ''' no string or Boolean read from the database will equal.
    ''' </summary>
    Private Sub Initialize()

        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New ResourceManager("Tables", Assembly.GetExecutingAssembly())

        'Cursors
        RcdFound3 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False

        m__UserNoOriginal = New Object
        m__UserNameOriginal = New Object
        m__UserPasswordOriginal = New Object
        m__UserIsActiveOriginal = New Object
        'variable status
        IsModified = 0
        m_WhereString = ""
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

    ''' <summary>
    ''' 1 when the last scan positioned a record, 0 otherwise; FillByUserID turns it into its
    ''' Boolean result.
    ''' </summary>
    Private RcdFound3 As Short

    Private IsModified As Short
    Private recordCount As Int32
    Private scmdbuf As String
    Private m_WhereString As String
    ''' <summary>
    ''' True while the row being processed by Update was Deleted, so Update sends it to Delete.
    ''' </summary>
    Private _Gxremove As Boolean
    Private dsDefault As Deklarit.Data.DataStore

    Private resourceManager As ResourceManager
    Private resourceManagerTables As ResourceManager
    'Cursors
    Private connDefault As ReadWriteConnection

    Private cmUserSelect1 As ReadWriteCommand
    Private UserSelect1 As IDataReader

    Private cmUserSelect4 As ReadWriteCommand
    Private UserSelect4 As IDataReader
    ''' <summary>
    ''' Current statement kind. It decides whether the concurrency check runs and is passed to the
    ''' UserUpdating event.
    ''' </summary>
    Private Gx_mode As StatementType
    Private sMode3 As StatementType
    ''' <summary>
    ''' Column values as first loaded, compared against the locked database row in
    ''' CheckOptimisticConcurrencyUser.
    ''' </summary>
    Private m__UserNoOriginal As Object
    Private m__UserNameOriginal As Object
    Private m__UserPasswordOriginal As Object
    Private m__UserIsActiveOriginal As Object


    ''' <summary>
    ''' Carries the row and the statement kind to UserUpdating and UserUpdated handlers. For
    ''' inserts, Row already holds the new identity when UserUpdated fires.
    ''' </summary>
    Public Class UserEventArgs
        Inherits System.EventArgs

        Private m_statementType As StatementType
        Private m_dataRow As UserDataSet.UserRow

        Public Sub New(ByVal row As UserDataSet.UserRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        Public Property Row() As UserDataSet.UserRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As UserDataSet.UserRow)
                m_dataRow = Value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Each of these four serializable exception types only forwards its constructors to its base,
    ''' including the protected serialization constructor used for deserialization.
    ''' </summary>
    <Serializable()> Public Class UserNotFoundException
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

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    <Serializable()> Public Class UserDataLockedException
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

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    <Serializable()> Public Class UserDataChangedException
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

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    <Serializable()> Public Class SampleInvalidDeleteException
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

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class


    ''' <summary>
    ''' Signature shared by the UserUpdating and UserUpdated events.
    ''' </summary>
    Public Delegate Sub UserUpdateEventHandler(ByVal sender As Object, ByVal e As UserEventArgs)

End Class
