Imports System
Imports System.Data
Imports System.Threading
Imports Deklarit.Utils
Imports Deklarit.Data
Imports Config = SampleTrackingSystemDK.Configuration
''' <summary>
''' Forward-only counterpart of the adapter. Open returns the live reader, and Dispose or Close on
''' this object releases the reader, the connection and the data store.
''' </summary>
Public Class vwUserDataReader
	Implements IDisposable


#Region "######### ENUMERATIONS ##########"
    #Region " ### Query's Orders"
    ''--------------------------------------------------
    '' <summary>
    '' Enumeration of order's field
    '' </summary>
    ''--------------------------------------------------
    Public Enum Attribute
		''' <summary>
		''' These values index attributeNames, so each member needs an entry at the same position
		''' there. Order items must be this class's OrderAttribute, not the adapter's.
		''' </summary>
		UserID = 0
		UserNo = 1
		UserName = 2
		UserPassword = 3
		UserIsActive = 4
	End Enum

    ''--------------------------------------------------
    '' <summary>
    '' Allows to create an order's field with the sort sense.
    '' </summary>
    ''--------------------------------------------------
    Public Class OrderAttribute
        ''--------------------------------------------------
        '' <summary>The field name</summary>
        ''--------------------------------------------------
        Public OrderAttributeName As Attribute

        ''--------------------------------------------------
        '' <summary>Descending or ascending order</summary>
        ''--------------------------------------------------
        Public OrderAttributeAscending As Boolean

        ''--------------------------------------------------
        '' <summary>The field string </summary>
        ''--------------------------------------------------
        Public OrderAttributeString As String

        ''--------------------------------------------------
        '' <summary>Creates an order's field</summary>
        '' <param name="orderAttributeName">The field name</param>
        '' <param name="orderAttributeAscending">Descending or ascending order</param>
        ''--------------------------------------------------
        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        ''--------------------------------------------------
        '' <summary>Creates an order's field (by default, ascending order)</summary>
        '' <param name="orderAttributeName">The field name</param>
        ''--------------------------------------------------
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class
    #End Region
#End Region

#Region " ### OLD VARIABLES ### "

    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ' ### SELECT strings ### 
    Private scmdbuf As String
    ' ### Where string and its parts ###
    Private m_WhereString As String
    Dim m_Disposed As Boolean, m_Closed As Boolean

    ' ### Where variables ###

    '####
    ' <summary>
    ' A buffer for the current where filter value.
    ' </summary>
    '####
    Dim lV8strUser As String
    '####
    ' <summary>
    ' A buffer for the current where filter value.
    ' </summary>
    '####
    Dim lV9strUser As String


    ' ### Recordset variables ###
    Private dsDefault As Deklarit.Data.DataStore
    Private connDefault As ReadWriteConnection
    Private cmUserSelect3 As ReadWriteCommand
    Private UserSelect3 As IDataReader
#End Region

#Region " ### Load time initializers ###"


#Region " ### Transaction support variables ###"

    Public Property Transaction As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
#End Region
#Region " ### Sorted Attributes"
    ' ### Sorted Attributes ###
    Public Property Order As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property


#End Region
    Public Sub New()
        Init_order_User()
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)
    End Sub
