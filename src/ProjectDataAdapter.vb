' Moves rows of the Project table between a typed ProjectDataSet and the database, and implements
' IDataAdapter so it can stand where a standard adapter is expected. Each public operation calls
' InitializeMembers, which builds a fresh data store and may adopt a transaction from a thread
' data slot, then gets a connection and finishes with Cleanup, which disposes the store. Reads
' build SELECT text in a plain, TOP or ROW_NUMBER form and copy each reader row into a new typed
' row. Those rows are appended through the shared rowProject field. Update walks the changed rows
' inside one transaction and sends each to insert, update or delete. Existing rows are first
' re-read under an update lock and compared with their original values, and ProjectUpdating and
' ProjectUpdated are raised around every write.
Option Explicit On 


Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Reflection
Imports System.Resources
Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Data.Helpers
Imports Deklarit.Utils.Mode
Imports Deklarit.Utils.StringUtil
Imports Deklarit.Utils.DateTimeUtil
Imports System.Data.Common
Imports System.Runtime.InteropServices

''' <summary>
''' Each operation overwrites the same fields (current row, readers, mode, original values and
''' store), so one instance carries the state of only one operation at a time.
''' </summary>
Public Class ProjectDataAdapter
    Implements IDataAdapter, IProjectDataAdapter

#Region "Member Variables"

    ''' <summary>
    ''' The data set the current operation reads into or writes from; each public call replaces it
    ''' with the caller's set.
    ''' </summary>
    Private ProjectSet As ProjectDataSet

    ''' <summary>
    ''' Passed to GetReadWriteConnection; when it is Nothing or its Connection is Nothing,
    ''' Initialize refills it from the thread data slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    ''' <summary>
    ''' Datarow that this object represents
    ''' </summary>
    ''' <remarks></remarks>
    Private rowProject As ProjectDataSet.ProjectRow

    ''' <summary>
    ''' Created on first call to GetFillParameters; once it exists, Fill(ProjectDataSet) parses the
    ''' first parameter's value as a ProjectID and loads only that project.
    ''' </summary>
    Private fillDataParameters As DbParameter()

    ''' <summary>
    ''' Column order matters: ScanLoadProject reads by ordinal, 0 to 4 being ID, No, Name, Date and
    ''' IsActive.
    ''' </summary>
    Private ReadOnly m_SelectString2 As String = "TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectDate], TM1.[ProjectIsActive]"

#End Region

#Region "Initialization Methods"

    ''' <summary>
    ''' Resets the per-call fields, loads the resource managers and creates a new store for the
    ''' configured connection string. Initialize runs first, so a thread-slot transaction is already
    ''' in place before any connection is taken.
    ''' </summary>
    Private Sub InitializeMembers()
        ProjectSet = New ProjectDataSet()
        Initialize()
        dsDefault = New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

    ''' <summary>
    ''' Allows to set the current transaction
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            ' A value set here is used by the next operation's connection; Initialize overwrites
            ' it only when it is Nothing or its transaction has ended.
            daCurrentTransaction = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Always reports Passthrough; assigned values are dropped by the empty setter.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)

        End Set
    End Property

    ''' <summary>
    ''' Always reports Ignore; assigned values are dropped by the empty setter.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)

        End Set
    End Property

    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new empty collection is returned on each read, so mappings added to it are not
            ' kept.
            Return New DataTableMappingCollection()
        End Get
    End Property

    ''' <summary>
    ''' Returns the data set's existing tables without querying the database, and schemaType is not
    ''' consulted. For a set with 2 tables, the array is declared with upper bound 1 and holds both
    ''' tables.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

