Imports Deklarit.Data

''' <summary>
''' Forward-only access to the same query as the adapter's full fill, with no paging and no row
''' limit.
''' </summary>
Public Class vwSampleByProjectIDDataReader
    Implements IDisposable

    Private daCurrentTransaction As IDbTransaction 'Current Transaction

    'Strings to store parameters used for filters and orders.
    Private filterCondition As String 'String expression
    Private filterString As String 'Filter string

    'Parameters storing the where clauses and the orders for the Source to be used in case of paging
    Private filterStringCond As String
    Private orderString As String 'Specifies order for paging
    Private reverseOrderString As String 'Specifies reverse order for paging

    'Class storing order attributes.
    Class OrderAttribute

        ''' <summary>
        ''' OrderAttributeString is looked up from attributeNames when the object is built.
        ''' </summary>
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

        Public Sub New(ByVal attributeName As Attribute)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
    End Class

    'Array storing order attributes.
    Private orderArray As ArrayList

    ''' <summary>
    ''' Constructor for the DataReader.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        ' Order strings are built here and again on every Open, so Order changes made before
        ' Open take effect.
        Init_order_Sample()
        Me.orderString = GetOrderString(Order, True)
        Me.reverseOrderString = GetOrderString(Order, False)
    End Sub

    Private Sub init_reader()

        ' Releases what an earlier Open left open.
        Dispose()
        Initialize()
        Me.orderString = GetOrderString(Order, True)
        Me.reverseOrderString = GetOrderString(Order, False)
        ' A fresh DataStore is built on every Open, because Dispose disposes the previous one
        ' through Cleanup.
        Me.dsDefault = New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        Me.m_Disposed = False
        Me.m_Closed = True

    End Sub

    ''' <summary>
    ''' Returns or sets current Transaction.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' Opens a DataReader on the given input.
    ''' </summary>
    Public Function Open(ByVal intProjectID As System.Int32) As IDataReader
        ' init_reader resets state, picks up the thread's transaction and creates the data
        ' store before the connection is taken.
        init_reader()
        Me.m_Closed = False
        connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        ' filterString sits directly between WHERE and the ProjectID test, so it must be empty
        ' or end with a connective such as AND.
        m_WhereString = " WHERE " + filterString + "  TM1.[ProjectID] = @intProjectID" 'Added space to prevent BOL
        Me.scmdbuf = "SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleLocation], TM1.[ProjectID], T2.[ProjectName]" _
         & " FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" _
         & m_WhereString + " " _
         & orderString + "  " 'added spaces to prevent BOL.
        Me.cmSampleSelect3 = Me.connDefault.GetCommand(Me.scmdbuf, False)
        If Me.cmSampleSelect3.IDbCommand.Parameters.Count = 0 Then
            Me.cmSampleSelect3.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@intProjectID", DbType.Int32))
        End If
        ' The project ID goes in as parameter 0, never into the SQL text.
        Me.cmSampleSelect3.SetParameter(0, intProjectID)
        Me.cmSampleSelect3.ErrorMask = Me.cmSampleSelect3.ErrorMask Or Deklarit.Data.ErrorMask.NoRows
        Me.SampleSelect3 = Me.cmSampleSelect3.ExecuteReader(IIf(Me.daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        ' The returned reader stays open. The caller must call Close or Dispose to release the
        ' reader, the connection and the data store.
        Return Me.SampleSelect3
    End Function

    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    ''' <summary>
    ''' Disposes the Datareader.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' m_Disposed makes a second Dispose or Close do nothing.
        If Not Me.m_Disposed Then
            Me.m_Disposed = True
            Try
                ' The nested Finally blocks close the connection and dispose the data store
                ' even when an earlier step throws.
                If Not Me.SampleSelect3 Is Nothing Then Me.SampleSelect3.Close()
            Finally
                Try
                    If Not Me.connDefault Is Nothing Then Me.connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closes the DataReader.
    ''' </summary>
    Public Overloads Sub Close()
        ' Close and Dispose are the same; a later Open builds fresh state.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Returns or sets the order for the SELECT statement.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a string indicating the order in which data is to be displayed.
    ''' </summary>
    ''' <param name="ListOrder">Specifies an arraylist holding the order on attributes.</param>
    ''' <returns>The ORDER BY clause for the given attributes.</returns>
    Public Overloads Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim orderByString As String = ""
        Dim separator As String = ""

        If ListOrder.Count > 0 Then
            separator = " ORDER BY "
        End If

        For Each orderAttr In ListOrder
            ' With AscendingOrder False every direction flips, which gives the reverse order.
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderByString += separator + " " + orderAttr.OrderAttributeString
            Else
                orderByString += separator + " " + orderAttr.OrderAttributeString + " DESC"
            End If
            separator = ", "
        Next

        Return orderByString
    End Function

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
        Me.Order = New ArrayList()
        ' ProjectID ascending is the default order.
        Me.Order.Add(New OrderAttribute(Attribute.ProjectID, True))
    End Sub

    ' The attribute names, one for each order attribute.
    Private Shared attributeNames() As String = {"TM1.[SampleNo]", "TM1.[SampleName]", "TM1.[SampleLocation]", "TM1.[ProjectID]", "T2.[ProjectName]"}

    ' Type-safe enumeration of the order attributes.
    Enum Attribute
        ''' <summary>
        ''' The enum values index attributeNames, so both must stay in the same order.
        ''' </summary>
        SampleNo = 0
        SampleName = 1
        SampleLocation = 2
        ProjectID = 3
        ProjectName = 4
    End Enum

    ' Returns the name of the specified attribute.
    ' SampleNo; The name of the SampleNo attribute.
    ' SampleName; The name of the SampleName attribute.
    ' SampleLocation; The name of the SampleLocation attribute.
    ' ProjectID; The name of the ProjectID attribute.
    ' ProjectName; The name of the ProjectName attribute.
    Public Shared Function GetAttributeName(ByVal attr As Attribute) As String
        Return attributeNames(attr)
    End Function

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

#Region " Variable Declarations "

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmSampleSelect3 As ReadWriteCommand
    Private SampleSelect3 As IDataReader
    Private scmdbuf As String
    Private m_WhereString As String
#End Region

#Region " Initialize and Cleanup "

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

#End Region

End Class
