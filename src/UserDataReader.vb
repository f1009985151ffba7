' Reads rows of the User table through a SQL Server data store: either all rows, or only the row
' matching a given UserID, each ordered by UserID. Each Open call first runs init_reader, which
' disposes anything an earlier call left open, refreshes the transaction and builds a fresh
' DataStore. The returned reader stays tied to this object, so Close or Dispose here closes the
' reader, the connection and the store together.
Imports System.Threading
Imports Deklarit.Data
Imports Microsoft.Practices.EnterpriseLibrary.Common


Public Class UserDataReader
    Implements IDisposable

    ''' <summary>
    ''' When set, the connection is taken from this transaction, and the Open methods use Default
    ''' command behavior.
    ''' </summary>
    Private daCurrentTransaction As System.Data.IDbTransaction

    Private scmdbuf As String

    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmUserSelect5 As ReadWriteCommand
    Private UserSelect5 As System.Data.IDataReader

    Private Sub init_reader()
        ' Releases what an earlier Open left open.
        Dispose()
        Initialize()
        dsDefault = New DataStore(New Deklarit.Data.SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' Marking closed here means a Dispose before any reader exists skips closing a reader; the
        ' Open methods set it back to False.
        m_Closed = True
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set (ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property


    Public Function Open() As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmUserSelect5 = connDefault.GetCommand ("SELECT TM1.[UserID], TM1.[UserNo], TM1.[UserName], " & _
		 "TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1 WITH (NOLOCK) ORDER BY " & _
		 "TM1.[UserID] ", False)
        ' Outside a transaction the configured reader behavior applies; inside one, Default is
        ' used.
        UserSelect5 = cmUserSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return UserSelect5
    End Function

    Public Function OpenByUserID(ByVal userID As Integer) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmUserSelect5 = connDefault.GetCommand ("SELECT TM1.[UserID], TM1.[UserNo], TM1.[UserName], " & _
		 "TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1 WITH (NOLOCK) WHERE TM1.[UserID] " & _
		 "= @UserID ORDER BY TM1.[UserID] ", False)
        ' The parameter is added only when the command has none, so a command already carrying
        ' @UserID just gets its value set at index 0.
        If cmUserSelect5.IDbCommand.Parameters.Count = 0 Then
            cmUserSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", System.Data.DbType.Int32))
        End If
        cmUserSelect5.SetParameter(0, userID)
        UserSelect5 = cmUserSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return UserSelect5
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Repeated Dispose or Close calls do nothing until init_reader resets this flag.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not (m_Closed) AndAlso (Not UserSelect5 Is Nothing) Then
                    m_Closed = True
                    UserSelect5.Close()
                End If
            Finally
                ' The nested Finally blocks still close the connection and dispose the store if
                ' closing the reader throws.
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub Close()
        Dispose()
    End Sub

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            ' An explicitly set Transaction is kept while it lasts; only when none is set is the
            ' one stored in this thread's named slot joined.
            Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

End Class