#Region "Fill"

    ''' <summary>
    ''' Reads the ProjectID column and converts it with CInt before delegating to the key overload,
    ''' so a missing or non-numeric value throws before any database work.
    ''' </summary>
    Public Overloads Overridable Function Fill(ByVal dataSet As ProjectDataSet, ByVal dataRecord As IDataRecord) As Integer
        Return Fill(dataSet, CInt(dataRecord("ProjectID")))
    End Function

    ''' <summary>
    ''' Same as the IDataRecord overload, reading the key from a DataRow instead.
    ''' </summary>
    Public Overloads Overridable Function Fill(ByVal dataSet As ProjectDataSet, ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CInt(dataRecord("ProjectID")))
    End Function

    ''' <summary>
    ''' Unlike FillByProjectID, a missing project is an error here. The message comes from the
    ''' "inex" resource, formatted with the table's display name. The return value is 0 whatever was
    ''' loaded.
    ''' </summary>
    Public Overloads Overridable Function Fill(ByVal dataSet As ProjectDataSet, ByVal projectID As Integer) As Integer Implements IProjectDataAdapter.Fill
        If Not FillByProjectID(dataSet, projectID) Then
            Throw New ProjectNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, m_ResourceManager.GetString("inex"), resourceManagerTables.GetString("Project")))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Has two modes. If GetFillParameters has been called, the first parameter's value is parsed
    ''' as a key and that single project is loaded, throwing if it is absent. Otherwise every
    ''' project is loaded.
    ''' </summary>
    Public Overloads Overridable Function Fill(ByVal dataSet As ProjectDataSet) As Integer Implements IProjectDataAdapter.Fill

        If Not fillDataParameters Is Nothing Then
            Fill(dataSet, Integer.Parse(fillDataParameters(0).Value.ToString()))
        Else
            Try
                InitializeMembers()
                connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
                ProjectSet = dataSet
                ' A maxRows of -1 picks the unpaged branch in ScanStartProject, so startRow 0 has
                ' no effect here.
                LoadChildProject(0, -1)
                ' Marks the loaded rows Unchanged, so a later Update sends only the edits made
                ' afterwards.
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Loads at most one project and reports whether it was found, without throwing on absence.
    ''' </summary>
    Public Overloads Overridable Function FillByProjectID(ByVal dataSet As ProjectDataSet, ByVal projectID As Integer) As Boolean Implements IProjectDataAdapter.FillByProjectID
        InitializeMembers()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ProjectSet = dataSet
        ' The row starts detached and holds only the key used as the query parameter; it joins the
        ' table only when a matching record is read.
        rowProject = ProjectSet.Project.NewProjectRow()
        rowProject.ProjectID = projectID

        Try
            LoadByProjectID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        ' LoadDataProject leaves RcdFound2 at 1 when it added a row. For example, an existing key
        ' adds one row, RcdFound2 becomes 1 and the result is True.
        If RcdFound2 = 0 Then
            Return False
        End If

        Return True
    End Function

#Region "IDataAdapter Methods"

    ' This function should produce the same results as the one above,
    ' For more info:
    ' http://support.microsoft.com/kb/322186
    ' http://support.microsoft.com/kb/814650

    Public Overloads Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IProjectDataAdapter.Fill
        ' A typed set is filled directly. Any other set is filled through a temporary typed set
        ' whose rows are then merged into the caller's set.
        ProjectSet = TryCast(dataSet, ProjectDataSet)
        If Not ProjectSet Is Nothing Then
            Return Fill(ProjectSet)
        Else
            ProjectSet = New ProjectDataSet()
            Fill(ProjectSet)
            dataSet.Merge(ProjectSet)
            Return 0
        End If
    End Function

#End Region

    ''' <summary>
    ''' Pages through all projects ordered by ProjectID, with startRow counting rows to skip. For
    ''' startRow 20 and maxRows 10 the query keeps ROW_NUMBER 21 to 30. For startRow 0 it uses TOP
    ''' 10, and a negative maxRows returns every row.
    ''' </summary>
    Public Overloads Overridable Function FillPage(ByVal dataSet As ProjectDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IProjectDataAdapter.FillPage
        InitializeMembers()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ProjectSet = dataSet
        Try
            LoadChildProject(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return 0
    End Function

#End Region

    ''' <summary>
    ''' Cleanup runs in Finally, so the store is disposed even when the count query fails.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Integer Implements IProjectDataAdapter.GetRecordCount
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount() As Integer
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' With NOLOCK the count can include rows that other transactions have not yet committed.
        cmProjectSelect1 = connDefault.GetCommand("SELECT COUNT(*) FROM [Project] WITH (NOLOCK) ", False)
        ProjectSelect1 = cmProjectSelect1.FetchData()
        ' A null count is reported as 0.
        If ProjectSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ProjectSelect1.GetInt32(0)
        End If
        ProjectSelect1.Close()
        Return recordCount
    End Function

    ''' <summary>
    ''' Builds a single Int32 parameter named ProjectID through the SqlClient provider factory and
    ''' returns the same array on later calls. Setting its Value makes the next parameterless Fill
    ''' load only that project.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parameter As DbParameter = factory.CreateParameter()
            parameter.ParameterName = "ProjectID"
            parameter.DbType = DbType.Int32

            fillDataParameters = New DbParameter() {parameter}
        End If
        Return fillDataParameters
    End Function

#Region "IDataAdapter Methods"

    ''' <summary>
    ''' Writes every changed row within one transaction: Added rows are inserted, Deleted rows are
    ''' deleted and other changed rows are updated. It returns 0, not a count of affected rows.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Update, IProjectDataAdapter.Update
        Dim row As ProjectDataSet.ProjectRow
        InitializeMembers()
        ' CType throws InvalidCastException for a data set of another type, so only Nothing
        ' reaches the ArgumentException branch.
        ProjectSet = CType(dataSet, ProjectDataSet)
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        If Not ProjectSet Is Nothing Then
            Try
                connDefault.BeginTransaction()

                ' Deleted rows stay in the table until AcceptChanges, so this loop still visits
                ' them and can route them to Delete.
                For Each row In ProjectSet.Project
                    rowProject = row
                    If Helpers.IsRowChanged(rowProject) Then
                        ReadRowProject()

                        ' Checked before _Gxremove because an Added row is never Deleted in the
                        ' same pass.
                        If rowProject.RowState = DataRowState.Added Then
                            InsertProject()
                        ElseIf _Gxremove Then
                            Delete()
                        Else
                            UpdateProject()
                        End If
                    End If
                Next

                ' This is reached only after every row succeeded, and the data set is accepted
                ' only once the commit succeeded. On failure the rows keep their pending states,
                ' but identity values already written back into inserted rows stay.
                connDefault.Commit()
                dataSet.AcceptChanges()
            Catch ex As Exception
                ' Undoes every row written so far in this call, then rethrows to the caller.
                connDefault.Rollback()

                Throw ex
            Finally
                Cleanup()
            End Try
        Else
            Cleanup()
            Throw New ArgumentException(m_ResourceManager.GetString("nulldset"))
        End If

        Return 0
    End Function

