' Stand-in for eZee.Data.Manager, another maker's library: its SQL Server connection, here to a
' SQLite database of a server folder, as in eZeeCommonLib.eZeeDatabase.
Namespace eZee.Data.Manager

    Public Class SQLConnection
        Public Property ServerName As String
        Public Property DatabaseName As String

        ''' <summary>Checks that the database opens, as change_database does; throws when the server or the database is unknown.</summary>
        Public Sub Connect()
            eZeeCommonLib.eZeeDatabase.Open(ServerName, DatabaseName).Dispose()
        End Sub
    End Class

End Namespace
