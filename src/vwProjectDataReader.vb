Option Strict Off
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Collections
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Resources
Imports System.Threading


''' <summary>
''' Streams matching Project rows as an open IDataReader, using the same search conditions, Filter
''' and Order handling as vwProjectDataAdapter. Each Open first disposes whatever an earlier Open
''' left, resets its fields, creates a new DataStore, runs the query and returns the live reader.
''' The reader and its connection stay open until the caller calls Close or Dispose. These close the
''' reader, then the connection, then the store, each step in a Finally block so a failure still
''' runs the later ones.
''' </summary>
Public Class vwProjectDataReader
    Implements IDisposable

    'Database objects
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    Private scmdbuf As String
    Private m_WhereString As String

    'Data Recordset Variables
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    'Datastore object
    Private lV8strProj As String
    Private lV9strProj As String
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmProjectSelect3 As ReadWriteCommand
    Private ProjectSelect3 As IDataReader


    'Constructor; <Init logic>
    Public Sub New()
    
  ' No DataStore is created here; init_reader makes a new one on every Open, so Dispose before the
  ' first Open finds nothing to release.
  Init_order_Project()
  orderString = GetOrderString(Order, True)
  reverseOrderString = GetOrderString(Order, False)
End Sub

    Private Sub init_reader()
        
  ' Releases what an earlier Open left open.
  Dispose()
  ' Resets fields and picks up the thread's transaction before the connection is requested in
  ' Open.
  Initialize()
  'We will re-calculate the order string, taking into account that the user could have modified the Order
  orderString = GetOrderString(Order, True)
  reverseOrderString = GetOrderString(Order, False)
  ' Created after Dispose has released the previous store, so each Open works with its own store.
  Me.dsDefault = New DataStore(New SqlServer2005Handler, "System.Data.SqlClient", Configuration.ConnectionString, SampleTrackingSystemDK.DeklaritTransaction.TransactionSlotName)
  ' Clearing m_Disposed lets the next Dispose or Close release this Open's reader and connection.
  m_Disposed = False
  m_Closed = True
End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Transaction = daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Function Open(ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean) As IDataReader
        
  init_reader()
  m_Closed = False
  Me.connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
  ' filterString from Filter sits between WHERE and the fixed conditions, matching the adapter's
  ' query.
  m_WhereString = " WHERE " + filterString + " " & _
  " (TM1.[ProjectNo] like '%' + @strProjectNo + '%' and TM1.[ProjectName] like '%' + @strProjectName + '%') AND (TM1.[ProjectIsActive] = @blnIsActive)"
  
    scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectNo], TM1.[ProjectName], TM1.[ProjectDate], TM1.[ProjectIsActive] FROM [Project] TM1" & _
    m_WhereString & " " & orderString & "  "
  cmProjectSelect3 = Me.connDefault.GetCommand(scmdbuf, False)

  ' Parameters are added only when the command has none, so the same command never gets them
  ' twice.
  If cmProjectSelect3.IDbCommand.Parameters.Count = 0 Then
    cmProjectSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectNo", DbType.AnsiString, 50))
    cmProjectSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString, 50))
    cmProjectSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
  End If

  ' Right-trimmed texts are padded with '%' to 50 characters. Trailing wildcards keep the
  ' "contains" match, and an empty text matches any non-null value.
  lV8strProj = StringUtil.PadRight(StringUtil.RTrim(strProjectNo), 50, "%")
  lV9strProj = StringUtil.PadRight(StringUtil.RTrim(strProjectName), 50, "%")
  cmProjectSelect3.SetParameter(0, lV8strProj)
  cmProjectSelect3.SetParameter(1, lV9strProj)
  cmProjectSelect3.SetParameter(2, blnIsActive)
  cmProjectSelect3.ErrorMask = cmProjectSelect3.ErrorMask Or ErrorMask.NoRows
  ' The configured reader behavior is used only when no transaction was found; inside a
  ' transaction, Default is used.
  ProjectSelect3 = cmProjectSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
  ' The returned reader belongs to this object; Close or Dispose here closes it together with the
  ' connection.
  Return ProjectSelect3
