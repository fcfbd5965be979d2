Option Strict On
Option Explicit On

Namespace My

    ' The VB application framework's settings: the startup form is the sign-in form FrmPassword
    ' (linked from W3VK), whose EnterSystem runs W3_ADMIN.AppMain.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.W3_ADMIN.FrmPassword
        End Sub
    End Class

End Namespace