#End Region

#Region "LoadRow(s) Methods"

    Private Sub LoadRowProject()
        AddRowProject()
    End Sub

    ''' <summary>
    ''' Prepares rowProject for writing. It sets the mode from the row state, normalizes
    ''' ProjectDate, and captures the original column values that the concurrency check compares
    ''' with.
    ''' </summary>
    Private Sub ReadRowProject()
        Gx_mode = FromRowState(rowProject.RowState)
        ' A Deleted row's current values can be neither read nor written, so the date step is
        ' skipped for it.
        If rowProject.RowState <> DataRowState.Deleted Then
            rowProject("ProjectDate") = ResetMillisecondsObject(rowProject("ProjectDate"))
        End If
        If rowProject.RowState <> DataRowState.Added Then
            m__ProjectNoOriginal = rowProject("ProjectNo", DataRowVersion.Original)
            m__ProjectNameOriginal = rowProject("ProjectName", DataRowVersion.Original)
            m__ProjectDateOriginal = rowProject("ProjectDate", DataRowVersion.Original)
            m__ProjectIsActiveOriginal = rowProject("ProjectIsActive", DataRowVersion.Original)
        Else
            ' An Added row has no Original version, and asking for one would throw, so its current
            ' values are captured.
            m__ProjectNoOriginal = rowProject("ProjectNo")
            m__ProjectNameOriginal = rowProject("ProjectName")
            m__ProjectDateOriginal = rowProject("ProjectDate")
            m__ProjectIsActiveOriginal = rowProject("ProjectIsActive")
        End If
        _Gxremove = rowProject.RowState = DataRowState.Deleted
        ' The current values of a deleted row are unreadable, so it is replaced by a copy built
        ' from its original values. Later steps, including the event arguments, read the key from
        ' that copy.
        If _Gxremove Then
            rowProject = CType(Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(rowProject), ProjectDataSet.ProjectRow)
        End If
    End Sub

#End Region

#Region "GetByPrimaryKey(s)"

    ''' <summary>
    ''' Reads one project by the key already in rowProject and copies its columns into that row. It
    ''' sets RcdFound2 to 1 when the record exists and 0 otherwise.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim cmProjectGetByPrimaryKey As ReadWriteCommand = connDefault.GetCommand("SELECT [ProjectID], [ProjectNo], [ProjectName], [ProjectDate], [ProjectIsActive] FROM [Project] WITH (NOLOCK) WHERE [ProjectID] = @ProjectID ", False)
        Dim ProjectGetByPrimaryKey As IDataReader
        ' The parameter is added only to a command that has none, so reusing the command does not
        ' stack duplicate parameters.
        If cmProjectGetByPrimaryKey.IDbCommand.Parameters.Count = 0 Then
            cmProjectGetByPrimaryKey.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
        End If
        cmProjectGetByPrimaryKey.SetParameter(0, rowProject.Item("ProjectID"))

        ProjectGetByPrimaryKey = cmProjectGetByPrimaryKey.FetchData()
        If cmProjectGetByPrimaryKey.HasMoreRows Then
            RcdFound2 = 1
            rowProject.Item("ProjectID") = dsDefault.Db.GetInt32(ProjectGetByPrimaryKey, 0)
            rowProject.Item("ProjectNo") = dsDefault.Db.GetString(ProjectGetByPrimaryKey, 1)
            rowProject.Item("ProjectName") = dsDefault.Db.GetString(ProjectGetByPrimaryKey, 2)
            rowProject.Item("ProjectDate") = dsDefault.Db.GetDateTime(ProjectGetByPrimaryKey, 3)
            rowProject.Item("ProjectIsActive") = dsDefault.Db.GetBoolean(ProjectGetByPrimaryKey, 4)
            sMode2 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode2
        Else
            RcdFound2 = 0
        End If
        ProjectGetByPrimaryKey.Close()
    End Sub

