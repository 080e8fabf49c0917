Namespace My

    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.USBremove.My.MyProject.Forms.frmUSBRemoval
        End Sub

    End Class

End Namespace
