Namespace My

    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ''' <summary>
        ''' UpdataForm, its trees handed their databases and operator by the command line: source
        ''' database, receiving database, user, password.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Dim f As UpdataForm = Global._garteRix.My.Forms.UpdataForm
            If CommandLineArgs.Count = 4 Then
                OpenTree(f.TreeFor3Hmis1, CommandLineArgs(0), CommandLineArgs(2), CommandLineArgs(3))
                OpenTree(f.TreeFor3Hmis2, CommandLineArgs(1), CommandLineArgs(2), CommandLineArgs(3))
            End If
            Me.MainForm = f
        End Sub
    End Class
End Namespace
