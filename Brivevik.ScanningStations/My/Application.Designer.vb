Namespace My

    ' The station starts with FrmMain as My.Application's main form (MyType WindowsForms).
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Brivevik.ScanningStations.FrmMain
        End Sub
    End Class
End Namespace
