Partial Public Class frmHelp
    Inherits System.Windows.Forms.Form
    Friend WithEvents txtHelpText As System.Windows.Forms.TextBox
    Friend WithEvents pctrDeviceManager As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents bttnClose As System.Windows.Forms.Button
    Friend WithEvents bttnDeviceManager As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblGoodInstall As System.Windows.Forms.LinkLabel
    Friend WithEvents lblBadInstall As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmHelp))
        Me.txtHelpText = New System.Windows.Forms.TextBox
        Me.pctrDeviceManager = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblGoodInstall = New System.Windows.Forms.LinkLabel
        Me.lblBadInstall = New System.Windows.Forms.LinkLabel
        Me.Button1 = New System.Windows.Forms.Button
        Me.bttnDeviceManager = New System.Windows.Forms.Button
        Me.bttnClose = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtHelpText
        '
        Me.txtHelpText.BackColor = System.Drawing.Color.White
        Me.txtHelpText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHelpText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtHelpText.Location = New System.Drawing.Point(6, 6)
        Me.txtHelpText.Multiline = True
        Me.txtHelpText.Name = "txtHelpText"
        Me.txtHelpText.ReadOnly = True
        Me.txtHelpText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHelpText.Size = New System.Drawing.Size(292, 384)
        Me.txtHelpText.TabIndex = 0
        Me.txtHelpText.Text = ""
        '
        'pctrDeviceManager
        '
        Me.pctrDeviceManager.BackColor = System.Drawing.Color.White
        Me.pctrDeviceManager.Dock = System.Windows.Forms.DockStyle.Left
        Me.pctrDeviceManager.Location = New System.Drawing.Point(0, 0)
        Me.pctrDeviceManager.Name = "pctrDeviceManager"
        Me.pctrDeviceManager.Size = New System.Drawing.Size(320, 400)
        Me.pctrDeviceManager.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctrDeviceManager.TabIndex = 1
        Me.pctrDeviceManager.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblGoodInstall)
        Me.Panel1.Controls.Add(Me.lblBadInstall)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.bttnDeviceManager)
        Me.Panel1.Controls.Add(Me.bttnClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 400)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(626, 48)
        Me.Panel1.TabIndex = 2
        '
        'lblGoodInstall
        '
        Me.lblGoodInstall.AutoSize = True
        Me.lblGoodInstall.Location = New System.Drawing.Point(160, 16)
        Me.lblGoodInstall.Name = "lblGoodInstall"
        Me.lblGoodInstall.Size = New System.Drawing.Size(99, 16)
        Me.lblGoodInstall.TabIndex = 4
        Me.lblGoodInstall.TabStop = True
        Me.lblGoodInstall.Text = "Correct Installation"
        '
        'lblBadInstall
        '
        Me.lblBadInstall.AutoSize = True
        Me.lblBadInstall.Location = New System.Drawing.Point(40, 16)
        Me.lblBadInstall.Name = "lblBadInstall"
        Me.lblBadInstall.Size = New System.Drawing.Size(104, 16)
        Me.lblBadInstall.TabIndex = 3
        Me.lblBadInstall.TabStop = True
        Me.lblBadInstall.Text = "Installation Problem"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(474, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 32)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Rescan"
        '
        'bttnDeviceManager
        '
        Me.bttnDeviceManager.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttnDeviceManager.Location = New System.Drawing.Point(326, 8)
        Me.bttnDeviceManager.Name = "bttnDeviceManager"
        Me.bttnDeviceManager.Size = New System.Drawing.Size(144, 32)
        Me.bttnDeviceManager.TabIndex = 1
        Me.bttnDeviceManager.Text = "Launch Device Manager"
        '
        'bttnClose
        '
        Me.bttnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttnClose.Location = New System.Drawing.Point(546, 8)
        Me.bttnClose.Name = "bttnClose"
        Me.bttnClose.Size = New System.Drawing.Size(72, 32)
        Me.bttnClose.TabIndex = 0
        Me.bttnClose.Text = "Close"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.txtHelpText)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.DockPadding.Bottom = 6
        Me.Panel2.DockPadding.Left = 6
        Me.Panel2.DockPadding.Right = 4
        Me.Panel2.DockPadding.Top = 6
        Me.Panel2.Location = New System.Drawing.Point(320, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(306, 400)
        Me.Panel2.TabIndex = 3
        '
        'frmHelp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(626, 448)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pctrDeviceManager)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHelp"
        Me.Text = "Help With USB Installation"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
