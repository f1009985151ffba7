' Runs a filtered, sorted SELECT over the Sample table joined to Project and returns an open
' IDataReader to the caller. Each Open rebuilds the whole state: init_reader releases what an
' earlier Open left open, takes a transaction from the thread's named data slot when no usable one
' is set, and creates a new DataStore. The WHERE and ORDER BY text is then built from the Filter
' and Order properties, and six parameters are bound. Set Filter and Order before Open. The reader
' depends on this object's connection, so Close or Dispose the object once reading is done.
Option Explicit On

Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils

Imports System
Imports System.Data

Public Class vwSampleDataReader
    Implements IDisposable

    Private daCurrentTransaction As IDbTransaction

    Private filterCondition As String

    Private filterString As String
    Private filterStringCond As String

    Private orderString As String
    Private reverseOrderString As String

    Private orderArray As ArrayList

    Public Sub New()
        MyBase.new()

        Init_order_Sample()

        ' Order is still an empty list here, so both strings come out empty; init_reader builds
        ' them again at each Open from whatever Order holds by then.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Private Sub init_reader()
        ' Releases what an earlier Open left open.
        Me.Dispose()
        ' Initialize sets m_Disposed back to False. Without this, the next Dispose would skip
        ' releasing the reader and connection this Open is about to create.
        Me.Initialize()

        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServer2005Handler(), _
                                                "System.Data.SqlClient", _
                                                Configuration.ConnectionString, _
                                                SampleTrackingSystemDK.DeklaritTransaction.TransactionSlotName)

        m_Disposed = False
        m_Closed = True
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    Public Function Open(ByVal strSampleNo As String, ByVal strSampleName As String, ByVal strProjectName As String, ByVal strSampleLocation As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date) As IDataReader
        init_reader()

        m_Closed = False
        ' The transaction, whether set by the caller or taken from the thread slot by Initialize,
        ' decides which connection the command runs on.
        connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        ' filterString goes straight after WHERE, ahead of the fixed conditions. The date test
        ' includes both ends of the range, and a row whose column is NULL fails its LIKE test.
        m_WhereString = " WHERE " & filterString & " " & _
 " (TM1.[SampleNo] like '%' + @strSampleNo + '%') AND (TM1.[SampleName] like '%' + @strSampleName + '%') AND (T2.[ProjectName] like '%' + @strProjectName + '%') AND (TM1.[SampleDate] >= @dtStartDate and TM1.[SampleDate] <= @dtEndDate) AND (TM1.[SampleLocation] like '%' + @strSampleLocation + '%')"
        scmdbuf = "SELECT TM1.[SampleID], TM1.[SampleNo], TM1.[SampleName], TM1.[SampleParentID], TM1.[SampleBarCode], TM1.[SampleDate], TM1.[SampleLocation], TM1.[SampleNotes], T2.[ProjectName], TM1.[ProjectID], TM1.[IsActive] FROM ([Sample] TM1 INNER JOIN [Project] T2 ON T2.[ProjectID] = TM1.[ProjectID])" & _
            m_WhereString & " " & _
            orderString & "  "

        cmSampleSelect3 = connDefault.GetCommand(scmdbuf, False)
        ' Parameters are added only when the command has none. Otherwise the existing ones are
        ' kept, and only their values are set below.
        If cmSampleSelect3.IDbCommand.Parameters.Count = 0 Then
            cmSampleSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSampleNo", DbType.AnsiString, 50))
            cmSampleSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSampleName", DbType.AnsiString, 50))
            cmSampleSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strProjectName", DbType.AnsiString, 50))
            cmSampleSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@dtStartDate", DbType.Date))
            cmSampleSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@dtEndDate", DbType.Date))
            cmSampleSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSampleLocation", DbType.AnsiString, 50))
        End If

        ' Each text is right-trimmed and padded with % to the declared size of 50. For example,
        ' "AB" gains 48 trailing % and still matches any value containing AB, while an empty input
        ' becomes all % and matches every non-null value.
        lV8strSamp = StringUtil.PadRight(StringUtil.RTrim(strSampleNo), 50, "%")
        lV9strSamp = StringUtil.PadRight(StringUtil.RTrim(strSampleName), 50, "%")
        lV10strPro = StringUtil.PadRight(StringUtil.RTrim(strProjectName), 50, "%")
        lV11strSam = StringUtil.PadRight(StringUtil.RTrim(strSampleLocation), 50, "%")

        ' SetParameter works by position, so these indices must follow the order of the Add calls
        ' above: the location is index 5, even though it is the fourth argument of Open.
        cmSampleSelect3.SetParameter(0, lV8strSamp)
        cmSampleSelect3.SetParameter(1, lV9strSamp)
        cmSampleSelect3.SetParameter(2, lV10strPro)
        cmSampleSelect3.SetParameterDateObject(3, dtStartDate)
        cmSampleSelect3.SetParameterDateObject(4, dtEndDate)
        cmSampleSelect3.SetParameter(5, lV11strSam)

        ' The flag is ORed in, so any bits already set in the mask are kept.
        cmSampleSelect3.ErrorMask = cmSampleSelect3.ErrorMask Or ErrorMask.NoRows

        ' Outside a transaction the configured behavior is used. Inside one,
        ' CommandBehavior.Default is used, so the reader does not apply the configured behavior to
        ' the transaction's connection.
        SampleSelect3 = cmSampleSelect3.ExecuteReader(IIf(Me.daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Return SampleSelect3

    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Makes repeated calls do nothing until Initialize clears the flag. The nested Finally
        ' blocks make sure the connection is closed even if closing the reader throws, and that
        ' Cleanup runs even if closing the connection throws.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not SampleSelect3 Is Nothing Then SampleSelect3.Close()
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Me.Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub Close()
        Me.Dispose()
    End Sub

    Public Property Order() As ArrayList
        Get
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds one ORDER BY item. The column text is taken from attributeNames when the item is
    ''' built.
    ''' </summary>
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
    ''' AscendingOrder set to False flips every direction. Given [SampleDate ascending, SampleNo
    ''' descending], True yields " ORDER BY  TM1.[SampleDate],  TM1.[SampleNo] DESC" and False
    ''' yields " ORDER BY  TM1.[SampleDate] DESC,  TM1.[SampleNo]". An empty list yields "".
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim strOrder As String = ""
        Dim separator As String = ""

        If ListOrder.Count > 0 Then
            separator = " ORDER BY "
        End If

        For Each orderAttr As OrderAttribute In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                strOrder &= separator & " " & orderAttr.OrderAttributeString
            Else
                strOrder &= separator & " " & orderAttr.OrderAttributeString & " DESC"
            End If
            separator = ", "
        Next

        Return strOrder
    End Function

    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            ' The raw condition is kept for the getter, and the text produced by QueryHelper is
            ' what Open places after WHERE.
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Sample()
        Order = New ArrayList
    End Sub

    ''' <summary>
    ''' Each member's value is used as an index into attributeNames, so the two lists must keep the
    ''' same order and the same count of eleven.
    ''' </summary>
    Public Enum Attribute
        SampleID
        SampleNo
        SampleName
        SampleParentID
        SampleBarCode
        SampleDate
        SampleLocation
        SampleNotes
        ProjectName
        ProjectID
        IsActive
    End Enum

    ''' <summary>
    ''' TM1 and T2 are the aliases that Open's SELECT gives to Sample and Project.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[SampleID]", "TM1.[SampleNo]", "TM1.[SampleName]", "TM1.[SampleParentID]", "TM1.[SampleBarCode]", "TM1.[SampleDate]", "TM1.[SampleLocation]", "TM1.[SampleNotes]", "T2.[ProjectName]", "TM1.[ProjectID]", "TM1.[IsActive]"}

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    Dim dsDefault As Deklarit.Data.DataStore

    Dim connDefault As Deklarit.Data.ReadWriteConnection

    Private cmSampleSelect3 As Deklarit.Data.ReadWriteCommand
    Private SampleSelect3 As IDataReader

    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private scmdbuf As String
    Private m_WhereString As String
    Private lV8strSamp As String
    Private lV9strSamp As String
    Private lV10strPro As String
    Private lV11strSam As String
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strSamp = ""
        lV9strSamp = ""
        lV10strPro = ""
        lV11strSam = ""
        ' A transaction whose Connection is Nothing counts as unusable and is replaced by whatever
        ' the current thread holds in the named slot.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(SampleTrackingSystemDK.DeklaritTransaction.TransactionSlotName))
        End If
    End Sub
End Class
