Imports System.Configuration
Imports System.Data.Common
Imports System.Resources
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' Opens a forward-only reader for the exact user name match. The caller must call Dispose or
''' Close, which closes the reader, the connection and the datastore.
''' </summary>
Public Class vwUserGetByNameExactDataReader
    Implements IDisposable

    '##################################################
    ' region     Private fields
    '##################################################

#Region "Private fields"

    ' current transaction used for all the adapters operations
    Private daCurrentTransaction As IDbTransaction

    ' The filter condition set as a string
    Private filterCondition As String
    ' The filter condition set as part of a WHERE clause in SQL
    Private filterString As String

    ' The filter condition set as part of a WHERE clause in SQL for string comparisons
    Private filterStringCond As String

    ' The sort order as a string that can be pasted in a SQL ORDER BY clause
    Private orderString As String

    ' The reverse sort order as a string that can be pasted in a SQL ORDER BY clause
    Private reverseOrderString As String

    ' The sort order as a list of attributes to sort on and a boolean
    Private orderArray As ArrayList

    ' The query being created
    Private scmdbuf As String

    ' The Main Where clause
    Private m_WhereString As String

    ' Has this reader already been disposed?
    Private m_Disposed As Boolean
    ' Has this reader already been closed?
    Private m_Closed As Boolean
#End Region


    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmUserSelect3 As ReadWriteCommand
    Private UserSelect3 As System.Data.IDataReader
    '##################################################
    ' region     Constructor definitions
    '##################################################

#Region "Constructor definitions"

    ''' <summary>
    ''' This is the default constructor
    ''' </summary>
    Public Sub New()
        ' The order list must exist before GetOrderString reads its Count.
        Init_order_User()

        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)
    End Sub


#End Region

    '----------------------------------------------------------------------
    ' open a datareader and cache the SQL command
    '----------------------------------------------------------------------
    Private Sub init_reader()
        ' Initialize the reader
        ' Releases what an earlier Open left open.
        Dispose()
        Initialize()

        ' Compute the order strings
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)

        ' Open the datastore ready
        dsDefault = _
            New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        ' Set cursor to be open (the reader will open it in a short while)
        m_Disposed = False
        ' Open sets this back to False right after init_reader.
        m_Closed = True

    End Sub


    '##################################################
    ' region     Transaction property
    '##################################################

#Region "Transaction property"

    ''' <summary>
    ''' You must set this to the transaction to use for the reader operations
    ''' </summary>
    ''' <remarks>
    ''' By default, it is set to the transaction context used for the current execution thread.
    ''' Therefore you don't need to set this property for actions inside an IProcess object.
    ''' </remarks>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal tx As IDbTransaction)
            daCurrentTransaction = tx
        End Set
    End Property

#End Region

    '##################################################
    ' region     Public method Open
    '##################################################

#Region "Public Method Open"


    '------------------------------------------------------------------------
    ' Open a reader as defined in initial rule
    '------------------------------------------------------------------------
    Public Function Open( _
    ByVal strUserName As String) _
    As IDataReader

        ' Each Open releases the earlier connection, command and reader, builds a new
        ' datastore and replaces those fields. Dispose is re-armed here.
        init_reader()
        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

        ' Same filter and name condition as the adapter, with no paging.
        m_WhereString = " WHERE " + filterString + "  TM1.[UserName] = @strUserName"
        scmdbuf = "SELECT TM1.[UserID], TM1.[UserName] FROM [User] TM1" + _
        m_WhereString + " " + orderString + "  "

        cmUserSelect3 = connDefault.GetCommand(scmdbuf, False)

        If _
        cmUserSelect3.IDbCommand.Parameters.Count = 0 _
        Then cmUserSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserName", DbType.AnsiString, 50))

        cmUserSelect3.SetParameter(0, strUserName)
        cmUserSelect3.ErrorMask = cmUserSelect3.ErrorMask Or ErrorMask.NoRows
        ' With no transaction, the configured ReaderCommandBehavior is used; inside a
        ' transaction it is always CommandBehavior.Default.
        UserSelect3 = cmUserSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        ' This object still owns the returned reader; Dispose closes it.
        Return UserSelect3
    End Function

