' Stand-in for the helpers of Deklarit.Utils in the Deklarit runtime (Mode, StringUtil,
' DateTimeUtil, DataSetUtil), written from their callers in src/.
Imports System.Text.RegularExpressions

Namespace Deklarit.Utils

    Public NotInheritable Class Mode
        Private Sub New()
        End Sub

        Public Shared Function FromRowState(ByVal state As DataRowState) As StatementType
            Select Case state
                Case DataRowState.Added
                    Return StatementType.Insert
                Case DataRowState.Deleted
                    Return StatementType.Delete
                Case DataRowState.Modified
                    Return StatementType.Update
                Case Else
                    Return StatementType.Select
            End Select
        End Function
    End Class

    Public NotInheritable Class StringUtil
        Private Sub New()
        End Sub

        Public Shared Function RTrim(ByVal value As String) As String
            If value Is Nothing Then Return ""
            Return value.TrimEnd(" "c)
        End Function

        Public Shared Function PadRight(ByVal value As String, ByVal length As Integer, ByVal fill As String) As String
            Return If(value, "").PadRight(length, fill(0))
        End Function

        ''' <summary>
        ''' Compares a row value with a database text as the database does: a null counts as
        ''' empty and trailing blanks do not count.
        ''' </summary>
        Public Shared Function ObjectStringEquals(ByVal value As Object, ByVal text As String) As Boolean
            Dim left As String = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString())
            Return String.Equals(RTrim(left), RTrim(text), StringComparison.Ordinal)
        End Function

        ''' <summary>SQL LIKE: % for any run, _ for one character, case-insensitive.</summary>
        Public Shared Function [Like](ByVal value As String, ByVal pattern As String) As Boolean
            Dim expression As String = "^" & Regex.Escape(If(pattern, "")).Replace("%", ".*").Replace("_", ".") & "$"
            Return Regex.IsMatch(If(value, ""), expression, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End Function
    End Class

    Public NotInheritable Class DateTimeUtil
        Private Sub New()
        End Sub

        Public Shared Function ResetTime(ByVal value As DateTime) As DateTime
            Return value.Date
        End Function

        Public Shared Function ResetTimeObject(ByVal value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return value
            Return CDate(value).Date
        End Function

        Public Shared Function ResetMillisecondsObject(ByVal value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return value
            Dim d As DateTime = CDate(value)
            Return d.AddTicks(-(d.Ticks Mod TimeSpan.TicksPerSecond))
        End Function

        ''' <summary>A null row value equals the empty date that a null column reads as.</summary>
        Public Shared Function ObjectDateTimeEquals(ByVal value As Object, ByVal stored As DateTime) As Boolean
            If value Is Nothing OrElse IsDBNull(value) Then Return stored = DateTime.MinValue
            Return CDate(value) = stored
        End Function

        Public Shared Function ObjectDateEquals(ByVal value As Object, ByVal stored As DateTime) As Boolean
            If value Is Nothing OrElse IsDBNull(value) Then Return stored = DateTime.MinValue
            Return CDate(value).Date = stored.Date
        End Function
    End Class

    Public NotInheritable Class DataSetUtil
        Private Sub New()
        End Sub

        ''' <summary>
        ''' A copy of the row's original values, held in a copy of its table, so that it can be
        ''' read and deleted while the row itself stays as it is.
        ''' </summary>
        Public Shared Function CloneOriginalDataRow(ByVal row As DataRow) As DataRow
            Dim table As DataTable = row.Table.Clone()
            Dim copy As DataRow = table.NewRow()
            For Each column As DataColumn In row.Table.Columns
                copy(column.ColumnName) = row(column, DataRowVersion.Original)
            Next
            table.Rows.Add(copy)
            copy.AcceptChanges()
            Return copy
        End Function
    End Class

End Namespace
