Namespace My

    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
            'Windows shows an exception that a window's event leaves unhandled, such as Shell's when the service installer
            'is missing, and goes on; Mono's Windows Forms ends the program instead unless it is handled
            AddHandler Global.System.Windows.Forms.Application.ThreadException, _
                Sub(sender, e) Call New Global.System.Windows.Forms.ThreadExceptionDialog(e.Exception).ShowDialog()
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CyleVex.frmSpiffSMARTMonitorMain
        End Sub
    End Class
End Namespace
