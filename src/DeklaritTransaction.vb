Imports System.Threading
Imports Deklarit.Data

''' <summary>
''' A database transaction on the configured database, stored in the thread's named data slot
''' TransactionSlotName, where every adapter and reader on the thread joins it. The caller ends
''' it with Commit or Rollback, which also free the slot and the connection.
''' </summary>
Public Class DeklaritTransaction
    Implements IDeklaritTransaction

    Public Const TransactionSlotName As String = "DeklaritTransaction"

    Private ReadOnly dsDefault As DataStore
    Private ReadOnly connDefault As ReadWriteConnection

    Public Sub New()
        Me.New(IsolationLevel.ReadCommitted)
    End Sub

    Public Sub New(ByVal level As IsolationLevel)
        dsDefault = New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, TransactionSlotName)
        connDefault = dsDefault.GetReadWriteConnection(Nothing)
        connDefault.BeginTransaction(level)
        Thread.SetData(Thread.GetNamedDataSlot(TransactionSlotName), connDefault.Transaction)
    End Sub

    Public Sub Commit() Implements IDeklaritTransaction.Commit
        Try
            connDefault.Commit()
        Finally
            Cleanup()
        End Try
    End Sub

    Public Sub Rollback() Implements IDeklaritTransaction.Rollback
        Try
            connDefault.Rollback()
        Finally
            Cleanup()
        End Try
    End Sub

    Private Sub Cleanup()
        Thread.SetData(Thread.GetNamedDataSlot(TransactionSlotName), Nothing)
        dsDefault.Dispose()
    End Sub

End Class
