' Stand-in for eZeeNextGen.Core, another maker's library: the global that names the warehouse
' database of the selected database (set by eZeeDatabase.change_database).
Namespace eZeeNextGen.Core

    Public Module modGlobal
        Public db_name_WH As String = ""
    End Module

End Namespace
