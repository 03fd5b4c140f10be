Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' The Tags Editor (Form1) opens instead of frm_Main when the program is started with the
        ''' argument Form1.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            If Me.CommandLineArgs.Contains("Form1") Then
                Me.MainForm = Global.MultipleTags.Form1
            Else
                Me.MainForm = Global.MultipleTags.frm_Main
            End If
        End Sub
    End Class
End Namespace
