Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.FBAPP_filePath.frm_Main
        End Sub
    End Class
End Namespace