#End Region

#Region "CheckOptimisticConcurrency(s)"

    ''' <summary>
    ''' Runs for rows that are not being inserted. It re-reads the row with UPDLOCK, which holds it
    ''' until the transaction ends, so nobody can change it between this check and the write.
    ''' Example: a row loaded with ProjectName "A" that was since changed to "B" fails the
    ''' comparison, raises ProjectDataChangedException and rolls back the whole Update.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyProject()
        '//optimistic
        If Gx_mode <> StatementType.Insert Then
            Dim cmProjectLock As ReadWriteCommand = connDefault.GetCommand("SELECT [ProjectID], [ProjectNo], [ProjectName], [ProjectDate], [ProjectIsActive] FROM [Project] WITH (UPDLOCK) WHERE [ProjectID] = @ProjectID ", False)
            Dim ProjectLock As IDataReader
            If cmProjectLock.IDbCommand.Parameters.Count = 0 Then
                cmProjectLock.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
            End If
            cmProjectLock.SetParameter(0, rowProject.Item("ProjectID"))
            ProjectLock = cmProjectLock.FetchData()
            If cmProjectLock.Locked Then
                ProjectLock.Close()
                Throw New ProjectDataLockedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, m_ResourceManager.GetString("lock"), resourceManagerTables.GetString("Project")))
            End If
            ' A row that no longer exists also counts as changed, so a row deleted elsewhere
            ' raises DataChanged rather than NotFound.
            If Not cmProjectLock.HasMoreRows OrElse Not ObjectStringEquals(m__ProjectNoOriginal, dsDefault.Db.GetString(ProjectLock, 1)) OrElse Not ObjectStringEquals(m__ProjectNameOriginal, dsDefault.Db.GetString(ProjectLock, 2)) OrElse Not ObjectDateTimeEquals(m__ProjectDateOriginal, dsDefault.Db.GetDateTime(ProjectLock, 3)) OrElse Not m__ProjectIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(ProjectLock, 4)) Then
                ProjectLock.Close()
                Throw New ProjectDataChangedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, m_ResourceManager.GetString("waschg"), resourceManagerTables.GetString("Project")))
            End If
            ProjectLock.Close()
        End If
    End Sub

#End Region

#Region "Insert (Update) Methods"

    ''' <summary>
    ''' Inserts the row and reads the generated key in the same batch. SCOPE_IDENTITY returns a
    ''' decimal, which is converted and written back so callers and ProjectUpdated handlers see the
    ''' real ProjectID.
    ''' </summary>
    Private Sub InsertProject()
        CheckOptimisticConcurrencyProject()
        ' ProjectUpdating fires before the parameter values are read, so changes a handler makes
        ' to the row are the ones inserted, and a handler that throws aborts the Update.
        AfterConfirmProject()
        '/* Insert record */
        Dim cmProjectInsert As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [Project] ([ProjectNo], [ProjectName], [ProjectDate], [ProjectIsActive]) " & "VALUES (@ProjectNo, @ProjectName, @ProjectDate, @ProjectIsActive); SELECT SCOPE_IDENTITY()", False)
        If cmProjectInsert.IDbCommand.Parameters.Count = 0 Then
            cmProjectInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectNo", DbType.AnsiString, 50))
            cmProjectInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectName", DbType.AnsiString, 50))
            cmProjectInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectDate", DbType.DateTime))
            cmProjectInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectIsActive", DbType.Boolean))
        End If
        cmProjectInsert.ErrorMask = cmProjectInsert.ErrorMask Or ErrorMask.DupKey
        cmProjectInsert.SetParameter(0, rowProject.Item("ProjectNo"))
        cmProjectInsert.SetParameter(1, rowProject.Item("ProjectName"))
        cmProjectInsert.SetParameterDateTimeObject(2, rowProject.Item("ProjectDate"))
        cmProjectInsert.SetParameter(3, rowProject.Item("ProjectIsActive"))
        Dim identity As IDataReader = cmProjectInsert.FetchData()
        ' The row's ProjectID is replaced here, and it keeps this value even if the transaction
        ' later rolls back.
        rowProject.ProjectID = Convert.ToInt32(identity.GetDecimal(0))
        identity.Close()
        OnProjectUpdated(New ProjectEventArgs(rowProject, StatementType.Insert))
        EndLevelProject()
    End Sub

    ''' <summary>
    ''' Overwrites all four data columns by key. Parameters are set in declaration order, with
    ''' ProjectID last for the WHERE clause.
    ''' </summary>
    Private Sub UpdateProject()
        CheckOptimisticConcurrencyProject()
        AfterConfirmProject()
        '/* Update record */
        Dim cmProjectUpdate As ReadWriteCommand = connDefault.GetCommand("UPDATE [Project] SET [ProjectNo]=@ProjectNo, [ProjectName]=@ProjectName, [ProjectDate]=@ProjectDate, " & "[ProjectIsActive]=@ProjectIsActive  WHERE [ProjectID] = @ProjectID", False)
        If cmProjectUpdate.IDbCommand.Parameters.Count = 0 Then
            cmProjectUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectNo", DbType.AnsiString, 50))
            cmProjectUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectName", DbType.AnsiString, 50))
            cmProjectUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectDate", DbType.DateTime))
            cmProjectUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectIsActive", DbType.Boolean))
            cmProjectUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
        End If
        cmProjectUpdate.SetParameter(0, rowProject.Item("ProjectNo"))
        cmProjectUpdate.SetParameter(1, rowProject.Item("ProjectName"))
        cmProjectUpdate.SetParameterDateTimeObject(2, rowProject.Item("ProjectDate"))
        cmProjectUpdate.SetParameter(3, rowProject.Item("ProjectIsActive"))
        cmProjectUpdate.SetParameter(4, rowProject.Item("ProjectID"))
        ' The affected-row count is not checked; the concurrency check has just confirmed the row
        ' under lock.
        cmProjectUpdate.ExecuteStmt()
        OnProjectUpdated(New ProjectEventArgs(rowProject, StatementType.Update))
        EndLevelProject()
        '/* End Update level Project */
    End Sub

