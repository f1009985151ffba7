Option Strict Off
Option Explicit On

Imports System
Imports System.Data


''' <summary>
''' Typed data set with the single "Sample" table that SampleDataAdapter fills and saves. The table
''' has no primary key: SampleID may be DBNull in a new row until the insert writes the identity
''' back, and rows are only appended, so a refill adds them again.
''' </summary>
Public Class SampleDataSet
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "SampleDataSet"
        MyBase.Tables.Add(New SampleDataTable())
    End Sub


    ''' <summary>
    ''' Looked up by name on every call, so the sets made by Clone, Copy and GetChanges return
    ''' their own table without any rebinding. Nothing once the table has been removed.
    ''' </summary>
    Public ReadOnly Property Sample() As SampleDataTable
        Get
            Return CType(MyBase.Tables("Sample"), SampleDataTable)
        End Get
    End Property


    Public Class SampleDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Every column allows DBNull and defaults to it. Clone and Merge create the table through
        ''' this constructor and then replace the columns with copies of the source's.
        ''' </summary>
        Public Sub New()
            MyBase.New("Sample")
            Me.AddColumn("SampleID", GetType(System.Int64))
            Me.AddColumn("SampleNo", GetType(System.String), 50)
            Me.AddColumn("SampleName", GetType(System.String), 256)
            Me.AddColumn("SampleBarCode", GetType(System.String), 256)
            Me.AddColumn("SampleDate", GetType(System.DateTime))
            Me.AddColumn("SampleLocation", GetType(System.String), 50)
            Me.AddColumn("SampleNotes", GetType(System.String), 256)
            Me.AddColumn("SampleCustomField1", GetType(System.String), 50)
            Me.AddColumn("SampleCustomField2", GetType(System.String), 50)
            Me.AddColumn("SampleCustomField3", GetType(System.String), 50)
            Me.AddColumn("SampleCustomField4", GetType(System.String), 50)
            Me.AddColumn("SampleCustomField5", GetType(System.String), 50)
            Me.AddColumn("IsActive", GetType(System.Boolean))
            Me.AddColumn("ProjectID", GetType(System.Int32))
            Me.AddColumn("UserID", GetType(System.Int32))
            Me.AddColumn("SampleParentID", GetType(System.Int64))
        End Sub


        ''' <summary>
        ''' maxLength applies to String columns only; a longer value makes the assignment throw.
        ''' </summary>
        Private Sub AddColumn(name As String, type As System.Type, Optional maxLength As Integer = -1)
            Dim column As New DataColumn(name, type)
            If maxLength > 0 Then
                column.MaxLength = maxLength
            End If
            column.DefaultValue = System.Convert.DBNull
            MyBase.Columns.Add(column)
        End Sub


        ''' <summary>
        ''' Same as Rows.Count, so rows in the Deleted state are counted too.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property


        Default Public ReadOnly Property Item(index As Integer) As SampleRow
            Get
                Return DirectCast(Me.Rows(index), SampleRow)
            End Get
        End Property


        ''' <summary>
        ''' Lets For Each run over the table; Deleted rows are included.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function


        Public Function NewSampleRow() As SampleRow
            Return DirectCast(Me.NewRow(), SampleRow)
        End Function


        Public Sub AddSampleRow(row As SampleRow)
            Me.Rows.Add(row)
        End Sub


        ''' <summary>
        ''' Every row of this table, including those made by Clone, Copy, Merge and ImportRow, is
        ''' created here, so the casts to SampleRow always succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New SampleRow(builder)
        End Function


        Protected Overrides Function GetRowType() As System.Type
            Return GetType(SampleRow)
        End Function
    End Class


    ''' <summary>
    ''' The typed properties read and write the column by name. Reading one whose value is
    ''' DBNull throws StrongTypingException; check IsSampleParentIDNull first.
    ''' </summary>
    Public Class SampleRow
        Inherits DataRow

        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub


        Public Property SampleID() As Long
            Get
                Try
                    Return CType(Me("SampleID"), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value SampleID because it is DBNull.", e)
                End Try
            End Get
            Set(value As Long)
                Me("SampleID") = value
            End Set
        End Property


        Public Property ProjectID() As Integer
            Get
                Try
                    Return CType(Me("ProjectID"), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value ProjectID because it is DBNull.", e)
                End Try
            End Get
            Set(value As Integer)
                Me("ProjectID") = value
            End Set
        End Property


        Public Property UserID() As Integer
            Get
                Try
                    Return CType(Me("UserID"), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserID because it is DBNull.", e)
                End Try
            End Get
            Set(value As Integer)
                Me("UserID") = value
            End Set
        End Property


        Public Property SampleParentID() As Long
            Get
                Try
                    Return CType(Me("SampleParentID"), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value SampleParentID because it is DBNull.", e)
                End Try
            End Get
            Set(value As Long)
                Me("SampleParentID") = value
            End Set
        End Property


        Public Function IsSampleParentIDNull() As Boolean
            Return Me.IsNull("SampleParentID")
        End Function
    End Class
End Class
