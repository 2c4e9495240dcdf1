Namespace My
    'Startet das Programm mit FormMain als Hauptformular.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.NorveVex.FormMain
        End Sub
    End Class
End Namespace
