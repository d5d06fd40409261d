Namespace My

    Partial Friend Class MyApplication

        'Das Hauptformular ist die Standardinstanz von Textprogrammer, die auch die anderen Formulare lesen.
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WindowsApplication1.Textprogrammer
        End Sub
    End Class
End Namespace