#End Region

    '##################################################
    ' region     Public Method Dispose
    '##################################################

#Region "Public Method Dispose"


    ''' <summary>
    ''' This must be called after use
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The flag makes repeat calls to Dispose or Close do nothing.
        If Not m_Disposed Then
            m_Disposed = True
            ' The nested Finally blocks still close the connection and dispose the datastore
            ' when an earlier step throws. Before Open the reader and connection are Nothing,
            ' and there is nothing to close.
            Try
                If Not UserSelect3 Is Nothing Then UserSelect3.Close()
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
        ' Close and Dispose do the same thing.
        Dispose()
    End Sub

#End Region


#Region "Order specification property"

    ''' <summary>
    ''' The Order property is an arraylist containing OrderAttribute objects
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Computes the SQL equivalent string for the order by clause based on a list of attributes
    ''' </summary>
    ''' <param name="ListOrder">List of elements of type <see cref="OrderAttribute"/></param>
    ''' <param name="AscendingOrder">True for ascending orders, false for descending orders</param>
    ''' <returns>A string that can be pasted in a SQL ORDER BY clause</returns>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim res As String = ""
        Dim ordersep As String = ""

        ' An empty list returns "", and AscendingOrder False flips every direction.
        If ListOrder.Count > 0 Then ordersep = " ORDER BY "
        For Each orderAttr In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                res += ordersep + " " + orderAttr.OrderAttributeString
            Else
                res += ordersep + " " + orderAttr.OrderAttributeString + " DESC"
            End If
            ordersep = ", "
        Next

        Return res
    End Function

#End Region

    '##################################################
    ' region     Filter property
    '##################################################

#Region "Filter property"

    ''' <summary>
    ''' The attribute filter is defined as a string which will be added as is in the where
    ''' clause of the query.
    ''' Example : (UserId &gt; 10)
    ''' </summary>
    Public Property Filter() As String
        Get
            Return Me.filterCondition
        End Get
        Set(ByVal Value As String)
            Me.filterCondition = Value
            Me.filterString = QueryHelper.AddFilterString(Me.filterCondition)
        End Set
    End Property

#End Region

    '##################################################
    ' region     Order by helper methods
    '##################################################

#Region "Order by helper methods"

    ' This method is used to initalize the sort spec for a
    Private Sub Init_order_User()
        Me.Order = New ArrayList()
    End Sub

#End Region

    '##################################################
    ' region     Attribute enumeration type
    '##################################################

#Region "Attribute enumeration type"

    ''' <summary>
    ''' You can refer to the attributes of a vwUserGetByNameExact object using the enumeration SampleTrackingSystemDK.vwUserGetByNameExactDataReader.Attribute.
    ''' </summary>
    ''' <remarks>
    ''' Items which are internal to the system look like : __ItemName. These are using during code generation and we do not recommend that you rely on
    ''' specific code being generated for these items which is subject to change.
    ''' </remarks>
    Public Enum Attribute
        ''' <summary>
        ''' Attribute UserID. This can be referred using the x-path expression : User.UserID.
        ''' </summary>
        UserID
        ''' <summary>
        ''' Attribute UserName. This can be referred using the x-path expression : User.UserName.
        ''' </summary>
        UserName
    End Enum

#End Region

    ' Attributes name in string format
    Private Shared attributeNames As String() = New String(1) {"TM1.[UserID]", "TM1.[UserName]"}

    ''' <summary>
    ''' Each attribute in the SampleTrackingSystemDK.vwUserGetByNameExactDataReader.Attribute enumeration can be translated into an attribute name in string format
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
        Return attributeNames(CInt(attributeValue))
    End Function

    ' Cleanup whatever may be left open
    Protected Sub Cleanup()
        ' The datastore is created anew by each Open, so it is disposed here and not reused.
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    '-----------------------------------------------------------------------------------------
    ' Private Initialization method
    '-----------------------------------------------------------------------------------------
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""

        ' The thread's transaction is used only while none that is still open has been set.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub


    ' Internal class used as the type of elements in the ArrayList Order.
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String


        Public Sub New(ByVal attributeName As Attribute, _
            ByVal isAscending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = isAscending
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub

        Public Sub New(ByVal attributeName As Attribute)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub


    End Class


End Class
