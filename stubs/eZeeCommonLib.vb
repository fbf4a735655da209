' Stand-in for eZeeCommonLib, another maker's library that no registry serves: the machine
' settings, the data types and the SQL Server connection that the program calls. Here a server is a
' folder and a database is one SQLite file, <name>.db, in it.
Namespace eZeeCommonLib

    Public Enum enApplication
        DATADOCTOR
    End Enum

    Public Class eZeeDataType
        Public Const COUNTRY_SIZE As Integer = 4
    End Class

    ''' <summary>This machine's settings for an application, from the environment (DATADOCTOR_SERVERNAME).</summary>
    Public Class clsMachineSettings
        Public ReadOnly _ServerName As String

        Public Sub New(application As enApplication)
            _ServerName = Environment.GetEnvironmentVariable(application.ToString() & "_SERVERNAME")
        End Sub
    End Class

    Public Class eZeeDatabase
        Friend Shared CurrentServer As String
        Friend Shared CurrentDatabase As String

        Public Property ServerName As String

        Public Sub Connect()
            CurrentServer = ServerFolder(ServerName)
        End Sub

        Public Shared Sub change_database(name As String)
            Open(CurrentServer, name).Dispose()
            CurrentDatabase = name
            eZeeNextGen.Core.db_name_WH = name & "_WH"
        End Sub

        Private Shared Function ServerFolder(server As String) As String
            If Not Directory.Exists(server) Then Throw New Exception("Cannot connect to server '" & server & "'.")
            Return server
        End Function

        ''' <summary>Opens a database of a server; throws when either is unknown.</summary>
        Friend Shared Function Open(server As String, database As String) As SqliteConnection
            Dim file As String = Path.Combine(ServerFolder(server), database & ".db")
            If Not IO.File.Exists(file) Then Throw New Exception("Cannot open database '" & database & "' on server '" & server & "'.")
            Dim conn As New SqliteConnection("Data Source=" & file)
            conn.Open()
            Return conn
        End Function
    End Class

End Namespace
