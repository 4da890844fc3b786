Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ConfigMgr_Offline_Updating.OfflineUpdating
        End Sub
    End Class
End Namespace
