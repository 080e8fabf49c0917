' Guides the user through replacing the Rendalor USB instrument driver, one wizard page at a time.
' On load it finds the Windows Inf folder and the Master Software Tools folder, shows the first
' page and checks the Windows version. The Next and Back labels move WizPage, and ShowPage runs
' each page's work only when Forward is True: the second page deletes matching INF/PNF files,
' copies the driver files and calls the native removal export; the third calls the native install;
' the fourth calls a native export and shows device instructions. Each Timer1 tick runs
' FindaDriver, which uses DevCon through a temporary batch file to set DriverState, until
' CloseMeNow makes the tick dispose the form. Holding Ctrl while pressing Next clears Forward, so
' that page's work is skipped.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.ServiceProcess

Public Class frmUSBRemoval

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " GetKeyStates "
    ''' <summary>
    ''' GetKeyState sets the high bit of its Short result while the key is down, so a negative value
    ''' means pressed; lblNext_Click relies on this.
    ''' </summary>
    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short
    Const VK_CONTROL As Integer = &H11
#End Region

#Region " Shell "
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Int32, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Int32) As Int32
#End Region

#Region " PepsiUsbLib "
#Region " RemoveDriver2 - Remove the Pepsi(Rendalor) device driver via the RemoveServices function "
    Private Declare Function PepsiRemoveDriver Lib "PepsiUsbLib.dll" Alias "__PepsiUsb_RemoveDriver2@0" () As Integer
#End Region
#Region " RemoveDriver - Remove the Pepsi(Rendalor) device driver via the RemoveDevice function "
    ''' <summary>
    ''' Despite its name here, this binds the export aliased RemoveDriver (not RemoveDriver2);
    ''' ScanForDriver calls it when the fourth page is shown.
    ''' </summary>
    Private Declare Function PepsiScanDriver Lib "PepsiUsbLib.dll" Alias "__PepsiUsb_RemoveDriver@0" () As Integer
#End Region
#Region " InstallDriver - Install (or Update) the Pepsi(Rendalor) device driver "
    Private Declare Function PepsiInstallDriver Lib "PepsiUsbLib.dll" Alias "__PepsiUsb_InstallDriver@8" (ByVal sFullINFPath As String, ByVal sFullSysPath As String) As Integer
#End Region
#End Region

#Region "DevCon "
    Private Declare Function DevConInstallDriver Lib "PepsiUsbLib.dll" Alias "_DevConInstallFromINF@8" (ByVal sFullINFPath As String, ByVal HardwareID As String) As Integer
#End Region

