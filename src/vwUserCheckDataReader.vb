' Opens a forward-only IDataReader over the [User] rows whose UserNo and UserIsActive equal the
' given values, narrowed by Filter and sorted by Order, and hands it to the caller. Each Open
' calls init_reader, which first disposes whatever an earlier Open left, then resets state,
' rebuilds the order strings and creates a new DataStore. Dispose, also reached through Close,
' closes the reader, then the connection, then the DataStore. Each step sits in a Finally, so the
' later ones run even if an earlier one throws. m_Disposed limits that release to once per Open.
Option Strict Off
Option Explicit On

Imports Deklarit.Data
Imports System
Imports System.Data
Imports System.Collections
Imports System.Resources
Imports Deklarit.Utils
Imports System.Data.Common
Imports System.Threading

Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection


''' <summary>
''' The caller owns the reader returned by Open and must call Close or Dispose on this object when
''' done.
''' </summary>
Public Class vwUserCheckDataReader
   Implements IDisposable

   Private daCurrentTransaction As IDbTransaction

   Private filterCondition As String
   Private filterString As String
   Private filterStringCond As String

   Private orderString As String
   Private reverseOrderString As String
   Private orderArray As ArrayList

#Region "Declarations"

   Private scmdbuf As String
   Private m_WhereString As String
   ''' <summary>
   ''' Guards Dispose. On a new instance it is False, so the Dispose in the first init_reader runs,
   ''' but every member it checks is still Nothing.
   ''' </summary>
   Private m_Disposed As Boolean
   Private m_Closed As Boolean

   Private dsDefault As Deklarit.Data.DataStore
   Private connDefault As ReadWriteConnection
#End Region

   ''' <summary>
   ''' No DataStore is created here; each Open creates its own.
   ''' </summary>
   Public Sub New()
      Init_order_User()
      orderString = GetOrderString(Me.Order, True)
      reverseOrderString = GetOrderString(Me.Order, False)
   End Sub
   Private Sub init_reader()

      ' Releases what an earlier Open left open.
      Dispose()
      Initialize()
      orderString = GetOrderString(Me.Order, True)
      reverseOrderString = GetOrderString(Me.Order, False)
      ' A new DataStore is needed because the Dispose above has just disposed the previous one.
      dsDefault = New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
      m_Disposed = False
      m_Closed = True

   End Sub


   Public Property Transaction() As IDbTransaction
      Get
         Return daCurrentTransaction
      End Get
      Set(ByVal Value As IDbTransaction)
         daCurrentTransaction = Value
      End Set
   End Property


	Private cmUserSelect3 As ReadWriteCommand
   Private UserSelect3 As IDataReader

   Public Function Open(ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As IDataReader

      init_reader()
      m_Closed = False
      ' Uses the transaction picked up by Initialize when none was set.
      connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
      ' Same WHERE shape as the adapter, with filterString placed before the parameter conditions.
      m_WhereString = " WHERE " & filterString & "  (TM1.[UserNo] = @strUserNo) AND (TM1.[UserIsActive] = @blnUserIsActive)"
      scmdbuf = "SELECT TM1.[UserID], TM1.[UserNo], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive] FROM [User] TM1" + m_WhereString + " " + orderString + "  "
      cmUserSelect3 = connDefault.GetCommand(scmdbuf, False)
		With cmUserSelect3
			If ((.IDbCommand.Parameters.Count = 0)) Then
				.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strUserNo", DbType.AnsiString, 50))
				.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnUserIsActive", DbType.Boolean))
			End If
			.SetParameter(0, strUserNo)
			.SetParameter(1, blnUserIsActive)
			.ErrorMask = (.ErrorMask Or Deklarit.Data.ErrorMask.NoRows)
			' Uses Configuration.ReaderCommandBehavior only when there is no transaction, and
			' CommandBehavior.Default inside one.
			UserSelect3 = .ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
      End With
      Return UserSelect3

   End Function

   ''' <summary>
   ''' Runs the release at most once until the next Open resets m_Disposed.
   ''' </summary>
   Public Sub Dispose() Implements IDisposable.Dispose

      If Not m_Disposed Then
         m_Disposed = True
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

      Dispose()

   End Sub

#Region "OrderingSupport"

   Public Enum Attribute
      UserID
      UserNo
      UserName
      UserPassword
      UserIsActive
   End Enum

   ''' <summary>
   ''' Indexed by Attribute's numeric value, so the order must match the enum.
   ''' </summary>
   Private Shared attributeNames() As String = {
      "TM1.[UserID]", 
      "TM1.[UserNo]", 
      "TM1.[UserName]", 
      "TM1.[UserPassword]", 
      "TM1.[UserIsActive]"}

   Public Property Order() As ArrayList
      Get
         Return orderArray
      End Get
      Set(ByVal Value As ArrayList)
         orderArray = Value
      End Set
   End Property

   Public Class OrderAttribute
      Public OrderAttributeName As Attribute
      Public OrderAttributeAscending As Boolean
      Public OrderAttributeString As String

      Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
         Me.OrderAttributeName = orderAttributeName
         Me.OrderAttributeAscending = orderAttributeAscending
         Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
      End Sub

      Public Sub New(ByVal orderAttributeName As Attribute)
         Me.OrderAttributeName = orderAttributeName
         Me.OrderAttributeAscending = True
         Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
      End Sub
   End Class

   ''' <summary>
   ''' Empty list gives empty text. Otherwise keys are joined with ", " after " ORDER BY ", and each
   ''' key whose direction differs from AscendingOrder gets " DESC".
   ''' </summary>
   Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

      Dim sOrder As String = "", strKeyWord As String = ""
      If ListOrder.Count > 0 Then
         strKeyWord = " ORDER BY "
      End If

      ' Order by clause
      Dim oOrder As OrderAttribute
      For Each oOrder In ListOrder

         If AscendingOrder = oOrder.OrderAttributeAscending Then
            sOrder = sOrder + strKeyWord + " " + oOrder.OrderAttributeString
         Else
            sOrder = sOrder + strKeyWord + " " + oOrder.OrderAttributeString + " DESC"
         End If

         strKeyWord = ", "
      Next oOrder

      Return sOrder

   End Function

#End Region

   ''' <summary>
   ''' Setting it rebuilds filterString, which the next Open uses.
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

   Private Sub Init_order_User()
      Order = New ArrayList
   End Sub

   Public Shared Function GetAttributeName(ByVal attribute As vwUserCheckDataReader.Attribute) As String
      Return attributeNames(attribute)
   End Function

   ''' <summary>
   ''' dsDefault is Nothing until the first Open, hence the check.
   ''' </summary>
   Protected Sub Cleanup()
      If Not dsDefault Is Nothing Then dsDefault.Dispose()
   End Sub

   ''' <summary>
   ''' Clears m_Disposed so the next Dispose releases again. Like the adapter, it takes the thread
   ''' slot's transaction when none is usable.
   ''' </summary>
   Private Sub Initialize()
      m_Disposed = False
      m_Closed = False
      
      scmdbuf = ""
      m_WhereString = ""
      
      If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
         Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
      End If
   End Sub


End Class
