Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Runtime.InteropServices

Public Class frmHelp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Declare Function LorvivelScanDriver Lib "LorvivelUsbLib.dll" Alias "__LorvivelUsb_RemoveDriver@0" () As Integer

    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer


    Private Sub frmHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strTheFile As String
        Dim intFileNum As Integer
        Dim strContents As String
        Dim pctrStream As Stream

        ' Help.txt must sit in the program's own folder.
        strTheFile = Application.StartupPath & "\" & "Help.txt"

        'Read the text file and put the contents in the Textbox
        If File.Exists(strTheFile) Then
            intFileNum = FreeFile()
            ' FileGet fills the string to its current length, so the Space(LOF) buffer takes in
            ' the whole file: a 1,500-byte file gives a 1,500-character buffer.
            FileOpen(intFileNum, strTheFile, OpenMode.Binary, OpenAccess.Read)
            strContents = Space(CInt(LOF(intFileNum)))
            FileGet(intFileNum, strContents)
            ' With no arguments this closes every file opened by FileOpen, not just this one.
            FileClose()
            Me.txtHelpText.Text = strContents
        Else
            Me.txtHelpText.Text = "Help file is missing."
        End If

        'Display detailed information pictures in the PictureBox
        pctrStream = Me.GetType().Assembly.GetManifestResourceStream("USBremove.BadInstall.bmp")
        ' GDI+ needs the stream open for as long as the Bitmap lives, so it is not closed here. A
        ' wrong resource name yields Nothing, and this line then throws.
        Dim pctrImage As Bitmap = New Bitmap(pctrStream)

        Me.pctrDeviceManager.Image = pctrImage

    End Sub

    Private Sub bttnDeviceManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnDeviceManager.Click
        'Launch the Windows Device Manager

        ' Show command 1 opens the window at its normal size and position.
        ShellExecute(Me.Handle.ToInt32, "OPEN", "devmgmt.msc", "", "", 1)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Do a new scan for the UsbDriver

        LorvivelScanDriver()

    End Sub

    Private Sub bttnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnClose.Click
        'Close the window
        Me.Close()

    End Sub

    Private Sub lblBadInstall_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblBadInstall.LinkClicked
        'Update the PictureBox with the correct image

        Dim pctrStream As Stream

        pctrStream = Me.GetType().Assembly.GetManifestResourceStream("USBremove.BadInstall.bmp")
        Dim pctrImage As Bitmap = New Bitmap(pctrStream)

        ' The picture it replaces is released here; nothing else holds it.
        Me.pctrDeviceManager.Image.Dispose()
        Me.pctrDeviceManager.Image = pctrImage

    End Sub

    Private Sub lblGoodInstall_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblGoodInstall.LinkClicked
        'Update the PictureBox with the correct image

        Dim pctrStream As Stream

        pctrStream = Me.GetType().Assembly.GetManifestResourceStream("USBremove.GoodInstall.bmp")
        Dim pctrImage As Bitmap = New Bitmap(pctrStream)

        ' The picture it replaces is released here; nothing else holds it.
        Me.pctrDeviceManager.Image.Dispose()
        Me.pctrDeviceManager.Image = pctrImage

    End Sub
End Class
