' Stand-in for eZeeCommonLib.clsDataOperation, another maker's data layer, and for the SQL Server
' behind it. SQLite runs the program's SQL as it is; this class adds only the T-SQL forms that the
' program sends and SQLite lacks: a leading "use <database> ", the dbo schema prefix and
' IF COL_LENGTH('<table>','<column>') IS [NOT] NULL <statement>.
Imports System.Text.RegularExpressions

Namespace eZeeCommonLib

    Public Class clsDataOperation
        Private ReadOnly mParameters As New List(Of SqliteParameter)

        ''' <summary>"" until a statement fails; then that error's text, for the rest of this object's life.</summary>
        Public Property ErrorMessage As String = ""

        Public Sub ClearParameters()
            mParameters.Clear()
        End Sub

        Public Sub AddParameter(name As String, type As SqlDbType, size As Integer, value As Object)
            mParameters.Add(New SqliteParameter(name, value))
        End Sub

        ''' <summary>Runs the SQL in the selected database and returns the rows changed, or -1 on an error.</summary>
        Public Function ExecNonQuery(strQuery As String) As Integer
            Try
                Dim database As String = eZeeDatabase.CurrentDatabase
                Dim sql As String = Regex.Replace(strQuery, "\[?dbo\]?\.", "", RegexOptions.IgnoreCase)
                Dim use As Match = Regex.Match(sql, "^\s*use\s+(\S+)\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If use.Success Then
                    database = use.Groups(1).Value
                    sql = use.Groups(2).Value
                End If
                Using conn As SqliteConnection = eZeeDatabase.Open(eZeeDatabase.CurrentServer, database)
                    Dim condition As Match = Regex.Match(sql, "^\s*IF\s+COL_LENGTH\('([^']*)'\s*,\s*'([^']*)'\)\s+IS\s+(NOT\s+)?NULL\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    If condition.Success Then
                        Dim check As New SqliteCommand("SELECT COUNT(*) FROM pragma_table_info(@table) WHERE name = @column COLLATE NOCASE", conn)
                        check.Parameters.AddWithValue("@table", condition.Groups(1).Value)
                        check.Parameters.AddWithValue("@column", condition.Groups(2).Value)
                        If (CLng(check.ExecuteScalar()) > 0) <> condition.Groups(3).Success Then Return 0
                        sql = condition.Groups(4).Value
                    End If
                    Dim command As New SqliteCommand(sql, conn)
                    command.Parameters.AddRange(mParameters.ToArray())
                    Return command.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return -1
            End Try
        End Function
    End Class

End Namespace
