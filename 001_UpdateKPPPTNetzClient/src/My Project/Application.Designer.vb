Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.UpdateKPPPT_Netz_Client.Setup
        End Sub
    End Class
End Namespace