#Region " Private declarations "
    Private DriverFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\drivers\"
    ''' <summary>
    ''' Folder the installer runs from, with no trailing separator, so every use adds "\" before a
    ''' file name; it holds the .sys, .dll and .inf files that get copied or installed.
    ''' </summary>
    Private SourceFolder As String = Application.StartupPath
    ''' <summary>
    ''' Set by GetAppFolders to the Inf folder beside the system folder, ending in "\", because
    ''' InstallFiles appends bare file names to it.
    ''' </summary>
    Private INFFolder As String
    ''' <summary>
    ''' File names are appended directly, so every path that GetAppFolders accepts ends in a
    ''' separator.
    ''' </summary>
    Private MSTFolder As String
    ''' <summary>
    ''' Set by lblCancel_Click; Timer1_Tick reads it and disposes the form on its next tick.
    ''' </summary>
    Private CloseMeNow As Boolean = False
    Private MustReboot As Boolean = False
    ''' <summary>
    ''' False after Back, or after Next pressed with Ctrl held; ShowPage then shows the page without
    ''' running its install or removal steps.
    ''' </summary>
    Private Forward As Boolean = True
    ''' <summary>
    ''' Zero-based page index: 0 to 3 show as "Page 1" to "Page 4".
    ''' </summary>
    Private WizPage As Integer = 0
    ''' <summary>
    ''' DriverState is -1 when the DevCon request failed, 0 when an out-of-date driver is active
    ''' (also the starting value), 1 when no instrument is found and 2 when the current driver is
    ''' active. lblCancel on page 4 branches on it, asking about -1 as about 1.
    ''' </summary>
    Private DriverState As Integer = 0
#End Region

#Region " USBremove - Main entry point for the installation. "

    Private Sub frmUSBRemoval_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 20
        ' The division yields a Double, which is rounded when stored in Left, centring the form on
        ' the primary screen's working area.
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        lblInstructions.Text = ""

        ' When no MST.exe folder is found the form is closed, but GetOSVersion below still runs on
        ' both paths.
        If GetAppFolders() Then
            ShowPage()
            ' Shown so the user can browse to this folder if Windows asks for the driver location
            ' on the fourth page.
            lblMSTPath.Text = MSTFolder
        Else
            MsgBox("You must install Master Software Tools before installing the USB Device Driver.", MsgBoxStyle.Critical, "MST not found")
            Me.Close()
        End If
        GetOSVersion()
    End Sub

#End Region

#Region " Functions "

#Region " LibUSB "

    ''' <summary>
    ''' Returns True when any service name starts with "libusbd", stopping at the first match; the
    ''' result is the same whether the user picks Ok or Cancel.
    ''' </summary>
    Private Function LibUSB() As Boolean
        Dim Conflict As Boolean = False
        Dim Services As ServiceController() = ServiceController.GetServices()

        Console.WriteLine("Services running on the local computer:")
        For Each scTemp As ServiceController In Services
            If (scTemp.ServiceName.StartsWith("libusbd")) Then
                Conflict = True
                Exit For
            End If
        Next

        If Conflict Then
            Dim sMessage As String
            sMessage = "You have a USB Device Driver Conflict." & vbCrLf & vbCrLf
            sMessage &= "The conflict is with the LibUSB-Win32 USB filter driver." & vbCrLf
            sMessage &= "This must be resolved before the installation can continue." & vbCrLf & vbCrLf
            sMessage &= "To resolve the conflict, uninstall the LibUSB-Win32 system service." & vbCrLf
            sMessage &= "(This can be reinstalled after successfully installing the Rendalor Driver.)" & vbCrLf & vbCrLf
            sMessage &= "You must reboot after uninstalling the LibUSB-Win32 service." & vbCrLf & vbCrLf
            sMessage &= "      Select Ok to launch the Add/Remove Programs window." & vbCrLf
            sMessage &= "      Select Cancel to exit the driver installation." & vbCrLf & vbCrLf
            Dim Res As MsgBoxResult
            Res = MsgBox(sMessage, MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Device Driver Conflict")
            If Res = MsgBoxResult.Ok Then
                ' Opens the Add/Remove Programs applet without waiting for it to close.
                Shell("rundll32.exe shell32.dll,Control_RunDLL appwiz.cpl", AppWinStyle.NormalFocus)
            End If
        End If
        Return (Conflict)
    End Function
#End Region

#Region " DevConScan "

    ''' <summary>
    ''' Writes a one-line batch file to the temp folder, runs it through RunBatchFile and shows the
    ''' whole DevCon log; any file or process error is swallowed and nothing is shown.
    ''' </summary>
    Private Sub DevConScan(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' One file number is reused for each open/close pair below, so each FileClose must come
        ' before the next FileOpen.
        Dim FF As Integer = FreeFile()
        Try
            Dim Folder As String = System.IO.Path.GetTempPath()
            If File.Exists(Folder & "2.bat") Then Kill(Folder & "2.bat")

            FileOpen(FF, Folder & "2.bat", OpenMode.Output, OpenAccess.Write)
            ' The batch runs with the temp folder as its working directory (see RunBatchFile), so
            ' Scan.log is written there; DevCon must be found by cmd from that folder or the PATH.
            Print(FF, "DevCon rescan @usb\* > Scan.log" & vbCrLf)
            FileClose(FF)
            If RunBatchFile(Folder & "2.bat") Then
                If (File.Exists(Folder & "Scan.log")) Then
                    Dim ScanData As String

                    ' Space(LOF) makes a string as long as the file, and FileGet fills it, reading
                    ' the whole log in one call.
                    FileOpen(FF, Folder & "Scan.log", OpenMode.Binary)
                    ScanData = Space(LOF(FF))
                    FileGet(FF, ScanData)
                    FileClose(FF)
                    ScanData &= vbCrLf & "If Windows found new hardware, driver installation will begin in a moment."
                    MsgBox(ScanData, MsgBoxStyle.Information, "USB Port Scan results")

                End If
            End If
        Catch ex As Exception
            ' problem with files
        Finally
        End Try
    End Sub

#End Region

#Region " Find and Remove all Rendalor drivers and files "

    ''' <summary>
    ''' First deletes every INF in INFFolder whose text contains the instrument name, with its PNF,
    ''' then copies the driver and library files into MSTFolder. Deletes and copies are outside any
    ''' Try, so their errors go up to ShowPage; ShowPage ignores the Boolean result.
    ''' </summary>
    Private Function InstallFiles() As Boolean
        BringToFront()

        Dim FF As Integer = FreeFile()
        Dim FileData As String
        Dim MatchFile As String
        Dim INFFiles As String = ""
        Dim FileList() As String
        ' Dir keeps one enumeration state for the whole process: the pattern call starts it and
        ' each bare Dir() continues it, so no other Dir call may run inside this loop.
        MatchFile = Dir(INFFolder & "*.inf", FileAttribute.Normal)

        ' Dir returns "" once no more files match, which ends the loop.
        Do While MatchFile.Length > 0
            Try
                ' Read the File
                FileOpen(FF, INFFolder & MatchFile, OpenMode.Binary, OpenAccess.Read)
                FileData = Space(LOF(FF))
                FileGet(FF, FileData)
                FileClose(FF)

                ' Matching names are queued, each ending in vbCr; a file that cannot be read is
                ' skipped by the empty Catch.
                If (FileData.IndexOf("Rendalor Master Series Instrument") > 0) Then
                    INFFiles &= MatchFile & vbCr
                End If
            Catch ex As Exception
            Finally
            End Try
            ' Appending "" turns a Nothing result into "", so the Length test above stays valid.
            MatchFile = Dir() & ""
            ' Keeps the form painting while many INF files are read.
            Application.DoEvents()
        Loop
        Dim FilesExist As Boolean = False
        ' The list always ends in vbCr, so Split gives a trailing empty element, which the loop
        ' skips: "a.inf\rb.inf\r" gives {"a.inf","b.inf",""} and i runs 0 to 1.
        If (INFFiles.IndexOf(vbCr) > 0) Then
            FileList = INFFiles.Split(CChar(vbCr))
            If (FileList.Length > 0) Then
                Dim i As Integer
                For i = 0 To FileList.Length - 2
                    'Remove Write Protect
                    System.IO.File.SetAttributes(INFFolder & FileList(i), FileAttributes.Normal)
                    Kill(INFFolder & FileList(i))
                    FilesExist = FilesExist Or System.IO.File.Exists(INFFolder & FileList(i))
                    ' Swaps the extension for the precompiled PNF twin: "oem12.inf" has its dot at
                    ' 5, Substring(0, 6) is "oem12." and the result is "oem12.pnf".
                    MatchFile = INFFolder & FileList(i).Substring(0, FileList(i).IndexOf(".") + 1) & "pnf"
                    If System.IO.File.Exists(MatchFile) Then
                        'Remove Write Protect
                        System.IO.File.SetAttributes(MatchFile, FileAttributes.Normal)
                        Kill(MatchFile)
                        FilesExist = FilesExist Or System.IO.File.Exists(MatchFile)
                    End If
                Next i
            End If
        End If

        ' Copy the MST files
        FileCopy(SourceFolder & "\AnrMstr.sys", MSTFolder & "AnrMstr.sys")
        FilesExist = FilesExist Or System.IO.File.Exists(MSTFolder & "AnrMstr.sys")

        FileCopy(SourceFolder & "\nrendalor.sys", MSTFolder & "nrendalor.sys")
        FilesExist = FilesExist Or System.IO.File.Exists(MSTFolder & "nrendalor.sys")

        ' Copy the Library file where it is used
        FileCopy(SourceFolder & "\PepsiUsbLib.dll", MSTFolder & "PepsiUsbLib.dll")
        FilesExist = FilesExist Or System.IO.File.Exists(MSTFolder & "PepsiUsbLib.dll")

        Dim LibraryFile As String
        ' Copy the Library file where it is used
        LibraryFile = MSTFolder & "Remote Access Tool\PepsiUsbLib.dll"
        ' The library is replaced there only when a copy already exists; no new file is created.
        If System.IO.File.Exists(LibraryFile) Then
            FileCopy(SourceFolder & "\PepsiUsbLib.dll", LibraryFile)
            FilesExist = FilesExist Or System.IO.File.Exists(LibraryFile)
        End If

    End Function

