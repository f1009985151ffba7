' Opens a forward-only reader over the Project rows whose ProjectName equals a given name,
' filtered by Filter and sorted by Order. Open calls init_reader, which disposes whatever an
' earlier Open left, resets state and builds a fresh DataStore. Open then connects, builds the
' SELECT text and returns the reader from ExecuteReader. The caller reads from that reader and
' must call Close or Dispose, which closes the reader, then the connection, then the DataStore.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Resources
Imports System.Configuration
Imports Deklarit.Data


Public Class vwProjectByNameDataReader
    Implements IDisposable


    Public Sub New()
        Init_order_Project()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub


    ''' <summary>
    ''' On a new instance the fields are still Nothing, so Dispose skips each close and Cleanup
    ''' skips the missing DataStore.
    ''' </summary>
    Private Sub init_reader()
        ' Releases what an earlier Open left open.
        Dispose()
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        ' A new DataStore is built for each Open, because Dispose has already disposed the
        ' previous one.
        dsDefault = New Deklarit.Data.DataStore( _
            New SqlServer2005Handler, _
          "System.Data.SqlClient", _
          Configuration.ConnectionString, _
          DeklaritTransaction.TransactionSlotName)

        m_Disposed = False
        m_Closed = True

    End Sub

    Dim daCurrentTransaction As IDbTransaction
    Dim filterCondition As String
    Dim filterString As String
    Dim filterStringCond As String
    Dim orderString As String
    Dim reverseOrderString As String
    Dim orderArray As ArrayList

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' Rows are not read here; the caller reads them from the returned reader until it is closed.
    ''' </summary>
    Public Function Open(ByVal strProjectName As String) As System.Data.IDataReader
        init_reader()
        'load select routine commands
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' filterString sits between WHERE and the name test and goes into the SQL text unchanged.
        m_WhereString = " WHERE " + filterString + "  TM1.[ProjectName] = @strProjectName"
        scmdbuf = "SELECT TM1.[ProjectID], TM1.[ProjectName]" & _
        " FROM [Project] TM1" & _
        m_WhereString & " " & _
           orderString & "  "

        cmProjectSelect3 = connDefault.GetCommand(scmdbuf, False)

        If cmProjectSelect3.IDbCommand.Parameters.Count = 0 Then cmProjectSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString, 50))

        cmProjectSelect3.SetParameter(0, strProjectName)

        cmProjectSelect3.ErrorMask = cmProjectSelect3.ErrorMask Or Deklarit.Data.ErrorMask.NoRows

        ' Outside a transaction the reader uses Configuration.ReaderCommandBehavior; inside one it
        ' uses CommandBehavior.Default.
        ProjectSelect3 = cmProjectSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Return ProjectSelect3

    End Function

    Dim m_Disposed As Boolean 'State indicator 
    Dim m_Closed As Boolean 'State indicator

    ''' <summary>
    ''' m_Disposed turns repeat calls into no-ops. The nested Finally blocks make sure the
    ''' connection close and Cleanup still run when an earlier step throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True 'Setting of state indicator
            Try
                If Not ProjectSelect3 Is Nothing Then ProjectSelect3.Close()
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
        Dispose()
    End Sub


    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Items whose direction matches AscendingOrder are written plain and the others get DESC, so
    ''' False gives the reverse order. An empty list gives an empty string.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim strResult As String = ""
        Dim strSeparator As String = ""

        If ListOrder.Count > 0 Then strSeparator = " ORDER BY "

        For Each orderAttr In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                strResult += strSeparator + " " + orderAttr.OrderAttributeString
            Else
                strResult += strSeparator + " " + orderAttr.OrderAttributeString + " DESC"
            End If
            strSeparator = ", "
        Next

        Return strResult

    End Function


    ''' <summary>
    ''' The setter computes filterString immediately, and Open reads only filterString.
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

    Private Sub Init_order_Project()
        Order = New ArrayList
    End Sub

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function


    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' Resets the state flags and the query text before a new query is built.
    ''' </summary>
    Private Sub Initialize()

        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""

        ' An explicitly set Transaction takes precedence. Otherwise, and once the kept one has
        ' ended, the thread's transaction slot is read again.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData( _
                                   System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

    Dim dsDefault As Deklarit.Data.DataStore
    Dim scmdbuf As String
    Dim connDefault As Deklarit.Data.ReadWriteConnection
    Dim m_WhereString As String
    Dim cmProjectSelect3 As Deklarit.Data.ReadWriteCommand
    Dim ProjectSelect3 As IDataReader
    

    Public Enum Attribute As Integer
        ProjectID
        ProjectName
    End Enum

    ''' <summary>
    ''' Indexed by Attribute value, so the entries must stay in the enum's order.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[ProjectID]", "TM1.[ProjectName]"}

    ''' <summary>
    ''' One sort key for Order; its column text is fixed at construction from attributeNames.
    ''' </summary>
    Public Class OrderAttribute

        ' Private fields 
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

    End Class

End Class
