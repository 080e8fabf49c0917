Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's forms as a user would: clicks their links and buttons, answers their
''' message boxes and waits for the screen to change.
''' </summary>
Module Wizard

    ''' <summary>Starts the wizard on the given Windows version (the setting WINDOWS_VERSION), XP SP2 by default.</summary>
    Public Function Start(Optional ByVal windowsVersion As String = "2 5 1 2600 2") As frmUSBRemoval
        Environment.SetEnvironmentVariable("WINDOWS_VERSION", windowsVersion)
        Dim f As New frmUSBRemoval
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Goes forward from page 1 to the page, running each page's step.</summary>
    Public Sub GoToPage(ByVal f As frmUSBRemoval, ByVal page As Integer)
        For i As Integer = 2 To page
            Click(f.lblNext)
        Next
        Assert.Equal("Page " & page, f.lblPage.Text)
    End Sub

    ''' <summary>Clicks a control; a link label also raises LinkClicked, as a click on its link does.</summary>
    Public Sub Click(ByVal c As Control)
        Raise(c, "OnClick", EventArgs.Empty)
        If TypeOf c Is LinkLabel Then Raise(c, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(DirectCast(c, LinkLabel).Links(0)))
        Application.DoEvents()
    End Sub

    Public Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(c, New Object() {e})
    End Sub

    ''' <summary>Pumps the message loop until the condition holds or the time is up.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    ''' <summary>Presses or releases a key on the X display, e.g. "keydown Control_L".</summary>
    Public Sub Keyboard(ByVal action As String)
        Using xdotool As Process = Process.Start(New ProcessStartInfo("xdotool", action) With {.UseShellExecute = False})
            xdotool.WaitForExit()
        End Using
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

End Module

''' <summary>
''' Answers each message box as it appears, with the answer given for its caption (OK where none
''' is), and keeps "caption: text" of every box in Shown.
''' </summary>
Public Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly Answers As New Dictionary(Of String, DialogResult)
    Private ReadOnly Answered As New HashSet(Of Form)
    Private WithEvents Timer As New Timer With {.Interval = 50, .Enabled = True}

    Public Sub Answer(ByVal caption As String, ByVal result As DialogResult)
        Answers(caption) = result
    End Sub

    Public Function Captions() As String
        Return String.Join(", ", Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"))))
    End Function

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible AndAlso Answered.Add(box) Then
                Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Shown.Add(box.Text & ": " & CStr(text.GetValue(box)))
                box.DialogResult = If(Answers.ContainsKey(box.Text), Answers(box.Text), DialogResult.OK)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Timer.Dispose()
    End Sub

End Class

''' <summary>
''' A machine for the wizard: MST.exe in a new folder that HKCR Applications\MST.exe\shell\open\command
''' names (with installed False, MST is nowhere), a new INF folder as the current folder, a new
''' USB_DEVICES file for the attached devices (none at first) and a new STANDIN_LOG file for the
''' stand-ins' calls. Dispose puts the registry value, the folder and the PATH back.
''' </summary>
Public Class Machine
    Implements IDisposable

    Private Const KeyPath As String = "Applications\MST.exe\shell\open\command"
    Private ReadOnly OldValue As Object
    Private ReadOnly OldFolder As String = Environment.CurrentDirectory
    Private ReadOnly OldPath As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "usbremove-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly MstFolder As String = Root & "/mst/"
    Public ReadOnly InfFolder As String = Root & "/inf/"
    Private ReadOnly DevicesFile As String = Root & "/devices.txt"
    Private ReadOnly LogFile As String = Root & "/standin.log"

    ''' <param name="registered">How the registry command names MST.exe.</param>
    Public Sub New(Optional ByVal installed As Boolean = True, Optional ByVal registered As String = "MST.exe")
        Directory.CreateDirectory(MstFolder)
        Directory.CreateDirectory(InfFolder)
        Environment.CurrentDirectory = InfFolder
        Environment.SetEnvironmentVariable("STANDIN_LOG", LogFile)
        Environment.SetEnvironmentVariable("USB_DEVICES", DevicesFile)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(KeyPath)
            OldValue = key.GetValue("")
            If installed Then
                File.WriteAllText(MstFolder & "MST.exe", "")
                key.SetValue("", """" & MstFolder & registered & """ ""%1""")
            Else
                key.SetValue("", "")
            End If
        End Using
    End Sub

    ''' <summary>Attaches the devices, a line "ID: description" each.</summary>
    Public Sub Attach(ByVal ParamArray devices() As String)
        File.WriteAllLines(DevicesFile, devices)
    End Sub

    ''' <summary>Takes cmd.exe off the PATH, so that the driver status requests fail.</summary>
    Public Sub RemoveCmd()
        Environment.SetEnvironmentVariable("PATH", String.Join(Path.PathSeparator, OldPath.Split(Path.PathSeparator).Where(Function(folder) Not File.Exists(Path.Combine(folder, "cmd.exe")))))
    End Sub

    ''' <summary>The calls that the stand-ins recorded, a line each.</summary>
    Public Function Calls() As String()
        Return If(File.Exists(LogFile), File.ReadAllLines(LogFile), New String() {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(KeyPath)
            If OldValue Is Nothing Then key.DeleteValue("", False) Else key.SetValue("", OldValue)
        End Using
        Environment.CurrentDirectory = OldFolder
        Environment.SetEnvironmentVariable("PATH", OldPath)
        Directory.Delete(Root, True)
    End Sub

End Class
