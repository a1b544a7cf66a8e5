Option Strict On
Option Explicit On


Namespace My

    ' The compiler's Sub Main runs this application, which opens Form1 as its main form.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Uvula.Form1
        End Sub
    End Class
End Namespace