#End Region

#Region "Delete Methods"

    ''' <summary>
    ''' The mode is set to Delete explicitly before the concurrency check and the Updating event use
    ''' it.
    ''' </summary>
    Private Sub Delete()
        Gx_mode = StatementType.Delete

        CheckOptimisticConcurrencyProject()
        AfterConfirmProject()
        '/* Delete record */
        Dim cmDelete As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [Project]  WHERE [ProjectID] = @ProjectID", False)
        If cmDelete.IDbCommand.Parameters.Count = 0 Then
            cmDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
        End If
        cmDelete.ErrorMask = cmDelete.ErrorMask Or ErrorMask.ForeignKey
        cmDelete.SetParameter(0, rowProject.Item("ProjectID"))
        cmDelete.ExecuteStmt()
        ' When the statement reports a foreign key violation, CheckDeleteErrorsProject looks for a
        ' referencing Sample row so it can raise a specific exception.
        If cmDelete.ForeignKeyError Then
            CheckDeleteErrorsProject()
        End If
        OnProjectUpdated(New ProjectEventArgs(rowProject, StatementType.Delete))
        rowProject.Delete()
        sMode2 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelProject()
        Gx_mode = sMode2
    End Sub

    ''' <summary>
    ''' TOP 1 is enough to learn whether any Sample row still points at this project. When none is
    ''' found it returns without throwing.
    ''' </summary>
    Private Sub CheckDeleteErrorsProject()
        Dim cmProjectSampleProjectID As ReadWriteCommand = connDefault.GetCommand("SELECT TOP 1 [SampleID] FROM [Sample] WITH (NOLOCK) WHERE [ProjectID] = @ProjectID ", False)
        Dim ProjectSampleProjectID As IDataReader
        If cmProjectSampleProjectID.IDbCommand.Parameters.Count = 0 Then
            cmProjectSampleProjectID.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
        End If
        cmProjectSampleProjectID.SetParameter(0, rowProject.Item("ProjectID"))
        ProjectSampleProjectID = cmProjectSampleProjectID.FetchData()
        If cmProjectSampleProjectID.HasMoreRows Then
            ProjectSampleProjectID.Close()
            Throw New SampleInvalidDeleteException(String.Format(m_ResourceManager.GetString("del"), "Sample"))
        End If
        ProjectSampleProjectID.Close()
    End Sub

