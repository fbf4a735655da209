' Stand-in for eZee.Data.Manager, another maker's library: its SQL Server connection, here to a
' SQLite database of a server folder, as in eZeeCommonLib.eZeeDatabase.
Namespace eZee.Data.Manager

    Public Class SQLConnection
        Private mConnection As SqliteConnection

        Public Property ServerName As String
        Public Property DatabaseName As String

        ''' <summary>Opens the database; throws when the server or the database is unknown.</summary>
        Public Sub Connect()
            mConnection = eZeeCommonLib.eZeeDatabase.Open(ServerName, DatabaseName)
        End Sub
    End Class

End Namespace
