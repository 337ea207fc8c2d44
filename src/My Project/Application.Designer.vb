Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ''' <summary>Dialog1 runs as the main form: the wizard is the whole program.</summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WireWiz.My.Forms.Dialog1
        End Sub
    End Class
End Namespace
