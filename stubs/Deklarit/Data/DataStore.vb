' Stand-in for Deklarit.Data.DataStore, ReadWriteConnection, ReadWriteCommand and the Db readers
' of the Deklarit runtime. SQL Server can't be had here: the work goes to SQLite through
' Microsoft.Data.Sqlite, and SqlServer2005Handler rewrites each statement for it.
Imports System.Data.Common
Imports Microsoft.Data.Sqlite

Namespace Deklarit.Data

    ''' <summary>
    ''' One unit of database access: it joins the transaction it is given, or opens its own
    ''' connection once and hands it back on every later call until Dispose closes it.
    ''' </summary>
    Public Class DataStore
        Implements IDisposable

        Private ReadOnly m_Handler As SqlServer2005Handler
        Private ReadOnly m_ConnectionString As String
        Private m_Connection As ReadWriteConnection
        Private ReadOnly m_Db As New DbReader()

        Public Sub New(ByVal handler As SqlServer2005Handler, ByVal providerName As String, ByVal connectionString As String, ByVal transactionSlotName As String)
            m_Handler = handler
            m_ConnectionString = connectionString
        End Sub

        Public ReadOnly Property Db() As DbReader
            Get
                Return m_Db
            End Get
        End Property

        Public Function GetReadWriteConnection(ByVal transaction As IDbTransaction) As ReadWriteConnection
            If transaction IsNot Nothing AndAlso transaction.Connection IsNot Nothing Then
                Return New ReadWriteConnection(m_Handler, CType(transaction.Connection, SqliteConnection), CType(transaction, SqliteTransaction))
            End If
            If m_Connection Is Nothing Then
                Dim builder As New SqliteConnectionStringBuilder(m_ConnectionString)
                builder.ForeignKeys = True
                Dim connection As New SqliteConnection(builder.ToString())
                connection.Open()
                m_Connection = New ReadWriteConnection(m_Handler, connection, Nothing)
            End If
            Return m_Connection
        End Function

        Public Function GetDbParameter(ByVal name As String, ByVal type As DbType) As IDbDataParameter
            Return New SqliteParameter(name, Nothing) With {.DbType = type}
        End Function

        Public Function GetDbParameter(ByVal name As String, ByVal type As DbType, ByVal size As Integer) As IDbDataParameter
            Return New SqliteParameter(name, Nothing) With {.DbType = type, .Size = size}
        End Function

        ''' <summary>Closes what this store opened; the store opens anew when used again.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If m_Connection IsNot Nothing Then
                m_Connection.Close()
                m_Connection = Nothing
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A connection and its transaction. A connection that joined an outside transaction leaves
    ''' beginning, ending and closing to that transaction's owner.
    ''' </summary>
    Public Class ReadWriteConnection
        Private ReadOnly m_Handler As SqlServer2005Handler
        Private ReadOnly m_Connection As SqliteConnection
        Private ReadOnly m_Joined As Boolean
        Private m_Transaction As SqliteTransaction

        Friend Sub New(ByVal handler As SqlServer2005Handler, ByVal connection As SqliteConnection, ByVal joined As SqliteTransaction)
            m_Handler = handler
            m_Connection = connection
            m_Transaction = joined
            m_Joined = joined IsNot Nothing
        End Sub

        ''' <summary>The transaction the connection works in, or Nothing.</summary>
        Public ReadOnly Property Transaction() As IDbTransaction
            Get
                Return m_Transaction
            End Get
        End Property

        Public Function GetCommand(ByVal sql As String, ByVal cached As Boolean) As ReadWriteCommand
            Return New ReadWriteCommand(m_Handler, Me, m_Connection.CreateCommand(), sql)
        End Function

        Public Sub BeginTransaction()
            BeginTransaction(IsolationLevel.Serializable)
        End Sub

        ''' <summary>
        ''' A deferred SQLite transaction: the write lock is taken by the first write, or by a
        ''' WITH (UPDLOCK) read.
        ''' </summary>
        Public Sub BeginTransaction(ByVal level As IsolationLevel)
            If Not m_Joined AndAlso m_Transaction Is Nothing Then
                m_Transaction = m_Connection.BeginTransaction(level, True)
            End If
        End Sub

        Public Sub Commit()
            If Not m_Joined AndAlso m_Transaction IsNot Nothing Then
                m_Transaction.Commit()
                m_Transaction = Nothing
            End If
        End Sub

        Public Sub Rollback()
            If Not m_Joined AndAlso m_Transaction IsNot Nothing Then
                m_Transaction.Rollback()
                m_Transaction = Nothing
            End If
        End Sub

        Public Sub Close()
            If Not m_Joined Then
                If m_Transaction IsNot Nothing Then Rollback()
                m_Connection.Close()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A command with the runtime's error handling: a failure whose bit is set in ErrorMask is
    ''' reported through ForeignKeyError or DupKey instead of being thrown, and a WITH (UPDLOCK)
    ''' read that another transaction blocks reports Locked.
    ''' </summary>
    Public Class ReadWriteCommand
        Private Const LockSeconds As Integer = 3
        Private ReadOnly m_Handler As SqlServer2005Handler
        Private ReadOnly m_Connection As ReadWriteConnection
        Private ReadOnly m_Command As SqliteCommand
        Private ReadOnly m_Sql As String

        Friend Sub New(ByVal handler As SqlServer2005Handler, ByVal connection As ReadWriteConnection, ByVal command As SqliteCommand, ByVal sql As String)
            m_Handler = handler
            m_Connection = connection
            m_Command = command
            m_Sql = sql
        End Sub

        Public ReadOnly Property IDbCommand() As IDbCommand
            Get
                Return m_Command
            End Get
        End Property

        Public Property ErrorMask() As ErrorMask
        Public Property HasMoreRows() As Boolean
        Public Property Locked() As Boolean
        Public Property ForeignKeyError() As Boolean
        Public Property DupKey() As Boolean

        Public Sub SetParameter(ByVal index As Integer, ByVal value As Object)
            m_Command.Parameters(index).Value = If(value, DBNull.Value)
        End Sub

        Public Sub SetParameterDateTimeObject(ByVal index As Integer, ByVal value As Object)
            SetParameter(index, value)
        End Sub

        ''' <summary>A date without its time of day.</summary>
        Public Sub SetParameterDateObject(ByVal index As Integer, ByVal value As Object)
            SetParameter(index, Deklarit.Utils.DateTimeUtil.ResetTimeObject(value))
        End Sub

        ''' <summary>Runs the query and stands the reader on its first row, if there is one.</summary>
        Public Function FetchData() As IDataReader
            Dim reader As IDataReader = ExecuteReader(CommandBehavior.Default)
            HasMoreRows = reader.Read()
            Return reader
        End Function

        ''' <summary>Runs the statement and returns the rows it affected.</summary>
        Public Function ExecuteStmt() As Integer
            Prepare()
            Try
                Return m_Command.ExecuteNonQuery()
            Catch ex As SqliteException When Masked(ex)
                Return 0
            End Try
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As IDataReader
            Prepare()
            Dim table As String = m_Handler.LockedTable(m_Sql)
            If table IsNot Nothing AndAlso m_Connection.Transaction IsNot Nothing AndAlso Not TakeWriteLock(table) Then
                Locked = True
                Return New DataTable().CreateDataReader()
            End If
            Try
                Return m_Command.ExecuteReader(behavior)
            Catch ex As SqliteException When Masked(ex)
                Return New DataTable().CreateDataReader()
            End Try
        End Function

        Private Sub Prepare()
            Locked = False
            ForeignKeyError = False
            DupKey = False
            m_Command.Transaction = CType(m_Connection.Transaction, SqliteTransaction)
            m_Command.CommandText = m_Handler.ToSqlite(m_Sql)
        End Sub

        ''' <summary>
        ''' SQLite locks the whole database for writing: an empty write takes that lock for this
        ''' transaction, and fails when another open transaction holds it.
        ''' </summary>
        Private Function TakeWriteLock(ByVal table As String) As Boolean
            Using probe As SqliteCommand = m_Command.Connection.CreateCommand()
                probe.Transaction = m_Command.Transaction
                probe.CommandTimeout = LockSeconds
                probe.CommandText = "DELETE FROM " & table & " WHERE 0"
                Try
                    probe.ExecuteNonQuery()
                    Return True
                Catch ex As SqliteException When ex.SqliteErrorCode = 5 OrElse ex.SqliteErrorCode = 6
                    Return False
                End Try
            End Using
        End Function

        ''' <summary>Records a constraint failure whose bit is set in ErrorMask.</summary>
        Private Function Masked(ByVal ex As SqliteException) As Boolean
            If ex.SqliteErrorCode <> 19 Then Return False
            If ex.SqliteExtendedErrorCode = 787 AndAlso (ErrorMask And ErrorMask.ForeignKey) <> 0 Then
                ForeignKeyError = True
            ElseIf (ex.SqliteExtendedErrorCode = 1555 OrElse ex.SqliteExtendedErrorCode = 2067) AndAlso (ErrorMask And ErrorMask.DupKey) <> 0 Then
                DupKey = True
            Else
                Return False
            End If
            Return True
        End Function
    End Class

    ''' <summary>Typed reads of a column, a null read as the type's empty value.</summary>
    Public Class DbReader
        Public Function GetInt32(ByVal reader As IDataReader, ByVal index As Integer) As Integer
            Return GetInt32(reader, index, False)
        End Function

        Public Function GetInt32(ByVal reader As IDataReader, ByVal index As Integer, ByRef isNull As Boolean) As Integer
            isNull = reader.IsDBNull(index)
            Return If(isNull, 0, reader.GetInt32(index))
        End Function

        Public Function GetInt64(ByVal reader As IDataReader, ByVal index As Integer) As Long
            Return GetInt64(reader, index, False)
        End Function

        Public Function GetInt64(ByVal reader As IDataReader, ByVal index As Integer, ByRef isNull As Boolean) As Long
            isNull = reader.IsDBNull(index)
            Return If(isNull, 0L, reader.GetInt64(index))
        End Function

        Public Function GetString(ByVal reader As IDataReader, ByVal index As Integer) As String
            Return GetString(reader, index, False)
        End Function

        Public Function GetString(ByVal reader As IDataReader, ByVal index As Integer, ByRef isNull As Boolean) As String
            isNull = reader.IsDBNull(index)
            Return If(isNull, "", reader.GetString(index))
        End Function

        Public Function GetDateTime(ByVal reader As IDataReader, ByVal index As Integer) As DateTime
            Return GetDateTime(reader, index, False)
        End Function

        Public Function GetDateTime(ByVal reader As IDataReader, ByVal index As Integer, ByRef isNull As Boolean) As DateTime
            isNull = reader.IsDBNull(index)
            Return If(isNull, DateTime.MinValue, reader.GetDateTime(index))
        End Function

        Public Function GetBoolean(ByVal reader As IDataReader, ByVal index As Integer) As Boolean
            Return GetBoolean(reader, index, False)
        End Function

        Public Function GetBoolean(ByVal reader As IDataReader, ByVal index As Integer, ByRef isNull As Boolean) As Boolean
            isNull = reader.IsDBNull(index)
            Return If(isNull, False, reader.GetBoolean(index))
        End Function
    End Class

End Namespace
