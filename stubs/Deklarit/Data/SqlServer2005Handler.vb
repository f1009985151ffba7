' Stand-in for Deklarit.Data.SqlServer2005Handler of the Deklarit runtime. SQL Server can't be
' had here, so the stand-in runtime runs on SQLite, and this handler rewrites each T-SQL
' statement that src/ sends into SQLite's dialect just before it runs.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Deklarit.Data

    Public Class SqlServer2005Handler

        Private Shared ReadOnly TableHint As New Regex("\s+WITH\s*\(\s*(NOLOCK|UPDLOCK)\s*\)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly UpdateLockTable As New Regex("FROM\s+(\[?\w+\]?)(\s+\w+)?\s+WITH\s*\(\s*UPDLOCK\s*\)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly Top As New Regex("^SELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
        Private Shared ReadOnly LikeConcat As New Regex("('[^']*')\s*\+\s*(@\w+)\s*\+\s*('[^']*')")
        Private Shared ReadOnly Identity As New Regex("\b(int|bigint)\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)\s+NOT\s+NULL\s+PRIMARY\s+KEY", RegexOptions.IgnoreCase)

        ''' <summary>The table that a WITH (UPDLOCK) read locks, or Nothing.</summary>
        Friend Function LockedTable(ByVal sql As String) As String
            Dim m As Match = UpdateLockTable.Match(sql)
            Return If(m.Success, m.Groups(1).Value, Nothing)
        End Function

        Friend Function ToSqlite(ByVal sql As String) As String
            sql = TableHint.Replace(sql, "")
            sql = Regex.Replace(sql, "SCOPE_IDENTITY\(\)", "last_insert_rowid()", RegexOptions.IgnoreCase)
            sql = LikeConcat.Replace(sql, "$1 || $2 || $3")
            sql = Identity.Replace(sql, "INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT")
            sql = Regex.Replace(sql, "\)\s+PERSISTED\b", ") STORED", RegexOptions.IgnoreCase)
            Return MoveTopToLimit(sql)
        End Function

        ''' <summary>
        ''' Takes "TOP n" out of every SELECT, nested ones too, and puts "LIMIT n" at the end of
        ''' that SELECT: before the parenthesis that closes it, or at the end of the statement.
        ''' </summary>
        Private Function MoveTopToLimit(ByVal sql As String) As String
            Dim result As New StringBuilder()
            Dim limits As New Stack(Of KeyValuePair(Of Integer, String))()
            Dim depth As Integer = 0
            Dim inString As Boolean = False
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                If inString Then
                    If c = "'"c Then inString = False
                ElseIf c = "'"c Then
                    inString = True
                ElseIf c = "("c Then
                    depth += 1
                ElseIf c = ")"c OrElse c = ";"c Then
                    Dim level As Integer = If(c = ")"c, depth, 0)
                    While limits.Count > 0 AndAlso limits.Peek().Key >= level
                        result.Append(" LIMIT ").Append(limits.Pop().Value).Append(" ")
                    End While
                    If c = ")"c Then depth -= 1
                ElseIf Char.ToUpperInvariant(c) = "S"c AndAlso (i = 0 OrElse Not Char.IsLetterOrDigit(sql(i - 1))) Then
                    Dim m As Match = Top.Match(sql.Substring(i))
                    If m.Success Then
                        limits.Push(New KeyValuePair(Of Integer, String)(depth, m.Groups(1).Value))
                        result.Append("SELECT ")
                        i += m.Length
                        Continue While
                    End If
                End If
                result.Append(c)
                i += 1
            End While
            While limits.Count > 0
                result.Append(" LIMIT ").Append(limits.Pop().Value)
            End While
            Return result.ToString()
        End Function

    End Class

End Namespace
