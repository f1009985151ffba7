' Reads and deletes rows of the Sample table through the Deklarit data layer, one operation at a
' time for each instance. Each Open and Delete method first calls init_reader, which disposes what
' the previous call left, settles the transaction and builds a new SQL Server DataStore. The
' method then gets a connection for that transaction and runs one parameterised command. The five
' Open queries return the same sixteen columns ordered by SampleID and differ only in their WHERE
' filter. The reader they return stays owned by this object and is closed by Close, Dispose or the
' next call.
Imports System.Data
Imports Deklarit.Data

Public Class SampleDataReader
    Implements IDisposable

#Region "SampleDataReader Fields"

    ''' <summary>
    ''' Backing field of Transaction. It is passed to every GetReadWriteConnection call and tested
    ''' to choose the reader's CommandBehavior.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    Private scmdbuf As String
    ''' <summary>
    ''' Set as soon as Dispose starts, so a repeated Dispose or Close does nothing until Initialize
    ''' clears it again.
    ''' </summary>
    Private m_Disposed As Boolean
    ''' <summary>
    ''' False only while an Open method's reader may be live; Dispose closes SampleSelect10 only in
    ''' that state.
    ''' </summary>
    Private m_Closed As Boolean

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmSampleSelect10 As ReadWriteCommand
    ''' <summary>
    ''' Reader handed to the caller by the Open methods; the caller reads it, but Dispose closes it.
    ''' </summary>
    Private SampleSelect10 As IDataReader
    Private cmSampleDelete2 As ReadWriteCommand
    Private cmSampleDelete3 As ReadWriteCommand
    Private cmSampleDelete4 As ReadWriteCommand

#End Region 'SampleDataReader Fields

