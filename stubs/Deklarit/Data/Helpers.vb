' Stand-in for Deklarit.Data.Helpers and Deklarit.Data.QueryHelper of the Deklarit runtime.
Namespace Deklarit.Data

    Public NotInheritable Class Helpers
        Private Sub New()
        End Sub

        ''' <summary>True for a row that Update has to write: added, modified or deleted.</summary>
        Public Shared Function IsRowChanged(ByVal row As DataRow) As Boolean
            Return row.RowState = DataRowState.Added OrElse row.RowState = DataRowState.Modified OrElse row.RowState = DataRowState.Deleted
        End Function
    End Class

    Public NotInheritable Class QueryHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The form of a Filter text that the adapters put between " WHERE " and their fixed
        ''' conditions: empty for no filter, else the condition followed by AND.
        ''' </summary>
        Public Shared Function AddFilterString(ByVal filter As String) As String
            If String.IsNullOrWhiteSpace(filter) Then Return ""
            Return " (" & filter & ") AND "
        End Function
    End Class

End Namespace
