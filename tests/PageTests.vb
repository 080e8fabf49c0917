''' <summary>
''' Walks the wizard forward and checks what each page's step leaves on the machine: old INF files
''' removed, driver files copied, install and rescan requests logged, and the expected text and
''' controls shown. Back and Ctrl+Next are shown to change the page without running a step, judged
''' by the call log and the INF folder. Each test builds a new Machine, so its folders and call log
''' start fresh.
''' </summary>
Public Class PageTests

    Private Shared Function FromProgramFolder(ByVal name As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(Application.StartupPath, name))
    End Function

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub Page2RemovesTheOldInfFilesAndCopiesTheDriverFiles(ByVal remoteAccessTool As Boolean)
        Using machine As New Machine(), boxes As New MessageBoxes()
            ' oem7.inf names the instrument in a Desc entry of its Strings section, so page 2 must
            ' delete it together with its oem7.pnf; oem8.inf names another device and must stay.
            File.WriteAllText(machine.InfFolder & "oem7.inf", "[Strings]" & vbCrLf & "Desc=""Rendalor Master Series Instrument""")
            File.WriteAllText(machine.InfFolder & "oem7.pnf", "")
            File.WriteAllText(machine.InfFolder & "oem8.inf", "[Strings]" & vbCrLf & "Desc=""Some Printer""")
            ' oem9.inf starts with the description but has no Desc line, and it must also survive,
            ' so a plain text search for the name would delete too much.
            File.WriteAllText(machine.InfFolder & "oem9.inf", "Rendalor Master Series Instrument named at the first character")
            ' The copy in the Remote Access Tool subfolder is replaced only when it already
            ' exists; the existence check below proves that it is not created otherwise.
            Dim remoteLibrary As String = machine.MstFolder & "Remote Access Tool/PepsiUsbLib.dll"
            If remoteAccessTool Then
                Directory.CreateDirectory(Path.GetDirectoryName(remoteLibrary))
                File.WriteAllText(remoteLibrary, "old")
            End If
            Using f As frmUSBRemoval = Wizard.Start()
                Wizard.GoToPage(f, 2)
                Assert.StartsWith("You are now ready to copy the new driver files.", f.lblInstructions.Text)
                ' Only the two unrelated INF files remain; sorting the names makes the comparison
                ' independent of GetFiles order.
                Assert.Equal(New String() {"oem8.inf", "oem9.inf"}, Directory.GetFiles(machine.InfFolder).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n))
                For Each name As String In New String() {"AnrMstr.sys", "nrendalor.sys", "PepsiUsbLib.dll"}
                    Assert.Equal(FromProgramFolder(name), File.ReadAllBytes(machine.MstFolder & name))
                Next
                Assert.Equal(remoteAccessTool, File.Exists(remoteLibrary))
                If remoteAccessTool Then Assert.Equal(FromProgramFolder("PepsiUsbLib.dll"), File.ReadAllBytes(remoteLibrary))
                ' Reaching page 2 logs exactly this one library call, which also shows that
                ' starting the wizard logs none.
                Assert.Equal(New String() {"PepsiUsbLib RemoveDriver2"}, machine.Calls())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Page3InstallsTheDriverFromTheProgramFolder()
        Using machine As New Machine(), boxes As New MessageBoxes()
            Using f As frmUSBRemoval = Wizard.Start()
                Wizard.GoToPage(f, 3)
                Assert.True(f.panelContinueAnyway.Visible)
                Assert.False(f.pctrUSBInstall.Visible)
                ' The install request passes AnrMstr.inf by its full path in the program folder,
                ' joined with a backslash, followed by that folder alone.
                Assert.Equal("PepsiUsbLib InstallDriver " & Application.StartupPath & "\AnrMstr.inf " & Application.StartupPath, machine.Calls().Last())
                Dim attach As Integer = f.lblInstructions.Find("Please make sure the Rendalor unit is attached via USB.")
                Assert.True(attach >= 0)
                ' The first six characters spell "Please"; selecting them reads the rich-text
                ' style of that word.
                f.lblInstructions.Select(attach, 6)
                Assert.Equal(FontStyle.Bold Or FontStyle.Underline, f.lblInstructions.SelectionFont.Style)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Page4ScansForTheInstrument()
        Using machine As New Machine(), boxes As New MessageBoxes()
            Using f As frmUSBRemoval = Wizard.Start()
                Wizard.GoToPage(f, 4)
                Assert.Equal("Windows Device Installation", boxes.Captions())
                Assert.Contains("Scanning for your instrument...", f.lblInstructions.Text)
                Assert.Equal("PepsiUsbLib RemoveDriver", machine.Calls().Last())
                Assert.True(f.lblBack.Visible)
                Assert.False(f.lblNext.Visible)
                Assert.True(f.lblCancel.Visible)
                Assert.Equal("Close", f.lblCancel.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BackGoesFrom4To3ThenStraightTo1WithoutRunningAStep()
        Using machine As New Machine(), boxes As New MessageBoxes()
            Using f As frmUSBRemoval = Wizard.Start()
                Wizard.GoToPage(f, 4)
                Dim calls As Integer = machine.Calls().Length
                Wizard.Click(f.lblBack)
                Assert.Equal("Page 3", f.lblPage.Text)
                Wizard.Click(f.lblBack)
                Assert.Equal("Page 1", f.lblPage.Text)
                Assert.Equal(calls, machine.Calls().Length)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CtrlNextShowsTheNextPageWithoutItsStep()
        Using machine As New Machine(), boxes As New MessageBoxes()
            File.WriteAllText(machine.InfFolder & "oem7.inf", "[Strings]" & vbCrLf & "Desc=""Rendalor Master Series Instrument""")
            Using f As frmUSBRemoval = Wizard.Start()
                ' xdotool holds Ctrl on the real X display, so this needs an X server; the release
                ' sits in Finally so that later tests never see Ctrl held down.
                Wizard.Keyboard("keydown Control_L")
                Try
                    Wizard.Click(f.lblNext)
                Finally
                    Wizard.Keyboard("keyup Control_L")
                End Try
                Assert.Equal("Page 2", f.lblPage.Text)
                ' The file that page 2's step would delete is still there and nothing is logged,
                ' so the step was skipped.
                Assert.True(File.Exists(machine.InfFolder & "oem7.inf"))
                Assert.Empty(machine.Calls())
            End Using
        End Using
    End Sub

End Class
