Option Strict Off
Option Explicit On

Imports System
Imports System.Data


''' <summary>
''' Typed data set with the single "User" table that UserDataAdapter fills and saves. The table
''' has no primary key: UserID may be DBNull in a new row until the insert writes the identity
''' back, and rows are only appended, so a refill adds them again.
''' </summary>
Public Class UserDataSet
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "UserDataSet"
        MyBase.Tables.Add(New UserDataTable())
    End Sub


    ''' <summary>
    ''' Looked up by name on every call, so the sets made by Clone, Copy and GetChanges return
    ''' their own table without any rebinding. Nothing once the table has been removed.
    ''' </summary>
    Public ReadOnly Property User() As UserDataTable
        Get
            Return CType(MyBase.Tables("User"), UserDataTable)
        End Get
    End Property


    Public Class UserDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Every column allows DBNull and defaults to it. Clone and Merge create the table through
        ''' this constructor and then replace the columns with copies of the source's.
        ''' </summary>
        Public Sub New()
            MyBase.New("User")
            Me.AddColumn("UserID", GetType(System.Int32))
            Me.AddColumn("UserNo", GetType(System.String), 50)
            Me.AddColumn("UserName", GetType(System.String), 50)
            Me.AddColumn("UserPassword", GetType(System.String), 50)
            Me.AddColumn("UserIsActive", GetType(System.Boolean))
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


        Default Public ReadOnly Property Item(index As Integer) As UserRow
            Get
                Return DirectCast(Me.Rows(index), UserRow)
            End Get
        End Property


        ''' <summary>
        ''' Lets For Each run over the table; Deleted rows are included.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function


        Public Function NewUserRow() As UserRow
            Return DirectCast(Me.NewRow(), UserRow)
        End Function


        Public Sub AddUserRow(row As UserRow)
            Me.Rows.Add(row)
        End Sub


        ''' <summary>
        ''' Every row of this table, including those made by Clone, Copy, Merge and ImportRow, is
        ''' created here, so the casts to UserRow always succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New UserRow(builder)
        End Function


        Protected Overrides Function GetRowType() As System.Type
            Return GetType(UserRow)
        End Function
    End Class


    ''' <summary>
    ''' The typed properties read and write the column by name. Reading one whose value is
    ''' DBNull throws StrongTypingException.
    ''' </summary>
    Public Class UserRow
        Inherits DataRow

        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub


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


        Public Property UserNo() As String
            Get
                Try
                    Return CType(Me("UserNo"), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserNo because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me("UserNo") = value
            End Set
        End Property


        Public Property UserName() As String
            Get
                Try
                    Return CType(Me("UserName"), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserName because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me("UserName") = value
            End Set
        End Property


        Public Property UserPassword() As String
            Get
                Try
                    Return CType(Me("UserPassword"), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserPassword because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me("UserPassword") = value
            End Set
        End Property


        Public Property UserIsActive() As Boolean
            Get
                Try
                    Return CType(Me("UserIsActive"), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserIsActive because it is DBNull.", e)
                End Try
            End Get
            Set(value As Boolean)
                Me("UserIsActive") = value
            End Set
        End Property
    End Class
End Class
