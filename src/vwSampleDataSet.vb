Option Strict Off
Option Explicit On

Imports System
Imports System.Data


''' <summary>
''' Typed data set with the single "Sample" table that vwSampleDataAdapter fills. It has no
''' primary key or other constraint, so rows are only appended and a refill adds them again.
''' </summary>
Public Class vwSampleDataSet
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "vwSampleDataSet"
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
            Me.AddColumn("SampleParentID", GetType(System.Int64))
            Me.AddColumn("SampleBarCode", GetType(System.String), 256)
            Me.AddColumn("SampleDate", GetType(System.DateTime))
            Me.AddColumn("SampleLocation", GetType(System.String), 50)
            Me.AddColumn("SampleNotes", GetType(System.String), 256)
            Me.AddColumn("ProjectName", GetType(System.String), 50)
            Me.AddColumn("ProjectID", GetType(System.Int32))
            Me.AddColumn("IsActive", GetType(System.Boolean))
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
    ''' vwSampleDataAdapter writes the columns by name, so the row has no typed properties.
    ''' </summary>
    Public Class SampleRow
        Inherits DataRow

        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
    End Class
End Class