End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        
  ' Repeated calls do nothing until the next Open resets m_Disposed.
  If Not m_Disposed Then
    m_Disposed = True
    Try
      If Not ProjectSelect3 Is Nothing Then ProjectSelect3.Close()
    Finally
      Try
        If Not Me.connDefault Is Nothing Then Me.connDefault.Close()
      Finally
        Cleanup
      End Try
    End Try
  End If
End Sub

    Public Sub Close()
    
  ' Same effect as Dispose; no separate closed state is kept.
  Dispose
End Sub

   #Region "ORDER"
    'Order property, an arraylist of OrderAttributes
    Public Property Order() As ArrayList
        Get
            Order = orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ' Function that returns a String containing the Attributes which are currently set for order
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
  Dim orderAttribute As OrderAttribute
  
  Dim strResult As String = ""
  Dim strSeparator As String = ""
  ' Same logic as vwProjectDataAdapter.GetOrderString: each entry uses its own direction when
  ' AscendingOrder is True and the opposite one when it is False.
  If ListOrder.Count > 0 Then
    strSeparator = " ORDER BY "
  End If

  For Each orderAttribute In ListOrder
    If orderAttribute.OrderAttributeAscending = AscendingOrder Then
      strResult = strResult + strSeparator + " " + orderAttribute.OrderAttributeString
    Else
      strResult = strResult + strSeparator + " " + orderAttribute.OrderAttributeString + " DESC"
    End If
    strSeparator = ", "
  Next
  Return strResult
End Function
#End Region

#Region "FILTER"
    Public Property Filter() As String
        Get
            Filter = filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
#End Region

#Region "CODE GENERATOR PROGRAM"
    ' -------------------------------------------------------------------------------
    '    Begin: Code generator program
    ' -------------------------------------------------------------------------------
    Private Sub Init_order_Project()
        
    order = new ArrayList()    
  End Sub

    Enum Attribute
    ProjectID
    ProjectNo
    ProjectName
    ProjectDate
    ProjectIsActive
  End Enum
    Private Shared attributeNames() As String = _
  New String(4) {"TM1.[ProjectID]", "TM1.[ProjectNo]", "TM1.[ProjectName]", "TM1.[ProjectDate]", "TM1.[ProjectIsActive]"}

    Public Shared Function GetAttributeName(ByVal attribute As vwProjectDataReader.Attribute) As String
        GetAttributeName = attributeNames(attribute)    
  End Function

    Public Class OrderAttribute
        Public OrderAttributeName As vwProjectDataReader.Attribute
    Public OrderAttributeAscending As Boolean
    Public OrderAttributeString As String
        Public Sub New(ByVal attributeName As vwProjectDataReader.Attribute, ByVal ascending As Boolean)
      OrderAttributeName = attributeName
      OrderAttributeAscending = ascending
      OrderAttributeString = attributeNames(OrderAttributeName)
    End Sub
        Public Sub New(ByVal attributeName As vwProjectDataReader.Attribute)
      OrderAttributeName = attributeName
      OrderAttributeAscending = True
      OrderAttributeString = attributeNames(OrderAttributeName)
    End Sub
  End Class
    ' Cleanup procedure
    Protected Sub Cleanup()
        
    ' Guarded because dsDefault is Nothing until the first Open.
    If Not dsDefault Is Nothing Then dsDefault.Dispose()
  End Sub
    Private Sub Initialize()
  m_Disposed = False
  m_Closed = False
  scmdbuf = ""
  m_WhereString = ""
  lV8strProj = ""
  lV9strProj = ""
  ' A stored transaction is kept while it still has a connection; otherwise the thread slot's
  ' transaction, possibly Nothing, is used.
  If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
    Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(SampleTrackingSystemDK.DeklaritTransaction.TransactionSlotName)), IDbTransaction)
  End If
End Sub
#End Region

End Class
