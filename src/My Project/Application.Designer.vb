Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
            Me.EnableVisualStyles = True
        End Sub

        ''' <summary>Dialog1 runs as the main form: the wizard is the whole program.</summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WireWiz.My.Forms.Dialog1
        End Sub
    End Class
End Namespace
