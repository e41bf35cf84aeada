Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.OBNOZO.TORRATIA2ArchiveForm
        End Sub
    End Class
End Namespace
