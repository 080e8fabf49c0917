Partial Class frmUSBRemoval
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNext As System.Windows.Forms.LinkLabel
    Friend WithEvents lblBack As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCancel As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCurrent As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pctrUSBInstall As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents panelContinueAnyway As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblMSTPath As System.Windows.Forms.Label
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents lblHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents lblInstructions As System.Windows.Forms.RichTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmUSBRemoval))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblInstructions = New System.Windows.Forms.RichTextBox
        Me.lblNext = New System.Windows.Forms.LinkLabel
        Me.lblBack = New System.Windows.Forms.LinkLabel
        Me.lblCancel = New System.Windows.Forms.LinkLabel
        Me.pctrUSBInstall = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.lblCurrent = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblMSTPath = New System.Windows.Forms.Label
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.panelContinueAnyway = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblPage = New System.Windows.Forms.Label
        Me.lblHelp = New System.Windows.Forms.LinkLabel
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.panelContinueAnyway.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.lblInstructions)
        Me.Panel1.DockPadding.All = 8
        Me.Panel1.Location = New System.Drawing.Point(262, 68)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(252, 258)
        Me.Panel1.TabIndex = 17
        '
        'lblInstructions
        '
        Me.lblInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblInstructions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInstructions.Location = New System.Drawing.Point(8, 8)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.ReadOnly = True
        Me.lblInstructions.Size = New System.Drawing.Size(236, 242)
        Me.lblInstructions.TabIndex = 33
        Me.lblInstructions.Text = "Instuctions"
        '
        'lblNext
        '
        Me.lblNext.AutoSize = True
        Me.lblNext.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNext.Location = New System.Drawing.Point(400, 329)
        Me.lblNext.Name = "lblNext"
        Me.lblNext.Size = New System.Drawing.Size(38, 22)
        Me.lblNext.TabIndex = 21
        Me.lblNext.TabStop = True
        Me.lblNext.Text = "Next"
        '
        'lblBack
        '
        Me.lblBack.AutoSize = True
        Me.lblBack.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBack.Location = New System.Drawing.Point(350, 329)
        Me.lblBack.Name = "lblBack"
        Me.lblBack.Size = New System.Drawing.Size(40, 22)
        Me.lblBack.TabIndex = 22
        Me.lblBack.TabStop = True
        Me.lblBack.Text = "Back"
        '
        'lblCancel
        '
        Me.lblCancel.AutoSize = True
        Me.lblCancel.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancel.Location = New System.Drawing.Point(446, 329)
        Me.lblCancel.Name = "lblCancel"
        Me.lblCancel.Size = New System.Drawing.Size(52, 22)
        Me.lblCancel.TabIndex = 23
        Me.lblCancel.TabStop = True
        Me.lblCancel.Text = "Cancel"
        '
        'pctrUSBInstall
        '
        Me.pctrUSBInstall.Image = CType(resources.GetObject("pctrUSBInstall.Image"), System.Drawing.Image)
        Me.pctrUSBInstall.Location = New System.Drawing.Point(28, 10)
        Me.pctrUSBInstall.Name = "pctrUSBInstall"
        Me.pctrUSBInstall.Size = New System.Drawing.Size(210, 317)
        Me.pctrUSBInstall.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pctrUSBInstall.TabIndex = 24
        Me.pctrUSBInstall.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(258, 6)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(236, 61)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 25
        Me.PictureBox2.TabStop = False
        '
        'lblCurrent
        '
        Me.lblCurrent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurrent.AutoSize = True
        Me.lblCurrent.Location = New System.Drawing.Point(16, 326)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(64, 16)
        Me.lblCurrent.TabIndex = 26
        Me.lblCurrent.Text = "Scanning ..."
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 4000
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblMSTPath)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(2, 350)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(512, 34)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "MST Application Folder\Driver file location"
        '
        'lblMSTPath
        '
        Me.lblMSTPath.AutoSize = True
        Me.lblMSTPath.Location = New System.Drawing.Point(8, 16)
        Me.lblMSTPath.Name = "lblMSTPath"
        Me.lblMSTPath.Size = New System.Drawing.Size(227, 16)
        Me.lblMSTPath.TabIndex = 0
        Me.lblMSTPath.Text = "Master Software Tools installation not found."
        '
        'PictureBox3
        '
        Me.PictureBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(0, 68)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(254, 200)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 29
        Me.PictureBox3.TabStop = False
        '
        'panelContinueAnyway
        '
        Me.panelContinueAnyway.Controls.Add(Me.PictureBox3)
        Me.panelContinueAnyway.Controls.Add(Me.Label2)
        Me.panelContinueAnyway.Location = New System.Drawing.Point(4, 34)
        Me.panelContinueAnyway.Name = "panelContinueAnyway"
        Me.panelContinueAnyway.Size = New System.Drawing.Size(254, 268)
        Me.panelContinueAnyway.TabIndex = 30
        Me.panelContinueAnyway.Visible = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(226, 64)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "If you see a Windows message like this, press the 'Continue Anyway' button."
        '
        'lblPage
        '
        Me.lblPage.AutoSize = True
        Me.lblPage.Location = New System.Drawing.Point(456, 10)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(40, 16)
        Me.lblPage.TabIndex = 31
        Me.lblPage.Text = "Page 1"
        Me.lblPage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHelp
        '
        Me.lblHelp.AutoSize = True
        Me.lblHelp.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelp.Location = New System.Drawing.Point(298, 329)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(38, 22)
        Me.lblHelp.TabIndex = 32
        Me.lblHelp.TabStop = True
        Me.lblHelp.Text = "Help"
        '
        'frmUSBRemoval
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(516, 386)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.lblPage)
        Me.Controls.Add(Me.lblCurrent)
        Me.Controls.Add(Me.lblCancel)
        Me.Controls.Add(Me.lblBack)
        Me.Controls.Add(Me.lblNext)
        Me.Controls.Add(Me.panelContinueAnyway)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pctrUSBInstall)
        Me.DockPadding.All = 2
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmUSBRemoval"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "  Rendalor USB Driver Installation"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.panelContinueAnyway.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
