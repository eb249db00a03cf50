<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
    Inherits baseMain

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Me.lblLogin = New System.Windows.Forms.Label
        Me.lblDB = New System.Windows.Forms.Label
        Me.picMinimize = New System.Windows.Forms.PictureBox
        Me.picClose = New System.Windows.Forms.PictureBox
        Me.btnClose = New System.Windows.Forms.PictureBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.btnContacts = New System.Windows.Forms.Label
        Me.btnAppraisals = New System.Windows.Forms.Label
        Me.mnuLibrary = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miLibBusProcess = New System.Windows.Forms.ToolStripMenuItem
        Me.miLibRisk = New System.Windows.Forms.ToolStripMenuItem
        Me.miLibControls = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.miLibStdTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblLicense = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnUtilities = New System.Windows.Forms.Label
        Me.btnPrefs = New System.Windows.Forms.Label
        Me.btnGuides = New System.Windows.Forms.Label
        Me.btnRegisterLicense = New System.Windows.Forms.Label
        Me.btnSetupWizard = New System.Windows.Forms.Label
        Me.CtrlMainNote1 = New ctrlMainNote
        CType(Me.picMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuLibrary.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLogin
        '
        Me.lblLogin.AutoEllipsis = True
        Me.lblLogin.BackColor = System.Drawing.Color.Transparent
        Me.lblLogin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLogin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogin.ForeColor = System.Drawing.Color.Black
        Me.lblLogin.Location = New System.Drawing.Point(618, 548)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(233, 22)
        Me.lblLogin.TabIndex = 119
        Me.lblLogin.Text = "No Login"
        Me.lblLogin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDB
        '
        Me.lblDB.AutoEllipsis = True
        Me.lblDB.BackColor = System.Drawing.Color.Transparent
        Me.lblDB.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDB.ForeColor = System.Drawing.Color.White
        Me.lblDB.Location = New System.Drawing.Point(16, 548)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.Size = New System.Drawing.Size(596, 22)
        Me.lblDB.TabIndex = 108
        Me.lblDB.Text = "No Database Connection"
        Me.lblDB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picMinimize
        '
        Me.picMinimize.BackColor = System.Drawing.Color.Transparent
        Me.picMinimize.BackgroundImage = CType(resources.GetObject("picMinimize.BackgroundImage"), System.Drawing.Image)
        Me.picMinimize.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picMinimize.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picMinimize.Location = New System.Drawing.Point(772, 15)
        Me.picMinimize.Name = "picMinimize"
        Me.picMinimize.Size = New System.Drawing.Size(32, 32)
        Me.picMinimize.TabIndex = 155
        Me.picMinimize.TabStop = False
        '
        'picClose
        '
        Me.picClose.BackColor = System.Drawing.Color.Transparent
        Me.picClose.BackgroundImage = CType(resources.GetObject("picClose.BackgroundImage"), System.Drawing.Image)
        Me.picClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picClose.Location = New System.Drawing.Point(815, 15)
        Me.picClose.Name = "picClose"
        Me.picClose.Size = New System.Drawing.Size(32, 32)
        Me.picClose.TabIndex = 154
        Me.picClose.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.BackgroundImage = CType(resources.GetObject("btnClose.BackgroundImage"), System.Drawing.Image)
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.Location = New System.Drawing.Point(18, 15)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(32, 32)
        Me.btnClose.TabIndex = 152
        Me.btnClose.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(63, 15)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(539, 33)
        Me.lblTitle.TabIndex = 153
        Me.lblTitle.Text = "basicAppraisals"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTitle.UseMnemonic = False
        '
        'lblVersion
        '
        Me.lblVersion.AutoEllipsis = True
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.White
        Me.lblVersion.Location = New System.Drawing.Point(597, 15)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(168, 33)
        Me.lblVersion.TabIndex = 151
        Me.lblVersion.Text = "Version 7"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnContacts
        '
        Me.btnContacts.BackColor = System.Drawing.Color.Transparent
        Me.btnContacts.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnContacts.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContacts.ForeColor = System.Drawing.Color.Black
        Me.btnContacts.Location = New System.Drawing.Point(210, 215)
        Me.btnContacts.Name = "btnContacts"
        Me.btnContacts.Size = New System.Drawing.Size(136, 36)
        Me.btnContacts.TabIndex = 175
        Me.btnContacts.Text = "Customers & Contacts"
        Me.btnContacts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnContacts.UseMnemonic = False
        '
        'btnAppraisals
        '
        Me.btnAppraisals.BackColor = System.Drawing.Color.Transparent
        Me.btnAppraisals.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAppraisals.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAppraisals.ForeColor = System.Drawing.Color.Black
        Me.btnAppraisals.Location = New System.Drawing.Point(520, 212)
        Me.btnAppraisals.Name = "btnAppraisals"
        Me.btnAppraisals.Size = New System.Drawing.Size(139, 41)
        Me.btnAppraisals.TabIndex = 197
        Me.btnAppraisals.Text = "Appraisals"
        Me.btnAppraisals.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAppraisals.UseMnemonic = False
        '
        'mnuLibrary
        '
        Me.mnuLibrary.BackColor = System.Drawing.Color.White
        Me.mnuLibrary.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.mnuLibrary.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miLibBusProcess, Me.miLibRisk, Me.miLibControls, Me.ToolStripSeparator2, Me.miLibStdTemplate})
        Me.mnuLibrary.Name = "mnuSales"
        Me.mnuLibrary.ShowImageMargin = False
        Me.mnuLibrary.ShowItemToolTips = False
        Me.mnuLibrary.Size = New System.Drawing.Size(194, 98)
        '
        'miLibBusProcess
        '
        Me.miLibBusProcess.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.miLibBusProcess.Name = "miLibBusProcess"
        Me.miLibBusProcess.Size = New System.Drawing.Size(193, 22)
        Me.miLibBusProcess.Text = "Process Library"
        '
        'miLibRisk
        '
        Me.miLibRisk.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.miLibRisk.Name = "miLibRisk"
        Me.miLibRisk.Size = New System.Drawing.Size(193, 22)
        Me.miLibRisk.Text = "Risk Library"
        '
        'miLibControls
        '
        Me.miLibControls.Name = "miLibControls"
        Me.miLibControls.Size = New System.Drawing.Size(193, 22)
        Me.miLibControls.Text = "Controls Library"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(190, 6)
        '
        'miLibStdTemplate
        '
        Me.miLibStdTemplate.Name = "miLibStdTemplate"
        Me.miLibStdTemplate.Size = New System.Drawing.Size(193, 22)
        Me.miLibStdTemplate.Text = "Standard Template Library"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(211, 161)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 43)
        Me.Label1.TabIndex = 201
        Me.Label1.Text = "Customer Information & Communications"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.UseMnemonic = False
        '
        'lblLicense
        '
        Me.lblLicense.BackColor = System.Drawing.Color.Transparent
        Me.lblLicense.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLicense.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblLicense.ForeColor = System.Drawing.Color.Yellow
        Me.lblLicense.Location = New System.Drawing.Point(539, 59)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Size = New System.Drawing.Size(152, 27)
        Me.lblLicense.TabIndex = 205
        Me.lblLicense.Text = "TRIAL VERSION"
        Me.lblLicense.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLicense.UseMnemonic = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(539, 161)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 40)
        Me.Label2.TabIndex = 202
        Me.Label2.Text = "Jewelry & Collectibles" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.UseMnemonic = False
        '
        'btnUtilities
        '
        Me.btnUtilities.BackColor = System.Drawing.Color.Transparent
        Me.btnUtilities.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUtilities.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic)
        Me.btnUtilities.ForeColor = System.Drawing.Color.White
        Me.btnUtilities.Location = New System.Drawing.Point(132, 58)
        Me.btnUtilities.Name = "btnUtilities"
        Me.btnUtilities.Size = New System.Drawing.Size(100, 27)
        Me.btnUtilities.TabIndex = 210
        Me.btnUtilities.Text = "Utilities"
        Me.btnUtilities.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUtilities.UseMnemonic = False
        '
        'btnPrefs
        '
        Me.btnPrefs.BackColor = System.Drawing.Color.Transparent
        Me.btnPrefs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrefs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic)
        Me.btnPrefs.ForeColor = System.Drawing.Color.White
        Me.btnPrefs.Location = New System.Drawing.Point(16, 58)
        Me.btnPrefs.Name = "btnPrefs"
        Me.btnPrefs.Size = New System.Drawing.Size(100, 27)
        Me.btnPrefs.TabIndex = 209
        Me.btnPrefs.Text = "Preferences"
        Me.btnPrefs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrefs.UseMnemonic = False
        '
        'btnGuides
        '
        Me.btnGuides.BackColor = System.Drawing.Color.Transparent
        Me.btnGuides.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGuides.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic)
        Me.btnGuides.ForeColor = System.Drawing.Color.White
        Me.btnGuides.Location = New System.Drawing.Point(248, 58)
        Me.btnGuides.Name = "btnGuides"
        Me.btnGuides.Size = New System.Drawing.Size(100, 27)
        Me.btnGuides.TabIndex = 208
        Me.btnGuides.Text = "Support"
        Me.btnGuides.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnGuides.UseMnemonic = False
        '
        'btnRegisterLicense
        '
        Me.btnRegisterLicense.BackColor = System.Drawing.Color.Transparent
        Me.btnRegisterLicense.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRegisterLicense.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegisterLicense.ForeColor = System.Drawing.Color.Black
        Me.btnRegisterLicense.Location = New System.Drawing.Point(708, 59)
        Me.btnRegisterLicense.Name = "btnRegisterLicense"
        Me.btnRegisterLicense.Size = New System.Drawing.Size(147, 27)
        Me.btnRegisterLicense.TabIndex = 207
        Me.btnRegisterLicense.Text = "Register License"
        Me.btnRegisterLicense.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRegisterLicense.UseMnemonic = False
        '
        'btnSetupWizard
        '
        Me.btnSetupWizard.BackColor = System.Drawing.Color.Transparent
        Me.btnSetupWizard.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSetupWizard.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetupWizard.ForeColor = System.Drawing.Color.White
        Me.btnSetupWizard.Location = New System.Drawing.Point(364, 58)
        Me.btnSetupWizard.Name = "btnSetupWizard"
        Me.btnSetupWizard.Size = New System.Drawing.Size(100, 27)
        Me.btnSetupWizard.TabIndex = 206
        Me.btnSetupWizard.Text = "Setup Wizard"
        Me.btnSetupWizard.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CtrlMainNote1
        '
        Me.CtrlMainNote1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CtrlMainNote1.BackColor = System.Drawing.Color.Transparent
        Me.CtrlMainNote1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CtrlMainNote1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtrlMainNote1.ForeColor = System.Drawing.Color.Black
        Me.CtrlMainNote1.Location = New System.Drawing.Point(152, 314)
        Me.CtrlMainNote1.Name = "CtrlMainNote1"
        Me.CtrlMainNote1.Size = New System.Drawing.Size(579, 205)
        Me.CtrlMainNote1.TabIndex = 211
        '
        'fMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(887, 594)
        Me.Controls.Add(Me.CtrlMainNote1)
        Me.Controls.Add(Me.btnUtilities)
        Me.Controls.Add(Me.btnPrefs)
        Me.Controls.Add(Me.btnGuides)
        Me.Controls.Add(Me.btnRegisterLicense)
        Me.Controls.Add(Me.btnSetupWizard)
        Me.Controls.Add(Me.lblLicense)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAppraisals)
        Me.Controls.Add(Me.btnContacts)
        Me.Controls.Add(Me.picMinimize)
        Me.Controls.Add(Me.picClose)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblLogin)
        Me.Controls.Add(Me.lblDB)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "basicAppraisals"
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(41, Byte), Integer))
        CType(Me.picMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuLibrary.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents picMinimize As System.Windows.Forms.PictureBox
    Friend WithEvents picClose As System.Windows.Forms.PictureBox
    Friend WithEvents btnClose As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents btnContacts As System.Windows.Forms.Label
    Friend WithEvents btnAppraisals As System.Windows.Forms.Label
    Friend WithEvents mnuLibrary As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miLibBusProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miLibRisk As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miLibControls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miLibStdTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLicense As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnUtilities As System.Windows.Forms.Label
    Friend WithEvents btnPrefs As System.Windows.Forms.Label
    Friend WithEvents btnGuides As System.Windows.Forms.Label
    Friend WithEvents btnRegisterLicense As System.Windows.Forms.Label
    Friend WithEvents btnSetupWizard As System.Windows.Forms.Label
    Friend WithEvents CtrlMainNote1 As ctrlMainNote
End Class