#End Region

#Region "EndLevel Methods"

    ''' <summary>
    ''' Runs at the end of each write and only clears IsModified.
    ''' </summary>
    Private Sub EndLevelProject()
        IsModified = 0
    End Sub

#End Region

#Region "Scan Methods"

    ''' <summary>
    ''' Builds a key-filtered query in one of three forms chosen by the paging arguments, runs it
    ''' and loads the result. FillByProjectID passes maxRows -1, which gives the plain ordered form.
    ''' </summary>
    Private Sub ScanByProjectID(ByVal startRow As Integer, ByVal maxRows As Integer)
        m_WhereString = " WHERE TM1.[ProjectID] = @ProjectID"
        If Not maxRows < 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString2 & "  FROM [Project] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ProjectID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(Chr(32)), "".TrimEnd(Chr(32)), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                scmdbuf = " SELECT * FROM ( SELECT  " & m_SelectString2 & ", ROW_NUMBER() OVER  (  ORDER BY TM1.[ProjectID] ) AS DK_PAGENUM   FROM [Project] TM1 WITH (NOLOCK) " & m_WhereString & " ) AS DK_PAGE" & " WHERE DK_PAGENUM BETWEEN " & (startRow + 1).ToString() & " AND " & (startRow + maxRows).ToString()
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString2 & " FROM [Project] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ProjectID] "
        End If
        cmProjectSelect4 = connDefault.GetCommand(scmdbuf, False)
        If cmProjectSelect4.IDbCommand.Parameters.Count = 0 Then
            cmProjectSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
        End If
        ' The key comes from the detached row prepared by FillByProjectID.
        cmProjectSelect4.SetParameter(0, rowProject.Item("ProjectID"))
        ProjectSelect4 = cmProjectSelect4.FetchData()
        ' Cleared so that only ScanLoadProject decides whether a first row exists.
        RcdFound2 = 0
        ScanLoadProject()
        LoadDataProject(maxRows)
    End Sub

    ''' <summary>
    ''' Same three query forms as ScanByProjectID but with an empty filter, so the command needs no
    ''' parameter.
    ''' </summary>
    Private Sub ScanStartProject(ByVal startRow As Integer, ByVal maxRows As Integer)
        m_WhereString = ""
        If Not maxRows < 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString2 & "  FROM [Project] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ProjectID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(Chr(32)), "".TrimEnd(Chr(32)), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Example: startRow 5 and maxRows 5 keep DK_PAGENUM 6 to 10.
                scmdbuf = " SELECT * FROM ( SELECT  " & m_SelectString2 & ", ROW_NUMBER() OVER  (  ORDER BY TM1.[ProjectID] ) AS DK_PAGENUM   FROM [Project] TM1 WITH (NOLOCK) " & m_WhereString & " ) AS DK_PAGE" & " WHERE DK_PAGENUM BETWEEN " & (startRow + 1).ToString() & " AND " & (startRow + maxRows).ToString()
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString2 & " FROM [Project] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ProjectID] "
        End If
        cmProjectSelect4 = connDefault.GetCommand(scmdbuf, False)
        ProjectSelect4 = cmProjectSelect4.FetchData()
        RcdFound2 = 0
        ScanLoadProject()
        LoadDataProject(maxRows)
    End Sub

    ''' <summary>
    ''' Advances the reader and stores the result in HasMoreRows, which ScanLoadProject checks
    ''' before copying.
    ''' </summary>
    Private Sub ScanNextProject()
        cmProjectSelect4.HasMoreRows = ProjectSelect4.Read()
        RcdFound2 = 0
        ScanLoadProject()
    End Sub

    ''' <summary>
    ''' Copies the reader's current row into rowProject by ordinal. RcdFound2 becomes 1 only when a
    ''' row is present, and a 0 ends the loading loop.
    ''' </summary>
    Private Sub ScanLoadProject()
        Gx_mode = StatementType.Select
        If cmProjectSelect4.HasMoreRows Then
            RcdFound2 = 1
            rowProject.Item("ProjectID") = dsDefault.Db.GetInt32(ProjectSelect4, 0)
            rowProject.Item("ProjectNo") = dsDefault.Db.GetString(ProjectSelect4, 1)
            rowProject.Item("ProjectName") = dsDefault.Db.GetString(ProjectSelect4, 2)
            rowProject.Item("ProjectDate") = dsDefault.Db.GetDateTime(ProjectSelect4, 3)
            rowProject.Item("ProjectIsActive") = dsDefault.Db.GetBoolean(ProjectSelect4, 4)
        End If
    End Sub

    ''' <summary>
    ''' Closes the shared reader once loading ends.
    ''' </summary>
    Private Sub ScanEndProject()
        ProjectSelect4.Close()
    End Sub