#End Region

    ''' <summary>
    ''' A new data store is created on each Open because Dispose disposes the previous one.
    ''' </summary>
    Private Sub init_reader()
        ' ### Initialization of necessary attributes ###
        ' Releases what an earlier Open left open.
        Dispose()
        Initialize()
        ' ### Initialization of internal variables (orders) ###
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServer2005Handler(), "System.Data.SqlClient", Config.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub

    ''' <summary>
    '''  This method performs a read of the <b>User</b> table and
    '''  returns the results in a DataReader object.
    ''' </summary>
    Public Function Open( _
    ByVal strUserName As String, _
    ByVal strUserNo As String, _
    ByVal blnUserIsActive As Boolean) As System.Data.IDataReader

        ' ### Stage #1: Initializations ###
        init_reader()
        m_Closed = False
        ' ### Usual initializations, they're repeated outside the try/catch because usually the ###
        ' ### compiler doesn't see usage of already initalized variables ###
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' ### Stage #2: WhereClause Initializations ###
        ' ### Where Clause String ###
        m_WhereString = " WHERE " & filterString & "  (TM1.[UserName] like '%' + @strUserName + '%') AND (TM1.[UserIsActive] = @blnUserIsActive) AND (TM1.[UserNo] like '%' + @strUserNo + '%')"

        ' The Filter text and Order are fixed into the SQL here, so changing them later only
        ' affects the next Open.
        scmdbuf = "SELECT TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1" & m_WhereString & " " & orderString & "  "


        ' ### Creates the Command object and then the DataReader object ###
        cmUserSelect3 = connDefault.GetCommand(scmdbuf, False)
        ' ### Specifies Parameter Setting ###
        If cmUserSelect3.IDbCommand.Parameters.Count = 0 Then
            ' ### Specifies Parameter Setting ###
            cmUserSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserName", DbType.AnsiString, 50))
            ' The order name, active flag, number must match the SetParameter indexes below.
            cmUserSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnUserIsActive", DbType.Boolean))
            cmUserSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserNo", DbType.AnsiString, 50))
        End If


        ' ### Prepare Parameters for Execution ###
        lV8strUser = StringUtil.PadRight(StringUtil.RTrim(strUserName), 50, "%")
        ' Same padding as the adapter: "Ab" becomes "Ab" followed by 48 "%", and an empty value
        ' matches every non-null value.
        lV9strUser = StringUtil.PadRight(StringUtil.RTrim(strUserNo), 50, "%")
        cmUserSelect3.SetParameter(0, lV8strUser)
        cmUserSelect3.SetParameter(1, blnUserIsActive)
        cmUserSelect3.SetParameter(2, lV9strUser)
        ' ### Activates errormask, for standard and custom error handling ###
        cmUserSelect3.ErrorMask = cmUserSelect3.ErrorMask Or Deklarit.Data.ErrorMask.NoRows
        ' ### Executes query with parameters previously set ###
        UserSelect3 = cmUserSelect3.ExecuteReader( _
            IIf(daCurrentTransaction Is Nothing, Config.ReaderCommandBehavior, CommandBehavior.Default))
        ' Inside a transaction CommandBehavior.Default is used, so closing the reader leaves the
        ' transaction's connection open; otherwise Config.ReaderCommandBehavior applies. The
        ' caller reads from this reader but must still Dispose this object.
        Return UserSelect3

    End Function

    ''' <summary>
    '''  This method closes the reader and its connection.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' m_Disposed is set before closing, so a repeated call does nothing even if a close
        ' throws. The nested Finally blocks still close the connection and dispose the store when
        ' an earlier step throws. A later Open resets the flag, so the object can be reused.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not UserSelect3 Is Nothing Then UserSelect3.Close()
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    ' ### Cleanup allocated objects, if they still need to be allocated ###
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    '''  This method is an alias for <see>Dispose</see>.
    ''' </summary>
    Public Sub Close()
        Dispose()
    End Sub

#Region " ### Query Management Code ###"

    ''' <summary>
    ''' An empty list gives "". With AscendingOrder False every direction is flipped, so [UserNo
    ''' descending] gives " ORDER BY  TM1.[UserNo]".
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim orderString As String = ""
        Dim sOrderSep As String = ""

        If ListOrder.Count > 0 Then
            sOrderSep = " ORDER BY "
        End If

        For Each orderAttr In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderString = orderString & sOrderSep & " " & orderAttr.OrderAttributeString
            Else
                orderString = orderString & sOrderSep & " " & orderAttr.OrderAttributeString & " DESC"
            End If
            sOrderSep = ", "
        Next

        Return orderString
    End Function
#End Region
#Region " ### Filter system ### "
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' filterString goes between " WHERE " and the first fixed condition, so it has to be
            ' empty or end with a connector such as AND.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
#End Region
#Region " ### Order's initializers ### "
    Private Sub Init_order_User()
        Order = New ArrayList
    End Sub
#End Region
#Region " ### Query Management Code ###"
    Private Shared attributeNames() As String = { _
    "TM1.[UserID]", "TM1.[UserNo]", "TM1.[UserName]", "TM1.[UserPassword]", "TM1.[UserIsActive]"}

    Public Shared Function GetAttributeName(ByVal attribute As vwUserDataReader.Attribute) As String
        Return attributeNames(attribute)
    End Function
#End Region

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub
	Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strUser = ""
        lV9strUser = ""
		' ### Special initializer for transaction support. You can change its behavior if you have again ###
		' ### the problem you had before adding automated transaction support ###
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			' Only an unset or ended Transaction is taken from the thread slot, so one set by the
			' caller wins.
			Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub
End Class
