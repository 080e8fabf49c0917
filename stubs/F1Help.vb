' Stand-in for the part of Windows that turns F1 into help: there the default window procedure
' answers F1 with WM_HELP to the focused window, whose HelpRequested event goes up to its form.
' Mono's X11 driver sends no WM_HELP, so off Windows this message filter raises HelpRequested
' on the focused control and, as Windows does, on each of its parents until one handles it,
' when F1 is pressed. It is built into USBremove.exe off Windows only.
Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            System.Windows.Forms.Application.AddMessageFilter(New F1Help())
            Return MyBase.OnInitialize(commandLineArgs)
        End Function
    End Class
End Namespace

Friend Class F1Help
    Implements IMessageFilter

    Private Const WM_KEYDOWN As Integer = &H100
    Private Shared ReadOnly RaiseHelpRequested As System.Reflection.MethodInfo = GetType(Control).GetMethod("OnHelpRequested", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg = WM_KEYDOWN AndAlso m.WParam.ToInt32() = Keys.F1 Then
            Dim help As New HelpEventArgs(Control.MousePosition)
            Dim target As Control = Control.FromChildHandle(m.HWnd)
            Do While target IsNot Nothing AndAlso Not help.Handled
                RaiseHelpRequested.Invoke(target, New Object() {help})
                target = target.Parent
            Loop
        End If
        Return False
    End Function
End Class
