Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ObvoRia.frmMain
        End Sub

    End Class
End Namespace
