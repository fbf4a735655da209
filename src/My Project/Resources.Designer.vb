Namespace My.Resources

    ''' <summary>The bundled scripts, from Resources.resx.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Datadoctor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property FD_10166__Peldarel_() As String
            Get
                Return ResourceManager.GetString("FD_10166__Peldarel_")
            End Get
        End Property

        Friend ReadOnly Property FD_10166__Peldarel___insertbookingtransaction_() As String
            Get
                Return ResourceManager.GetString("FD_10166__Peldarel___insertbookingtransaction_")
            End Get
        End Property

    End Module

End Namespace
