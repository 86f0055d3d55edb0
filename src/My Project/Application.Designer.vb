Namespace My
    ' Startet das Programm über das VB-Anwendungsframework mit frmMain als Hauptformular.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.selnoTor.TAPI_ActivityMonitor.frmMain
        End Sub
    End Class
End Namespace