#Region "SampleDataReader Methods"

    Private Sub init_reader()
        ' Releases what an earlier Open left open.
        Dispose()
        ' Initialize clears the m_Disposed flag that the Dispose above just set, and settles the
        ' transaction before the DataStore is built.
        Initialize()
        ' A new DataStore is needed on every call because the Dispose above released the previous
        ' one through Cleanup.
        dsDefault = New DataStore(New Deklarit.Data.SqlServer2005Handler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' Starts True so that after a Delete method, which never clears it, the next Dispose skips
        ' the reader and only closes the connection. Open methods set it False right after this.
        m_Closed = True
    End Sub

    ''' <summary>
    ''' Once set, either here or from the thread slot, this value is kept for later calls until
    ''' its transaction ends. The slot is read again only while this is Nothing or ended.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get

        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Function Open() As System.Data.IDataReader
        init_reader()
        m_Closed = False
        ' The connection is tied to daCurrentTransaction, which Initialize may just have taken
        ' from the thread slot.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmSampleSelect10 = connDefault.GetCommand("SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], TM1.[SampleCustomField1], TM1.[SampleCustomField2], TM1.[SampleCustomField3], TM1.[SampleCustomField4], TM1.[SampleCustomField5], TM1.[IsActive], TM1.[ProjectID], TM1.[UserID], TM1.[SampleParentID] AS SampleParentID FROM [Sample] TM1 WITH (NOLOCK) ORDER BY TM1.[SampleID] ", False)
        ' Outside a transaction the configured reader behaviour is used. Inside one,
        ' CommandBehavior.Default is passed instead.
        SampleSelect10 = cmSampleSelect10.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return SampleSelect10
    End Function

    Public Function OpenBySampleID(ByVal sampleID As Long) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmSampleSelect10 = connDefault.GetCommand("SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], TM1.[SampleCustomField1], TM1.[SampleCustomField2], TM1.[SampleCustomField3], TM1.[SampleCustomField4], TM1.[SampleCustomField5], TM1.[IsActive], TM1.[ProjectID], TM1.[UserID], TM1.[SampleParentID] AS SampleParentID FROM [Sample] TM1 WITH (NOLOCK) WHERE TM1.[SampleID] = @SampleID ORDER BY TM1.[SampleID] ", False)
        ' The parameter is added only when the command has none, so a command that already carries
        ' it does not get a second one. SetParameter(0, ...) below depends on it being the only
        ' parameter.
        If cmSampleSelect10.IDbCommand.Parameters.Count = 0 Then cmSampleSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleID", DbType.Int64))
        cmSampleSelect10.SetParameter(0, sampleID)
        SampleSelect10 = cmSampleSelect10.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return SampleSelect10
    End Function

    Public Function OpenBySampleParentID(ByVal sampleParentID As Long) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmSampleSelect10 = connDefault.GetCommand("SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], TM1.[SampleCustomField1], TM1.[SampleCustomField2], TM1.[SampleCustomField3], TM1.[SampleCustomField4], TM1.[SampleCustomField5], TM1.[IsActive], TM1.[ProjectID], TM1.[UserID], TM1.[SampleParentID] AS SampleParentID FROM [Sample] TM1 WITH (NOLOCK) WHERE TM1.[SampleParentID] = @SampleParentID ORDER BY TM1.[SampleID] ", False)
        If cmSampleSelect10.IDbCommand.Parameters.Count = 0 Then cmSampleSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleParentID", DbType.Int64))
        cmSampleSelect10.SetParameter(0, sampleParentID)
        SampleSelect10 = cmSampleSelect10.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return SampleSelect10
    End Function

    Public Function OpenByProjectID(ByVal projectID As Integer) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmSampleSelect10 = connDefault.GetCommand("SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], TM1.[SampleCustomField1], TM1.[SampleCustomField2], TM1.[SampleCustomField3], TM1.[SampleCustomField4], TM1.[SampleCustomField5], TM1.[IsActive], TM1.[ProjectID], TM1.[UserID], TM1.[SampleParentID] AS SampleParentID FROM [Sample] TM1 WITH (NOLOCK) WHERE TM1.[ProjectID] = @ProjectID ORDER BY TM1.[SampleID] ", False)
        ' Bound as Int32 to match the Integer argument, while SampleID and SampleParentID are
        ' bound as Int64 for their Long arguments.
        If cmSampleSelect10.IDbCommand.Parameters.Count = 0 Then cmSampleSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
        cmSampleSelect10.SetParameter(0, projectID)
        SampleSelect10 = cmSampleSelect10.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return SampleSelect10
    End Function

    Public Function OpenByUserID(ByVal userID As Integer) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmSampleSelect10 = connDefault.GetCommand("SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], TM1.[SampleCustomField1], TM1.[SampleCustomField2], TM1.[SampleCustomField3], TM1.[SampleCustomField4], TM1.[SampleCustomField5], TM1.[IsActive], TM1.[ProjectID], TM1.[UserID], TM1.[SampleParentID] AS SampleParentID FROM [Sample] TM1 WITH (NOLOCK) WHERE TM1.[UserID] = @UserID ORDER BY TM1.[SampleID] ", False)
        If cmSampleSelect10.IDbCommand.Parameters.Count = 0 Then cmSampleSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
        cmSampleSelect10.SetParameter(0, userID)
        SampleSelect10 = cmSampleSelect10.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return SampleSelect10
    End Function

    Public Function DeleteByUserID(ByVal userID As Integer) As Integer
        init_reader()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmSampleDelete2 = connDefault.GetCommand("DELETE FROM [Sample]  WHERE [UserID] = @UserID", False)
        If cmSampleDelete2.IDbCommand.Parameters.Count = 0 Then cmSampleDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int32))
        cmSampleDelete2.SetParameter(0, userID)
        ' The connection stays open after the statement. It is closed by the next init_reader or
        ' by Dispose.
        Return cmSampleDelete2.ExecuteStmt()
    End Function

    Public Function DeleteByProjectID(ByVal projectID As Integer) As Integer
        init_reader()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmSampleDelete3 = connDefault.GetCommand("DELETE FROM [Sample]  WHERE [ProjectID] = @ProjectID", False)
        If cmSampleDelete3.IDbCommand.Parameters.Count = 0 Then cmSampleDelete3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ProjectID", DbType.Int32))
        cmSampleDelete3.SetParameter(0, projectID)
        ' Returns whatever ExecuteStmt returns for the DELETE, unchanged.
        Return cmSampleDelete3.ExecuteStmt()
    End Function

    Public Function DeleteBySampleParentID(ByVal sampleParentID As Long) As Integer
        init_reader()
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmSampleDelete4 = connDefault.GetCommand("DELETE FROM [Sample]  WHERE [SampleParentID] = @SampleParentID", False)
        If cmSampleDelete4.IDbCommand.Parameters.Count = 0 Then cmSampleDelete4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SampleParentID", DbType.Int64))
        cmSampleDelete4.SetParameter(0, sampleParentID)
        ' Same pattern as the other deletes, with an Int64 parameter because SampleParentID is
        ' taken as Long.
        Return cmSampleDelete4.ExecuteStmt()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' For example, the very first Open runs this with m_Disposed False and every field
        ' Nothing, so nothing is closed and Cleanup finds no DataStore.
        If Not m_Disposed Then
            m_Disposed = True
            ' The nested Try/Finally blocks keep the order reader, connection, DataStore, and they
            ' still close the connection and dispose the DataStore if closing the reader throws.
            Try
                If Not m_Closed AndAlso Not SampleSelect10 Is Nothing Then
                    ' Cleared before Close is called, so the reader is not closed a second time
                    ' even if Close throws.
                    m_Closed = True
                    SampleSelect10.Close()
                End If
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub Close()
        ' Same as Dispose. A later Open or Delete still works because init_reader resets both
        ' flags.
        Dispose()
    End Sub

    Protected Sub Cleanup()
        ' Disposes only the DataStore. Commands and the reader are not touched here.
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        ' For example, after a held transaction is committed, its Connection is Nothing, so this
        ' reads the slot again and takes whatever it holds now, which may be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

#End Region 'SampleDataReader Methods

End Class
