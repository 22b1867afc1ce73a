Namespace My

    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Prj_PictureColumn.Form1
            Global.Prj_PictureColumn.Form2.Show()
        End Sub
    End Class
End Namespace
