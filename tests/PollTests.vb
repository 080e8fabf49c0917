''' <summary>
''' Checks how the wizard follows the attached devices, which Machine lists in the USB_DEVICES file;
''' taking cmd.exe off the PATH makes the status request fail. From this the wizard sets the status
''' line and completes the installation once on page 4. It also decides what Cancel does: on pages 1
''' to 3 it asks before closing, and on page 4 it closes, warns or offers help depending on the
''' driver state. Results appear only as the message loop runs, so assertions wait with WaitFor.
''' </summary>
Public Class PollTests

    ''' <summary>
    ''' All three lines use the form "ID: description"; the first two differ only in the final
    ''' version letter, which is what separates a current driver from an out-of-date one.
    ''' </summary>
    Private Const CurrentDriver As String = "USB\VID_0B5B&PID_6410\6&1F2E3D4C&0&2: Rendalor Master Series Instrument, ver C"
    Private Const OldDriver As String = "USB\VID_0B5B&PID_6410\6&1F2E3D4C&0&2: Rendalor Master Series Instrument, ver B"
    Private Const OtherDevice As String = "USB\VID_046D&PID_C077\5&2B1E4C&0&1: USB Input Device"

    <Theory>
    <InlineData(CurrentDriver, "Current USB driver version is active.")>
    <InlineData(OldDriver, "USB driver is out of date.")>
    <InlineData(OtherDevice, "No Rendalor USB driver is active.")>
    <InlineData(Nothing, "Rendalor USB driver not found.")>
    Public Sub StatusLineFollowsTheAttachedDevices(ByVal device As String, ByVal status As String)
        Using machine As New Machine(), boxes As New MessageBoxes()
            ' Without a device, the request fails.
            If device Is Nothing Then machine.RemoveCmd() Else machine.Attach(device)
            Using f As frmUSBRemoval = Wizard.Start()
                ' The status text is passed as the failure message, so a timeout reports what the
                ' line actually said.
                Assert.True(Wizard.WaitFor(Function() f.lblCurrent.Text = status), f.lblCurrent.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OnPage4TheCurrentDriverCompletesTheInstallationOnce()
        Using machine As New Machine(), boxes As New MessageBoxes()
            machine.Attach(CurrentDriver)
            Using f As frmUSBRemoval = Wizard.Start()
                Wizard.GoToPage(f, 4)
                Assert.True(Wizard.WaitFor(Function() f.lblInstructions.Text.StartsWith("The latest driver is installed and ready to use.")))
                Assert.Equal(Color.DarkGreen, f.lblInstructions.ForeColor)
                Assert.True(f.lblInstructions.Font.Bold)
                Assert.True(f.pctrUSBInstall.Visible)
                Assert.False(f.panelContinueAnyway.Visible)
                ' A second poll finds the same driver and does not tell again.
                Wizard.WaitFor(Function() False, 5)
                ' The completion box appears exactly once, after the notice that was shown on the
                ' way to page 4.
                Assert.Equal("Windows Device Installation, Driver Installation Complete.", boxes.Captions())
            End Using
        End Using
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub CancelOnPages1To3AsksBeforeClosing(ByVal yes As Boolean)
        Using machine As New Machine(), boxes As New MessageBoxes()
            boxes.Answer("Cancel Installation", If(yes, DialogResult.Yes, DialogResult.No))
            Using f As frmUSBRemoval = Wizard.Start()
                Wizard.Click(f.lblCancel)
                Assert.Equal("Cancel Installation", boxes.Captions())
                ' Answering No keeps the form open, so the two-second wait times out and returns
                ' False.
                Assert.Equal(yes, Wizard.WaitFor(Function() f.IsDisposed, 2))
            End Using
        End Using
    End Sub

    ' The answers are given by name: the test runner drops cases whose data is a Windows Forms enum.
    <Theory>
    <InlineData(CurrentDriver, "Current USB driver version is active.", "", "OK", True)>
    <InlineData(OtherDevice, "No Rendalor USB driver is active.", "Incomplete Installation", "Yes", False)>
    <InlineData(OtherDevice, "No Rendalor USB driver is active.", "Incomplete Installation", "No", True)>
    <InlineData(OtherDevice, "No Rendalor USB driver is active.", "Incomplete Installation", "Cancel", False)>
    <InlineData(OldDriver, "USB driver is out of date.", "Installation Failure", "Yes", True)>
    <InlineData(Nothing, "Rendalor USB driver not found.", "Incomplete Installation", "No", True)>
    Public Sub CloseOnPage4FollowsTheDriverState(ByVal device As String, ByVal status As String, ByVal caption As String, ByVal answer As String, ByVal closes As Boolean)
        Using machine As New Machine(), boxes As New MessageBoxes()
            ' Without a device, the request fails.
            If device Is Nothing Then machine.RemoveCmd() Else machine.Attach(device)
            ' The first case uses an empty caption that matches no box; its stored answer is never
            ' used, because that case expects no box at all.
            boxes.Answer(caption, CType([Enum].Parse(GetType(DialogResult), answer), DialogResult))
            Using f As frmUSBRemoval = Wizard.Start()
                Wizard.GoToPage(f, 4)
                Assert.True(Wizard.WaitFor(Function() f.lblCurrent.Text = status))
                Dim before As Integer = boxes.Shown.Count
                Wizard.Click(f.lblCancel)
                ' Only the current driver closes without a box; every other state shows exactly
                ' one box during the click.
                Assert.Equal(If(caption = "", 0, 1), boxes.Shown.Count - before)
                If caption <> "" Then Assert.StartsWith(caption & ":", boxes.Shown.Last())
                Assert.Equal(closes, Wizard.WaitFor(Function() f.IsDisposed, 2))
                ' Yes to the incomplete installation opens the help window.
                Dim help As frmHelp = Wizard.OpenForm(Of frmHelp)()
                ' Only Yes to Incomplete Installation opens the help window; Yes to Installation
                ' Failure does not.
                Assert.Equal(answer = "Yes" AndAlso caption = "Incomplete Installation", help IsNot Nothing)
                ' Disposing the help window removes it from Application.OpenForms, where the next
                ' test looks forms up.
                If help IsNot Nothing Then help.Dispose()
            End Using
        End Using
    End Sub

End Class
