Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Center_for_Diagnostic_belrevik_happy_new_year.Form1
        End Sub
    End Class
End Namespace
