Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.KioskParser.KioskLogParser
        End Sub
    End Class
End Namespace
