''' <summary>
''' Checks what starting the wizard does before any step runs. It finds the program folder through
''' the registry command, places the form and shows page 1, and warns about the Windows version set
''' in WINDOWS_VERSION. When no install is registered, Cancel closes the wizard. HelpRequested is
''' answered with a message box.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' The registry may name the executable in either letter case, and both must give the same
    ''' folder.
    ''' </summary>
    <Theory>
    <InlineData("MST.exe")>
    <InlineData("mst.exe")>
    Public Sub FindsMstThroughTheRegistryAndShowsPage1(ByVal registered As String)
        Using machine As New Machine(registered:=registered), boxes As New MessageBoxes()
            Using f As frmUSBRemoval = Wizard.Start()
                Assert.Equal("", boxes.Captions())
                Assert.Equal(machine.MstFolder, f.lblMSTPath.Text)
                Assert.Equal("Page 1", f.lblPage.Text)
                Assert.StartsWith("This program will guide you through the installation", f.lblInstructions.Text)
                ' The form sits 20 pixels from the top and is centred in the working area; the 0.5
                ' tolerance absorbs the half pixel left over when the width difference is odd.
                Assert.Equal(20, f.Top)
                Assert.Equal((Screen.PrimaryScreen.WorkingArea.Width - f.Width) / 2, f.Left, 0.5)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WithoutMstCancelClosesTheWizard()
        Using machine As New Machine(installed:=False), boxes As New MessageBoxes()
            boxes.Answer("Application folder not found", DialogResult.Cancel)
            Using f As frmUSBRemoval = Wizard.Start()
                ' The folder prompt comes first; answered Cancel, it is followed by a second
                ' notice asking for the install, and then the form hides.
                Assert.Equal("Application folder not found, MST not found", boxes.Captions())
                Assert.Contains("You must install Master Software Tools", boxes.Shown(1))
                Assert.True(Wizard.WaitFor(Function() Not f.Visible))
                Assert.Equal("Master Software Tools installation not found.", f.lblMSTPath.Text)
            End Using
        End Using
    End Sub

    <Theory>
    <InlineData("2 5 1 2600 2", "")>
    <InlineData("2 5 0 2195 3", "Service Pack Notice: Rendalor USB Driver Installation Warning!" & vbCrLf & vbCrLf & "Target OS: Windows 2K (Build 2195 - Service Pack: 3)")>
    <InlineData("2 6 0 6000 0", "Unsupported OS: Rendalor USB Driver Installation Warning:" & vbCrLf & vbCrLf & "Target OS:  (Build 6000)")>
    Public Sub WarnsOnOldServicePacksAndUnsupportedSystems(ByVal windowsVersion As String, ByVal warning As String)
        Using machine As New Machine(), boxes As New MessageBoxes()
            Using f As frmUSBRemoval = Wizard.Start(windowsVersion)
                Assert.Equal(If(warning = "", 0, 1), boxes.Shown.Count)
                If warning <> "" Then Assert.StartsWith(warning, boxes.Shown(0))
                Assert.Equal("Page 1", f.lblPage.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub HelpRequestedShowsItsMessage()
        Using machine As New Machine(), boxes As New MessageBoxes()
            Using f As frmUSBRemoval = Wizard.Start()
                ' What Windows sends the focused window on F1.
                Wizard.Raise(f, "OnHelpRequested", New HelpEventArgs(Control.MousePosition))
                Assert.Equal("USBremove: Help Requested", Assert.Single(boxes.Shown))
            End Using
        End Using
    End Sub

End Class
