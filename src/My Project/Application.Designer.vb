Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Datadoctor.Datadoctor
        End Sub

    End Class

End Namespace