#End Region

#Region "  GetAppFolders - Locate the target folders "

    ' GetAppFolders function
    '   This function locates the Windows INF folder and the Master Software Tools folder.
    Private Function GetAppFolders() As Boolean
        ' Find the System Folder's location.  
        INFFolder = Environment.GetFolderPath(Environment.SpecialFolder.System)

        ' find the System Folder's Parent folder
        Dim i As Integer = InStrRev(INFFolder, "\")
        ' InStrRev is 1-based, so Substring(0, i) keeps the last backslash: "C:\Windows\System32"
        ' gives i = 11, "C:\Windows\" and then "C:\Windows\Inf\".
        If i > 0 Then
            INFFolder = INFFolder.Substring(0, i) & "Inf\"
        End If


        MSTFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' The default install folder is tried first; the registry and then the user are asked only
        ' if MST.exe is not there.
        MSTFolder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Rendalor\Rendalor Master Software Tools\"

        If Not System.IO.File.Exists(MSTFolder & "MST.exe") Then
            ' Lookup the program file's folder.
            Dim KeyPath As String = "Applications\MST.exe\shell\open\command"
            ' CreateSubKey makes the key if it is missing, so OpenSubKey below does not return
            ' Nothing and GetValue can fall back to its default.
            Dim MSTKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(KeyPath)
            MSTKey.Close()
            MSTKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(KeyPath)
            ' Reads the key's unnamed default value (the open command line), or "" when it has
            ' none.
            MSTFolder = MSTKey.GetValue("", "")
            If MSTFolder.Length > 0 Then
                ' A command like "C:\Tools\MST.exe" "%1" (quoted) becomes C:\Tools\MST.exe %1, and
                ' is then cut before "MST.exe", in any letter case, to "C:\Tools\". A command that
                ' names no MST.exe is kept whole, and the check below then asks the user.
                MSTFolder = MSTFolder.Replace("""", "")
                i = MSTFolder.IndexOf("MST.exe", StringComparison.OrdinalIgnoreCase)
                If i > -1 Then MSTFolder = MSTFolder.Substring(0, i).Trim()
            End If
            MSTKey.Close()
        End If
        ' Checked again after the registry lookup; only now is the user asked to find MST.exe.
        If Not System.IO.File.Exists(MSTFolder & "MST.exe") Then
            Dim sMessage As String
            sMessage = "The installer cannot locate the Master Software Tools program folder." & vbCrLf
            sMessage &= "If you continue, you will be prompted to find the application" & " folder." & vbCrLf & vbCrLf
            sMessage &= "If you do not have Master Software Tools installed, 'Cancel' and do that first."
            Dim Res As MsgBoxResult
            Res = MsgBox(sMessage, MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Application folder not found")
            If Res = MsgBoxResult.Ok Then
                Dim OFD As New OpenFileDialog
                OFD.CheckFileExists = True
                OFD.CheckPathExists = True
                OFD.FileName = "MST.exe"
                OFD.Filter = "Master Software Tools|MST.exe"
                OFD.FilterIndex = 1
                OFD.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Rendalor\Rendalor Master Software Tools"
                OFD.Multiselect = False
                OFD.Title = "Locate Master Software Tools Application Folder"
                If OFD.ShowDialog = DialogResult.OK Then
                    MSTFolder = OFD.FileName
                    ' Cutting after the last separator keeps it: "C:\Tools\MST.exe" becomes
                    ' "C:\Tools\" (the dialog names the file with the system's separator).
                    i = InStrRev(MSTFolder, Path.DirectorySeparatorChar)
                    If i > 0 Then
                        MSTFolder = MSTFolder.Substring(0, i)
                    End If
                End If
            End If
        End If

        ' True only when MST.exe exists in the final folder; Cancel in either prompt leaves it
        ' False, and Load then closes the form.
        Return (System.IO.File.Exists(MSTFolder & "MST.exe"))
    End Function
#End Region

#Region " RunBatchFile - returns true iif batch file completes execution within 60 seconds "

    ' RunBatchFile function
    '   This function executes a batch file
    Private Function RunBatchFile(ByVal BatFile As String) As Boolean
        Dim MyProcess As New System.Diagnostics.Process
        Dim ProcessFinished As Boolean = True

        ' To start a process, we will set the FileName and Arguments property
        'and then call the Start method:
        'Specify the program to run in the FileName property
        MyProcess.StartInfo.FileName = "cmd.exe"
        ' add the working folder, enables /C or /K and program in the Arguments property
        MyProcess.StartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(BatFile)
        ' Only the file name is passed; cmd finds it in WorkingDirectory, which also makes
        ' relative outputs such as Scan.log land next to the batch file.
        MyProcess.StartInfo.Arguments = "/C " & System.IO.Path.GetFileName(BatFile)
        Trace.WriteLine(MyProcess.StartInfo.Arguments)
        MyProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        MyProcess.StartInfo.CreateNoWindow = True
        MyProcess.Start()
        ' Blocks the calling thread, the UI thread for every caller here, for up to 60000 ms (60
        ' s).
        MyProcess.WaitForExit(60000)
        ' A process still running after the timeout is killed and reported as not finished, which
        ' callers treat as a failed request.
        If Not MyProcess.HasExited Then
            MyProcess.Kill()
            ProcessFinished = False
        End If
        MyProcess.Close()
        Return (ProcessFinished)
    End Function
#End Region

#Region " Pause function "

    ' Pause function
    '   This function pauses execution of the calling application.
    Private Sub Pause(ByVal TimeoutSeconds As Single)
        Application.DoEvents()
        ' Seconds are turned into milliseconds, so 0.5 sleeps 500 ms; the form does not repaint
        ' during the sleep.
        Thread.Sleep(CType(1000 * TimeoutSeconds, Integer))
        Application.DoEvents()
    End Sub

#End Region

#End Region

#Region " UI Procedures "

    Private Sub lblBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBack.Click
        WizPage -= 1
        ' Going back from the third page lands on the first, never the second, so the removal page
        ' is only reached going forward.
        If WizPage = 1 Then
            WizPage -= 1
        End If
        Forward = False
        ' Undoes the green bold style FindaDriver puts on the instructions once the current driver
        ' is found.
        lblInstructions.ForeColor = Color.Black
        lblInstructions.Font = Panel1.Font
        ShowPage()
    End Sub

    Private Sub lblNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNext.Click
        WizPage += 1
        ' Forward is True unless Ctrl is held (negative key state), so Ctrl+Next moves on without
        ' running the new page's work.
        Forward = (GetKeyState(VK_CONTROL) >= 0)
        ShowPage()
    End Sub

    Private Sub lblCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCancel.Click
        ' WizPage 3 is the fourth page, where this label reads "Close" and the answer depends on
        ' DriverState.
        If WizPage = 3 Then
            If DriverState = 2 Then
                CloseMeNow = True
                ' The form is not closed here: the shorter interval makes the next Timer1 tick,
                ' within half a second, see CloseMeNow and dispose it.
                Timer1.Interval = 500
            ElseIf Math.Abs(DriverState) = 1 Then
                Dim s As String = "The new Rendalor USB driver installation is not complete." & vbCrLf & vbCrLf
                s &= "This may have several causes." & vbCrLf
                s &= "    1.  You have not attached a supported instrument." & vbCrLf
                s &= "     -> You can attach now and continue, or exit and attach an instrument at a later time." & vbCrLf
                s &= "    2.  Windows Plug & Play has not completed the Windows driver initialization." & vbCrLf
                s &= "     -> You should continue waiting until Windows has completed initializing the driver." & vbCrLf
                s &= "    3.  An Unknown Driver is blocking the installation." & vbCrLf
                s &= "     -> Run the Installation Troubleshooter to verify this and fix the problem." & vbCrLf & vbCrLf
                s &= "    Press 'Yes' to run the Installation Troubleshooter." & vbCrLf
                s &= "    Press 'No' to exit as is and complete the installation later." & vbCrLf
                s &= "    Press 'Cancel' to continue waiting for Windows initialization to complete."
                Dim Answer As MsgBoxResult = MsgBox(s, MsgBoxStyle.Information + MsgBoxStyle.YesNoCancel, "Incomplete Installation")
                If Answer = MsgBoxResult.Yes Then
                    CloseMeNow = False
                    ' Yes opens the help form modelessly and keeps the wizard open.
                    Dim f As New frmHelp
                    f.Show()
                ElseIf Answer = MsgBoxResult.Cancel Then
                    CloseMeNow = False
                Else
                    CloseMeNow = True
                    Timer1.Interval = 500
                End If
            ElseIf DriverState = 0 Then
                Dim s As String = "The new Rendalor USB driver installation is not complete." & vbCrLf & vbCrLf
                s &= "The installation appears to have failed because Windows was" & vbCrLf
                s &= " unable to remove the older USB drivers." & vbCrLf & vbCrLf
                s &= "To resolve this problem press 'Back' to page 1 and try again." & vbCrLf & vbCrLf
                s &= "Do you want to Exit the installation anyway?"
                If MsgBoxResult.Yes = MsgBox(s, MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Installation Failure") Then
                    CloseMeNow = True
                    Timer1.Interval = 500
                End If
            End If
        Else
            If MsgBoxResult.Yes = MsgBox("Installation is not complete.  Are you sure you want to exit.?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel Installation") Then
                CloseMeNow = True
                Timer1.Interval = 500
            End If
        End If
    End Sub

    Private Sub ShowPage()
        Dim sInstruction As String

        ' Every button is hidden first and each case shows only its own; the fourth page never
        ' shows Next, so WizPage cannot pass 3 through Next.
        lblBack.Visible = False
        lblNext.Visible = False
        lblCancel.Visible = False
        lblCancel.Text = "Cancel"
        Select Case WizPage
            Case 0  ' Page 1
                lblNext.Visible = True
                lblCancel.Visible = True
                ' Cleared because AddInstruction only appends at the end of the text.
                lblInstructions.Text = ""
                sInstruction = "This program will guide you through the installation of Rendalor's USB driver." & vbCrLf
                AddInstruction(sInstruction, New String() {""})
                sInstruction = "Do NOT connect your unit until instructed (page 3." & vbCrLf
                AddInstruction(sInstruction, New String() {"BOLD"})
                sInstruction = "You can continue without a unit. Windows will complete the installation at a later time when a unit is plugged in." & vbCrLf & vbCrLf
                sInstruction &= "When properly connected the installed driver will be indicated below the picture to the left." & vbCrLf & vbCrLf
                sInstruction &= "When ready, press 'Next'."
                AddInstruction(sInstruction, New String() {""})
                lblPage.Text = "Page 1"

            Case 1
                lblPage.Text = "Page ..."
                If Forward Then
                    sInstruction = "Finding and removing driver files for previous versions ..." & vbCrLf & vbCrLf
                    sInstruction &= "This may take several seconds." & vbCrLf & "Please be patient ..."
                    lblInstructions.Text = sInstruction
                    ' All of this runs on the UI thread: files are removed and copied first, then
                    ' the native removal is called, and only then are the buttons shown again.
                    InstallFiles()
                    Application.DoEvents()
                    RemoveTheDriver()
                End If
                lblBack.Visible = True
                lblNext.Visible = True
                lblCancel.Visible = True
                sInstruction = "You are now ready to copy the new driver files." & vbCrLf & vbCrLf
                sInstruction &= "Press 'Next' to continue."
                lblInstructions.Text = sInstruction
                lblPage.Text = "Page 2"

            Case 2
                lblPage.Text = "Page ..."
                ' The picture stays hidden and the "continue anyway" panel stays shown until
                ' FindaDriver sees the current driver on the fourth page.
                pctrUSBInstall.Visible = False
                panelContinueAnyway.Visible = True
                If Forward Then
                    sInstruction = "Driver installation in progress ..." & vbCrLf & vbCrLf
                    lblInstructions.Text = sInstruction
                    InstallTheDriver()
                End If
                lblBack.Visible = True
                lblNext.Visible = True
                lblCancel.Visible = True
                lblInstructions.Text = ""
                sInstruction = "Driver files have been copied to you PC." & vbCrLf & vbCrLf
                sInstruction &= "Windows is ready to complete the installation process." & vbCrLf
                ' Layout is held while several styled pieces are appended, then resumed after the
                ' last one.
                lblInstructions.SuspendLayout()
                AddInstruction(sInstruction, New String() {""})

                sInstruction = "Please make sure the Rendalor unit is attached via USB." & vbCrLf
                AddInstruction(sInstruction, New String() {"Bold", "Underline"})

                sInstruction = "NOTE: If an Rendalor instrument is not currently "
                sInstruction &= "available, press 'Next' now.  Windows will complete the "
                sInstruction &= "installation when you connect an instrument later." & vbCrLf
                AddInstruction(sInstruction, New String() {""})

                AddInstruction("Press 'Next' to continue.", New String() {""})
                lblInstructions.ResumeLayout()
                lblPage.Text = "Page 3"

            Case 3
                lblPage.Text = "Page ..."
                sInstruction = "To complete the installation Windows Plug and Play will search for your device ..." & vbCrLf & vbCrLf
                sInstruction &= "NOTE:  Two devices will be installed." & vbCrLf
                sInstruction &= vbTab & "1.  Rendalor USB Interface." & vbCrLf
                sInstruction &= vbTab & "2.  Rendalor Master Series Instrument, ver C." & vbCrLf & vbCrLf
                sInstruction &= "This may take several minutes.  Please be patient." & vbCrLf & vbCrLf
                sInstruction &= "An Rendalor instrument must be connected for this step." & vbCrLf
                sInstruction &= "If you don't have an instrument available, close now and Windows" & vbCrLf
                sInstruction &= "will complete the installation when you connect an instrument."
                ' This page has no Forward test, so the modal notice and the native call run every
                ' time the page is shown.
                MsgBox(sInstruction, MsgBoxStyle.Information, "Windows Device Installation")
                sInstruction = "Scanning for your instrument..." & vbCrLf
                AddInstruction(sInstruction, New String() {""})
                sInstruction = "Two devices will be installed."
                AddInstruction(sInstruction, New String() {"Underline"})
                sInstruction = "  1.  Rendalor USB Interface." & vbCrLf
                sInstruction &= "  2.  Rendalor Master Series Instrument" & vbCrLf
                AddInstruction(sInstruction, New String() {"Bold"})
                sInstruction = "If you don't see the 'Found New Hardware Wizard' after several minutes try repeating the last two steps." & vbCrLf & vbCrLf
                sInstruction &= "If prompted for driver file location, 'Browse' to the folder shown below." & vbCrLf & vbCrLf
                sInstruction &= "If an instrument is not available close now and Windows "
                sInstruction &= "will complete the installation later."
                ' The last piece is added without a trailing line break.
                AddInstruction(sInstruction, New String() {""}, False)
                lblPage.Text = "Page 4"
                ScanForDriver()
                lblBack.Visible = True
                lblCancel.Text = "Close"
                lblCancel.Visible = True
        End Select
    End Sub

    Private Sub RemoveTheDriver()
        PepsiRemoveDriver()
    End Sub

    Private Sub InstallTheDriver()
        ' SourceFolder has no trailing separator, so "\" is added here; the folder itself is
        ' passed as the second argument.
        Dim sFullInfPath As String = SourceFolder & "\AnrMstr.inf"
        PepsiInstallDriver(sFullInfPath, SourceFolder)
    End Sub

    Private Sub ScanForDriver()
        PepsiScanDriver()
    End Sub

    Private Function FindaDriver() As String
        ' A Static local lives as long as this form instance, so the completion box appears at
        ' most once however often the timer polls.
        Static MustNotify As Boolean = True
        ' The status line is only changed to "Looking..." while no instrument was found or the
        ' last request failed.
        If (Math.Abs(DriverState) = 1) Then lblCurrent.Text = "Looking for Rendalor USB drivers..."

        Dim s As String = ""
        Dim FF As Integer = FreeFile()

        Try
            Dim Folder As String = System.IO.Path.GetTempPath()
            If File.Exists(Folder & "2.bat") Then Kill(Folder & "2.bat")

            FileOpen(FF, Folder & "2.bat", OpenMode.Output, OpenAccess.Write)
            ' Lists devices whose hardware ID begins with that USB vendor prefix, written to
            ' Scan.log in the temp folder.
            Print(FF, "DevCon find @usb\VID_0B5B* > Scan.log" & vbCrLf)
            FileClose(FF)
            If RunBatchFile(Folder & "2.bat") Then
                If (File.Exists(Folder & "Scan.log")) Then
                    FileOpen(FF, Folder & "Scan.log", OpenMode.Binary)
                    s = Space(LOF(FF))
                    FileGet(FF, s)
                    FileClose(FF)
                    ' Lines are split on vbCr, so each keeps its leading vbLf, and the piece after
                    ' the final CR is dropped.
                    Dim Lines As String() = s.Split(CChar(vbCr))
                    s = ""
                    For i As Integer = 0 To Lines.Length - 2
                        ' Keeps the text after the first colon of each line, so "ID : Name" adds "
                        ' Name"; lines without a colon are ignored.
                        If Lines(i).IndexOf(":") > 0 Then
                            s &= Lines(i).Substring(Lines(i).IndexOf(":") + 1) & vbCrLf
                        End If
                    Next
                End If
            Else
                ' A batch that timed out counts as a failed request and sets DriverState to -1.
                s = "Request failed."
                lblCurrent.Text = "Rendalor USB driver not found."
                DriverState = -1
            End If
        Catch ex As Exception
            s = "Request failed."
            lblCurrent.Text = "Rendalor USB driver not found."
            DriverState = -1
        Finally
        End Try

        ' The versioned name is tested first because the plain name below is a prefix of it and
        ' would also match.
        If s.IndexOf("Rendalor Master Series Instrument, ver C") > -1 Then
            DriverState = 2
            lblCurrent.Text = "Current USB driver version is active."
            ' Only on the fourth page does the result replace the instructions and switch the
            ' picture and panel.
            If (WizPage = 3) Then
                If (MustReboot) Then
                    s = "The current driver is installed." & vbCrLf & vbCrLf
                    s &= "You will need to reboot you PC for the changes to take effect." & vbCrLf & vbCrLf
                    s &= "After the PC restarts the new drivers will be ready to use."
                Else
                    s = "The latest driver is installed and ready to use." & vbCrLf & vbCrLf
                    s &= "You may need to restart your PC for changes to become effective." & vbCrLf & vbCrLf
                    s &= "You can close this program and use Master Software Tools to communicate with your Rendalor instrument."
                    If MustNotify Then
                        MustNotify = False
                        MsgBox(s, MsgBoxStyle.Exclamation, "Driver Installation Complete.")
                    End If
                End If
                pctrUSBInstall.Visible = True
                panelContinueAnyway.Visible = False
                lblInstructions.Text = s
                lblInstructions.ForeColor = Color.DarkGreen
                lblInstructions.Font = New Font("Arial", 12, FontStyle.Bold)
            End If
            ' The detail text is replaced by a short summary; Timer1_Tick ignores the returned
            ' string.
            s = "Latest driver is installed and active."
        ElseIf s.IndexOf("Rendalor Master Series Instrument") > -1 Then
            s = "An out of date driver is installed and active!" & vbCrLf & vbCrLf & s
            lblCurrent.Text = "USB driver is out of date."
            DriverState = 0
        ElseIf s <> "Request failed." Then
            s = "Rendalor instrument not found." & vbCrLf & vbCrLf & s
            lblCurrent.Text = "No Rendalor USB driver is active."
            DriverState = 1
        End If
        Return (s)
    End Function

    ''' <summary>
    ''' Each tick either closes the form or polls DevCon; a poll can hold the UI thread for up to 60
    ''' s through RunBatchFile.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If CloseMeNow Then
            Timer1.Enabled = False
            ' Disposing the form also closes it, and the timer is disabled first so it does not
            ' tick again.
            Dispose()
        Else
            FindaDriver()
        End If
    End Sub
#End Region

    Private Sub lblHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHelp.LinkClicked
        Dim F As New frmHelp
        F.Show()
    End Sub

    ''' <summary>
    ''' Appends text at the end of lblInstructions in Arial 9, styled by option words that are
    ''' trimmed and matched in any case; unknown words and "" leave it regular and left-aligned.
    ''' </summary>
    Public Sub AddInstruction(ByVal sText As String, ByVal Options() As String, Optional ByVal AddNewLine As Boolean = True)
        Dim i As Short
        Dim FS As FontStyle = FontStyle.Regular

        lblInstructions.SelectionAlignment = HorizontalAlignment.Left
        For i = 0 To UBound(Options)
            Select Case Options(i).ToUpper.Trim
                Case "BOLD"
                    ' FontStyle values are bit flags (Bold 1, Italic 2, Underline 4), so
                    ' {"Bold","Underline"} gives 1 + 4 = 5, bold and underlined.
                    FS += FontStyle.Bold
                Case "UNDERLINE"
                    FS += FontStyle.Underline
                Case "ITALIC"
                    FS += FontStyle.Italic
                Case "GREEN"
                    lblInstructions.SelectionColor = Color.Green
                Case "RED"
                    lblInstructions.SelectionColor = Color.Red
                Case "BLUE"
                    lblInstructions.SelectionColor = Color.Blue
                Case "BLACK"
                    lblInstructions.SelectionColor = Color.Black
                Case "CENTER"
                    lblInstructions.SelectionAlignment = HorizontalAlignment.Center
                Case "RIGHT"
                    lblInstructions.SelectionAlignment = HorizontalAlignment.Right
                Case "LEFT"
                    lblInstructions.SelectionAlignment = HorizontalAlignment.Left
            End Select
        Next i
        Dim newFont As New Font("Arial", 9, FS)
        ' Putting the caret at the end makes SelectedText insert there, and the SelectionFont set
        ' first applies to the inserted text.
        lblInstructions.SelectionStart = lblInstructions.TextLength
        lblInstructions.SelectionFont = newFont
        If AddNewLine Then
            lblInstructions.SelectedText = sText & vbCrLf
        Else
            lblInstructions.SelectedText = sText
        End If
        ' Alignment goes back to left and the caret to the start, so the next call begins from
        ' defaults and the box shows its top.
        lblInstructions.SelectionAlignment = HorizontalAlignment.Left
        lblInstructions.SelectionStart = 0
    End Sub

#Region " API constants "
#Region " OS CONSTANTS "
    Public Enum MyOS
        Windows_32 = 0
        Windows_95 = 1
        Windows_98 = 2
        Windows_ME = 3
        Windows_NT = 4
        Windows_2K = 5
        Windows_XP = 6
    End Enum
    ''' <summary>
    ''' These match the platform IDs GetVersionEx reports: 0 Win32s, 1 Windows 95/98/ME, 2 the NT
    ''' family.
    ''' </summary>
    Public Enum MyPlatform
        Windows_32 = 0
        Windows_95_98_ME = 1
        Windows_NT_2K_XP = 2
    End Enum
#End Region
    ''' <summary>
    ''' Same numbers as the Windows service start types, from boot (0) to disabled (4).
    ''' </summary>
    Public Enum ServiceStart
        Boot = 0
        System = 1
        Automatic = 2
        Manual = 3
        Disabled = 4
    End Enum
#End Region


    Private Function GetOSVersion() As String
        Dim ovi As OSVersionInfo = New OSVersionInfo
        Dim sMessage As String
        Dim NeedsSP As Boolean = False
        Dim Supported As Boolean = False

        sMessage = "Target OS: "

        ' GetVersionEx needs the structure size set before the call, or it fails to fill the
        ' fields.
        ovi.OSVersionInfoSize = Marshal.SizeOf(ovi)
        API.GetVersionEx(ovi)

        ' Versions are told apart by platform, then major and minor number; anything not matched,
        ' such as NT major 6, gets no name and counts as unsupported.
        If ovi.platformId = MyPlatform.Windows_32 Then
            sMessage = sMessage & "Windows 32"
            'Ensure operating system is Win32s.
        ElseIf (ovi.platformId = MyPlatform.Windows_95_98_ME And ovi.minorVersion = 0) Then
            sMessage = sMessage & "Windows 95"
            'If ovi.minorVersion is 10 then operating system is Win98.
        ElseIf ((ovi.platformId = MyPlatform.Windows_95_98_ME) And (ovi.minorVersion = 10)) Then
            sMessage = sMessage & "Windows 98"
            'If ovi.minorVersion is 90 then operating system is WinME.
        ElseIf ((ovi.platformId = MyPlatform.Windows_95_98_ME) And (ovi.minorVersion = 90)) Then
            sMessage = sMessage & "Windows ME"
        ElseIf ovi.platformId = MyPlatform.Windows_NT_2K_XP And ovi.majorVersion < 5 Then
            sMessage = sMessage & "Windows NT"
            'Ensure operating system is Windows NT.
            'NT Serv Pack 3 is NT version 4.0 w/Serv Pack 2.
            'To determine whether or not Serv pack 3 has be installed, 
            'compare the maximum length of the ovi.csDVersion string to 
            '128 or compare ovi.ServicePackMinor to 2.
            'ovi.ServicePackMajor indicates the build number.
            'ovi.ServicePackMajor returns a value of 4 and 
            'ovi.ServicePackMinor returns a value of 2 after SP3 is installed.
        ElseIf ovi.platformId = MyPlatform.Windows_NT_2K_XP And ovi.majorVersion = 5 And ovi.minorVersion = 0 Then
            sMessage = sMessage & "Windows 2K"
            ' Windows 2000 before Service Pack 4, or XP before Service Pack 2, gets the service
            ' pack notice below.
            NeedsSP = ovi.ServicePackMajor < 4
            Supported = True
        ElseIf ovi.platformId = MyPlatform.Windows_NT_2K_XP And ovi.majorVersion = 5 And ovi.minorVersion = 1 Then
            sMessage = sMessage & "Windows XP"
            NeedsSP = ovi.ServicePackMajor < 2
            Supported = True
        End If
        ' For example, XP with Service Pack 1 gives "Target OS: Windows XP (Build n - Service
        ' Pack: 1)", and NeedsSP is True.
        sMessage &= " (Build " & ovi.buildNumber.ToString()
        If ovi.ServicePackMajor > 0 Then
            sMessage &= " - Service Pack: " & ovi.ServicePackMajor.ToString()
        End If
        sMessage &= ")" & vbCrLf & vbCrLf
        ' Unsupported versions get a warning; supported ones warn only when a service pack is
        ' missing. Installation goes on in both cases, and Load ignores the returned text.
        If (Not Supported) Then
            sMessage = "Rendalor USB Driver Installation Warning:" & vbCrLf & vbCrLf & sMessage
            sMessage &= "Master Software Tools is only supported under Windows 2000/XP"
            Application.DoEvents()
            MsgBox(sMessage, MsgBoxStyle.Critical, "Unsupported OS")
        ElseIf NeedsSP Then
            sMessage = "Rendalor USB Driver Installation Warning!" & vbCrLf & vbCrLf & sMessage
            sMessage &= "It is highly recommended that you update to the latest Windows Service Pack." & vbCrLf
            sMessage &= "There are known issues with some configurations without the latest service pack." & vbCrLf & vbCrLf
            sMessage &= "You may continue with the installation, but USB support will be disabled" & vbCrLf
            sMessage &= "until the latest Windows Service Pack is installed." & vbCrLf
            Application.DoEvents()
            MsgBox(sMessage, MsgBoxStyle.Critical, "Service Pack Notice")
        End If
        Return (sMessage)
    End Function

    Private Sub frmUSBRemoval_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ' Shows only a fixed message when help is requested (for example with F1).
        MsgBox("Help Requested")
    End Sub
End Class
