Namespace My

    ' The project's part of the generated MyApplication: it names the form that the program opens.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.LA_VB2008_2015.Form1
        End Sub

    End Class

End Namespace
