Namespace My

    Partial Friend Class MyApplication

        ' The application model starts the program with MDIForm1, which shows the splash Form10.
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SALTIRSOIL_M.MDIForm1
        End Sub
    End Class

End Namespace