#End Region


    ''' <summary>
    ''' Raises ProjectUpdating with the current mode after the concurrency check and before the
    ''' statement runs.
    ''' </summary>
    Private Sub AfterConfirmProject()
        OnProjectUpdating(New ProjectEventArgs(rowProject, Gx_mode))
    End Sub

    ''' <summary>
    ''' The new row is detached until AddRowProject attaches it.
    ''' </summary>
    Private Sub CreateNewRowProject()
        rowProject = ProjectSet.Project.NewProjectRow()
    End Sub

    ''' <summary>
    ''' BeginLoadData suspends notifications, index upkeep and constraints while rows are added, and
    ''' EndLoadData turns them back on. The EnforceConstraints setting saved beforehand is then
    ''' restored.
    ''' </summary>
    Private Sub LoadChildProject(ByVal startRow As Integer, ByVal maxRows As Integer)
        '/* Create new empty row. */
        CreateNewRowProject()
        Dim enforceConstraints As Boolean = ProjectSet.EnforceConstraints

        ProjectSet.Project.BeginLoadData()
        ScanStartProject(startRow, maxRows)

        ProjectSet.Project.EndLoadData()
        ProjectSet.EnforceConstraints = enforceConstraints
    End Sub

    ''' <summary>
    ''' Each pass adds the current row, creates a fresh row for the next read and advances the
    ''' reader. The loop stops when the reader runs out or after maxRows rows, and a negative
    ''' maxRows never equals index, so it sets no limit. With maxRows 2 and at least 2 rows
    ''' returned, two rows are added.
    ''' </summary>
    Private Sub LoadDataProject(ByVal maxRows As Integer)
        Dim index As Integer = 0
        If RcdFound2 <> 0 Then
            ScanLoadProject()

            While RcdFound2 <> 0 AndAlso index <> maxRows
                index += 1

                LoadRowProject()

                '/* Create a new row for next iteration. */
                CreateNewRowProject()
                ScanNextProject()
            End While
        End If
        ' After the loop RcdFound2 is 0 if the reader ran out, so it is set to 1 whenever at least
        ' one row was added, which FillByProjectID treats as found.
        If index > 0 Then
            RcdFound2 = 1
        End If

        ScanEndProject()

        ' Points rowProject at the last added row instead of the spare detached row left by the
        ' loop.
        If ProjectSet.Project.Count > 0 Then
            rowProject = ProjectSet.Project(ProjectSet.Project.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' The keyed counterpart of LoadChildProject, with the same load-mode and constraint handling.
    ''' </summary>
    Private Sub LoadByProjectID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraints As Boolean = ProjectSet.EnforceConstraints
        ProjectSet.Project.BeginLoadData()
        ScanByProjectID(startRow, maxRows)
        ProjectSet.Project.EndLoadData()
        ProjectSet.EnforceConstraints = enforceConstraints
        If ProjectSet.Project.Count > 0 Then
            rowProject = ProjectSet.Project(ProjectSet.Project.Count - 1)
        End If
    End Sub

    Private Sub AddRowProject()
        ' Attaches the filled detached row to the typed table.
        ProjectSet.Project.AddProjectRow(rowProject)
    End Sub

#Region "DataAdapterEventArgs"

    ''' <summary>
    ''' Gives event handlers the row being written and the kind of statement. For deletes the row is
    ''' the copy built from original values.
    ''' </summary>
    Public Class ProjectEventArgs

        Inherits EventArgs

        Public Sub New(ByVal row As ProjectDataSet.ProjectRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        Private m_statementType As StatementType

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        Dim m_dataRow As ProjectDataSet.ProjectRow

        Public Property Row() As ProjectDataSet.ProjectRow

            Get
                Return m_dataRow
            End Get

            Set(ByVal value As ProjectDataSet.ProjectRow)
                m_dataRow = value
            End Set
        End Property

    End Class

#End Region

#Region "DataAdapterEvents"

    ''' <summary>
    ''' Raised after each statement runs but before the commit, so a handler that throws rolls back
    ''' the whole Update.
    ''' </summary>
    Public Event ProjectUpdated As ProjectUpdateEventHandler

    Private Sub OnProjectUpdated(ByVal e As ProjectEventArgs)

        ' VB generates ProjectUpdatedEvent for the event, and it is Nothing while no handler is
        ' attached.
        If Not ProjectUpdatedEvent Is Nothing Then
            RaiseEvent ProjectUpdated(Me, e)
        End If

    End Sub

    ''' <summary>
    ''' Raised before each insert, update or delete statement; for inserts and updates, edits to the
    ''' row reach the database.
    ''' </summary>
    Public Event ProjectUpdating As ProjectUpdateEventHandler

    Private Sub OnProjectUpdating(ByVal e As ProjectEventArgs)

        If Not ProjectUpdatingEvent Is Nothing Then
            RaiseEvent ProjectUpdating(Me, e)
        End If

    End Sub

#End Region

#Region "Member Variables"

    ''' <summary>
    ''' 1 when the last read produced a row, 0 otherwise; also tells FillByProjectID whether
    ''' anything was found.
    ''' </summary>
    Private RcdFound2 As Int16
    Private IsModified As Int16
    Private recordCount As Integer
    Private scmdbuf As String
    '/* Main Cursor declaration. Cursor with level Project. */
    Private m_WhereString As String
    Private sWhereSep As String
    ''' <summary>
    ''' True while the current row is Deleted. It is set by ReadRowProject and selects the delete
    ''' branch in Update.
    ''' </summary>
    Private _Gxremove As Boolean
    ''' <summary>
    ''' Created anew by each InitializeMembers and disposed by Cleanup.
    ''' </summary>
    Private dsDefault As DataStore

#End Region

#Region "Original values variables"

    ''' <summary>
    ''' Captured by ReadRowProject and compared with the locked re-read in
    ''' CheckOptimisticConcurrencyProject; Initialize gives them placeholder objects so they are
    ''' never Nothing before the first row.
    ''' </summary>
    Private m__ProjectNoOriginal As Object
    Private m__ProjectNameOriginal As Object
    Private m__ProjectDateOriginal As Object
    Private m__ProjectIsActiveOriginal As Object

#End Region

#Region "Delegates"

    Public Delegate Sub ProjectUpdateEventHandler(ByVal sender As Object, ByVal e As ProjectEventArgs)

#End Region

#Region "Exception Class"

    ''' <summary>
    ''' Thrown by Fill with a key when no project has that ProjectID.
    ''' </summary>
    <Serializable()> Public Class ProjectNotFoundException

        Inherits DataNotFoundException

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        ''' <summary>
        ''' The serialization constructor lets the exception be rebuilt from serialized data.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Thrown when the UPDLOCK re-read reports that the row is locked.
    ''' </summary>
    <Serializable()> Public Class ProjectDataLockedException

        Inherits DataLockedException

        Public Sub New()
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
    ''' Thrown when the row is gone or differs from the values it was loaded with.
    ''' </summary>
    <Serializable()> Public Class ProjectDataChangedException

        Inherits DataChangedException

        Public Sub New()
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
    ''' Thrown when a delete fails because a Sample row still references the project.
    ''' </summary>
    <Serializable()> Public Class SampleInvalidDeleteException

        Inherits InvalidDeleteException

        Public Sub New()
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

#End Region

#Region "Utility methods"

    ''' <summary>
    ''' Disposes the per-call store; the next operation builds a new one through InitializeMembers,
    ''' so the adapter can be reused.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_ResourceManager = Deklarit.Utils.ResourceManager.Instance
        ' Supplies the table display names used in error messages.
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
        RcdFound2 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        m__ProjectNoOriginal = New Object()
        m__ProjectNameOriginal = New Object()
        m__ProjectDateOriginal = New Object()
        m__ProjectIsActiveOriginal = New Object()
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""

        'if the transaction is not set, the transaction was not began.
        '(for the last commit/rollback the transaction property will not be set)
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            ' The thread slot is read only when no transaction is set or the one set has
            ' ended, so an assigned Transaction takes precedence while it lasts.
            Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

#End Region

#Region "Additional Variables"


    '/* Table Project Variables */

    Private m_ResourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    '/* Cursor Project variables */

    Private connDefault As ReadWriteConnection

    Private cmProjectSelect1 As ReadWriteCommand
    Private ProjectSelect1 As IDataReader

    '/* Cursor Project variables */

    Private cmProjectSelect4 As ReadWriteCommand
    ''' <summary>
    ''' The open reader shared by the scan methods, from the Scan start call until ScanEndProject.
    ''' </summary>
    Private ProjectSelect4 As IDataReader

    ''' <summary>
    ''' The statement kind of the current row, passed to both events.
    ''' </summary>
    Private Gx_mode As StatementType
    Private sMode2 As StatementType

#End Region

End Class
