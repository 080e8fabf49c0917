''' <summary>
''' Checks the help window. Opened from the wizard's help link, it shows Help.txt and swaps its
''' picture on each install link. Its two buttons send the requests that the Machine's call log
''' records, and a missing Help.txt gives a fixed message instead of the text. Tests that run the
''' whole wizard also open a MessageBoxes, so that any box the wizard shows is answered and does not
''' block the click sequence.
''' </summary>
Public Class HelpTests

    <Fact>
    Public Sub HelpLinkShowsHelpTextAndSwapsPictures()
        Using machine As New Machine(), boxes As New MessageBoxes()
            Using f As frmUSBRemoval = Wizard.Start()
                Wizard.Click(f.lblHelp)
                Dim help As frmHelp = Wizard.OpenForm(Of frmHelp)()
                ' The text box must match the Help.txt file in the program folder exactly, so
                ' editing that file needs no change here.
                Assert.Equal(File.ReadAllText(Path.Combine(Application.StartupPath, "Help.txt")), help.txtHelpText.Text)
                Dim problem As Image = help.pctrDeviceManager.Image
                Assert.Equal(New Size(320, 400), problem.Size)
                Wizard.Click(help.lblGoodInstall)
                Dim correct As Image = help.pctrDeviceManager.Image
                ' NotSame only proves that a different Image object is now shown, not which
                ' picture it is; the 320 by 400 size check above is what pins down the first one.
                Assert.NotSame(problem, correct)
                Wizard.Click(help.lblBadInstall)
                Assert.NotSame(correct, help.pctrDeviceManager.Image)
                Wizard.Click(help.bttnClose)
                Assert.True(Wizard.WaitFor(Function() Wizard.OpenForm(Of frmHelp)() Is Nothing))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LaunchDeviceManagerAsksTheShellToOpenIt()
        Using machine As New Machine(), help As New frmHelp()
            help.Show()
            Wizard.Click(help.bttnDeviceManager)
            ' The shell call is logged with a trailing space after devmgmt.msc, so the expected
            ' line keeps that space.
            Assert.Equal(New String() {"shell32 ShellExecute OPEN devmgmt.msc "}, machine.Calls())
        End Using
    End Sub

    <Fact>
    Public Sub RescanCallsTheLibrarysRemoveDriver()
        Using machine As New Machine(), help As New frmHelp()
            help.Show()
            Wizard.Click(help.Button1)
            Assert.Equal(New String() {"LorvivelUsbLib RemoveDriver"}, machine.Calls())
        End Using
    End Sub

    <Fact>
    Public Sub WithoutHelpTxtSaysTheFileIsMissing()
        Dim helpFile As String = Path.Combine(Application.StartupPath, "Help.txt")
        File.Move(helpFile, helpFile & ".away")
        Try
            Using help As New frmHelp()
                help.Show()
                Assert.Equal("Help file is missing.", help.txtHelpText.Text)
            End Using
        Finally
            ' This runs even when an assertion fails, so that the later tests, which read
            ' Help.txt, find it back in place.
            File.Move(helpFile & ".away", helpFile)
        End Try
    End Sub

End Class
