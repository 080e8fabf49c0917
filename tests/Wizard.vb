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
''' Puts MST.exe into a new folder and names it in HKCR Applications\MST.exe\shell\open\command
''' (an empty folder name leaves MST nowhere); Dispose puts the old value back.
''' </summary>
Public Class MstInRegistry
    Implements IDisposable

    Private Const KeyPath As String = "Applications\MST.exe\shell\open\command"
    Private ReadOnly OldValue As Object
    Public ReadOnly Folder As String

    Public Sub New(Optional ByVal installed As Boolean = True)
        Folder = Path.Combine(Path.GetTempPath(), "mst-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(Folder)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(KeyPath)
            OldValue = key.GetValue("")
            If installed Then
                File.WriteAllText(Folder & "MST.exe", "")
                key.SetValue("", """" & Folder & "MST.exe"" ""%1""")
            Else
                key.SetValue("", "")
            End If
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(KeyPath)
            If OldValue Is Nothing Then key.DeleteValue("", False) Else key.SetValue("", OldValue)
        End Using
        Directory.Delete(Folder, True)
    End Sub

End Class
