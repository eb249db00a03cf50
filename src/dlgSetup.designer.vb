Partial Class dlgSetup
    Inherits baseDlg

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetup))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnOK = New System.Windows.Forms.ToolStripButton()
        Me.sepCancel = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCancel = New System.Windows.Forms.ToolStripButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.pnlPreferences = New System.Windows.Forms.TableLayoutPanel()
        Me.btnPrefs = New System.Windows.Forms.Button()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.pnlSQLServer = New System.Windows.Forms.TableLayoutPanel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.btnSQLServer = New System.Windows.Forms.Button()
        Me.pnlReports = New System.Windows.Forms.TableLayoutPanel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.btnReportSettings = New System.Windows.Forms.Button()
        Me.pnlImport = New System.Windows.Forms.TableLayoutPanel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.cboVersion = New System.Windows.Forms.ComboBox()
        Me.lstVersion = New System.Windows.Forms.ListBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnVersionBrowse = New System.Windows.Forms.Button()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.btnVersion = New System.Windows.Forms.Button()
        Me.pnlSupport = New System.Windows.Forms.TableLayoutPanel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.lblSupport = New System.Windows.Forms.Label()
        Me.lblWebAddress = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.pnlSecurity = New System.Windows.Forms.TableLayoutPanel()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.btnSecurity = New System.Windows.Forms.Button()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.chkSecurityEnable = New System.Windows.Forms.CheckBox()
        Me.chkSecurityWinLogin = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.pnlFormDesigner = New System.Windows.Forms.TableLayoutPanel()
        Me.lblChg1 = New System.Windows.Forms.Label()
        Me.CtrlCustomOpts1 = New baseCode8.ctrlCustomOpts()
        Me.lblChg2 = New System.Windows.Forms.Label()
        Me.lblChg3 = New System.Windows.Forms.Label()
        Me.cboFormName = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnClearSettings = New System.Windows.Forms.Button()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.lblFormTitle = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.pnlContacts = New System.Windows.Forms.TableLayoutPanel()
        Me.btnContacts = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.County = New System.Windows.Forms.ListBox()
        Me.btnCounty = New System.Windows.Forms.Button()
        Me.Industry_Type = New System.Windows.Forms.ListBox()
        Me.btnIndustry_Type = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Country = New System.Windows.Forms.ListBox()
        Me.btnCountry = New System.Windows.Forms.Button()
        Me.Finance_Terms = New System.Windows.Forms.ListBox()
        Me.btnFinance_Terms = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Communication_Type = New System.Windows.Forms.ListBox()
        Me.Classification = New System.Windows.Forms.ListBox()
        Me.btnClassification = New System.Windows.Forms.Button()
        Me.btnCommunication_Type = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblCounty = New System.Windows.Forms.Label()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.lblFinance_Terms = New System.Windows.Forms.Label()
        Me.lblIndustry_Type = New System.Windows.Forms.Label()
        Me.lblClassification = New System.Windows.Forms.Label()
        Me.lblCommunication_Type = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSaveContacts = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.pnlAppraisals = New System.Windows.Forms.TableLayoutPanel()
        Me.btnAppraisals = New System.Windows.Forms.Button()
        Me.btnSaveAppraisals = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Appraisal_Status = New System.Windows.Forms.ListBox()
        Me.btnAppraisal_Status = New System.Windows.Forms.Button()
        Me.Item_Unit = New System.Windows.Forms.ListBox()
        Me.btnItem_Unit = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Item_Type = New System.Windows.Forms.ListBox()
        Me.btnItem_Type = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblAppraisal_Status = New System.Windows.Forms.Label()
        Me.lblItem_Unit = New System.Windows.Forms.Label()
        Me.lblItem_Type = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.lblItem_Condition = New System.Windows.Forms.Label()
        Me.Item_Condition = New System.Windows.Forms.ListBox()
        Me.btnItem_Condition = New System.Windows.Forms.Button()
        Me.mnuLists = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.miMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepList1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miListCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.miListPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlPreferences.SuspendLayout()
        Me.pnlSQLServer.SuspendLayout()
        Me.pnlReports.SuspendLayout()
        Me.pnlImport.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.pnlSupport.SuspendLayout()
        Me.pnlSecurity.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.pnlFormDesigner.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.pnlContacts.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.pnlAppraisals.SuspendLayout()
        Me.mnuLists.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOK, Me.sepCancel, Me.btnCancel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(964, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnOK
        '
        Me.btnOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 22)
        Me.btnOK.Text = "Save && Close"
        '
        'sepCancel
        '
        Me.sepCancel.Name = "sepCancel"
        Me.sepCancel.Size = New System.Drawing.Size(6, 25)
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(50, 22)
        Me.btnCancel.Text = "Cancel"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 39)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(940, 581)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlPreferences)
        Me.TabPage1.Controls.Add(Me.pnlSQLServer)
        Me.TabPage1.Controls.Add(Me.pnlReports)
        Me.TabPage1.Controls.Add(Me.pnlImport)
        Me.TabPage1.Controls.Add(Me.pnlSupport)
        Me.TabPage1.Controls.Add(Me.pnlSecurity)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(932, 553)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General Settings"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'pnlPreferences
        '
        Me.pnlPreferences.ColumnCount = 2
        Me.pnlPreferences.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlPreferences.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlPreferences.Controls.Add(Me.btnPrefs, 1, 1)
        Me.pnlPreferences.Controls.Add(Me.Label35, 0, 0)
        Me.pnlPreferences.Controls.Add(Me.Label43, 1, 0)
        Me.pnlPreferences.Location = New System.Drawing.Point(459, 358)
        Me.pnlPreferences.Name = "pnlPreferences"
        Me.pnlPreferences.RowCount = 3
        Me.pnlPreferences.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlPreferences.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlPreferences.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlPreferences.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlPreferences.Size = New System.Drawing.Size(449, 75)
        Me.pnlPreferences.TabIndex = 4
        '
        'btnPrefs
        '
        Me.btnPrefs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnPrefs.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnPrefs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrefs.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrefs.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnPrefs.Location = New System.Drawing.Point(116, 32)
        Me.btnPrefs.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrefs.Name = "btnPrefs"
        Me.btnPrefs.Size = New System.Drawing.Size(226, 26)
        Me.btnPrefs.TabIndex = 0
        Me.btnPrefs.Tag = ""
        Me.btnPrefs.Text = "Backup Options / User Preferences"
        Me.btnPrefs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPrefs.UseMnemonic = False
        Me.btnPrefs.UseVisualStyleBackColor = False
        '
        'Label35
        '
        Me.Label35.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(3, 5)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(108, 15)
        Me.Label35.TabIndex = 32
        Me.Label35.Text = "User Preferences"
        '
        'Label43
        '
        Me.Label43.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(125, 5)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(313, 15)
        Me.Label43.TabIndex = 41
        Me.Label43.Text = "Setup Backup & Restore Options / Personal Preferences"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label43.UseMnemonic = False
        '
        'pnlSQLServer
        '
        Me.pnlSQLServer.ColumnCount = 1
        Me.pnlSQLServer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlSQLServer.Controls.Add(Me.Label33, 0, 0)
        Me.pnlSQLServer.Controls.Add(Me.Label42, 0, 1)
        Me.pnlSQLServer.Controls.Add(Me.btnSQLServer, 0, 2)
        Me.pnlSQLServer.Location = New System.Drawing.Point(459, 439)
        Me.pnlSQLServer.Name = "pnlSQLServer"
        Me.pnlSQLServer.RowCount = 4
        Me.pnlSQLServer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlSQLServer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlSQLServer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlSQLServer.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlSQLServer.Size = New System.Drawing.Size(449, 100)
        Me.pnlSQLServer.TabIndex = 5
        '
        'Label33
        '
        Me.Label33.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(3, 5)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(108, 15)
        Me.Label33.TabIndex = 32
        Me.Label33.Text = "SQL Server Setup"
        '
        'Label42
        '
        Me.Label42.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(18, 30)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(413, 15)
        Me.Label42.TabIndex = 41
        Me.Label42.Text = "Click the button below to change the SQL Server Login Name & Password."
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label42.UseMnemonic = False
        '
        'btnSQLServer
        '
        Me.btnSQLServer.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSQLServer.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnSQLServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSQLServer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSQLServer.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnSQLServer.Location = New System.Drawing.Point(111, 57)
        Me.btnSQLServer.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSQLServer.Name = "btnSQLServer"
        Me.btnSQLServer.Size = New System.Drawing.Size(226, 26)
        Me.btnSQLServer.TabIndex = 0
        Me.btnSQLServer.Tag = ""
        Me.btnSQLServer.Text = "Update SQL Server Settings"
        Me.btnSQLServer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSQLServer.UseVisualStyleBackColor = False
        '
        'pnlReports
        '
        Me.pnlReports.ColumnCount = 1
        Me.pnlReports.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlReports.Controls.Add(Me.Label30, 0, 0)
        Me.pnlReports.Controls.Add(Me.Label34, 0, 1)
        Me.pnlReports.Controls.Add(Me.btnReportSettings, 0, 2)
        Me.pnlReports.Location = New System.Drawing.Point(459, 9)
        Me.pnlReports.Name = "pnlReports"
        Me.pnlReports.RowCount = 4
        Me.pnlReports.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlReports.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlReports.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlReports.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlReports.Size = New System.Drawing.Size(449, 99)
        Me.pnlReports.TabIndex = 2
        '
        'Label30
        '
        Me.Label30.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(3, 5)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(142, 15)
        Me.Label30.TabIndex = 32
        Me.Label30.Text = "Report Custom Settings"
        '
        'Label34
        '
        Me.Label34.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(14, 30)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(420, 15)
        Me.Label34.TabIndex = 41
        Me.Label34.Text = "Click the button below to setup Company Information & Report preferences."
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label34.UseMnemonic = False
        '
        'btnReportSettings
        '
        Me.btnReportSettings.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnReportSettings.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnReportSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReportSettings.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReportSettings.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnReportSettings.Location = New System.Drawing.Point(111, 57)
        Me.btnReportSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnReportSettings.Name = "btnReportSettings"
        Me.btnReportSettings.Size = New System.Drawing.Size(226, 26)
        Me.btnReportSettings.TabIndex = 0
        Me.btnReportSettings.Tag = ""
        Me.btnReportSettings.Text = "Report Custom Settings"
        Me.btnReportSettings.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnReportSettings.UseVisualStyleBackColor = False
        '
        'pnlImport
        '
        Me.pnlImport.ColumnCount = 1
        Me.pnlImport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlImport.Controls.Add(Me.Label28, 0, 0)
        Me.pnlImport.Controls.Add(Me.Label29, 0, 1)
        Me.pnlImport.Controls.Add(Me.cboVersion, 0, 2)
        Me.pnlImport.Controls.Add(Me.lstVersion, 0, 4)
        Me.pnlImport.Controls.Add(Me.Label31, 0, 3)
        Me.pnlImport.Controls.Add(Me.Label32, 0, 5)
        Me.pnlImport.Controls.Add(Me.TableLayoutPanel5, 0, 6)
        Me.pnlImport.Controls.Add(Me.btnVersion, 0, 8)
        Me.pnlImport.Location = New System.Drawing.Point(26, 9)
        Me.pnlImport.Name = "pnlImport"
        Me.pnlImport.RowCount = 10
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlImport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlImport.Size = New System.Drawing.Size(386, 387)
        Me.pnlImport.TabIndex = 0
        '
        'Label28
        '
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(3, 5)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(124, 15)
        Me.Label28.TabIndex = 30
        Me.Label28.Text = "Version Import Utility"
        '
        'Label29
        '
        Me.Label29.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label29.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(31, 25)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(323, 36)
        Me.Label29.TabIndex = 31
        Me.Label29.Text = "Use this feature to import data from a previous version (select from the drop-dow" &
    "n list)  into this database."
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cboVersion
        '
        Me.cboVersion.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cboVersion.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboVersion.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboVersion.BackColor = System.Drawing.Color.White
        Me.cboVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVersion.ForeColor = System.Drawing.Color.Black
        Me.cboVersion.FormattingEnabled = True
        Me.cboVersion.Location = New System.Drawing.Point(11, 64)
        Me.cboVersion.Name = "cboVersion"
        Me.cboVersion.Size = New System.Drawing.Size(363, 23)
        Me.cboVersion.Sorted = True
        Me.cboVersion.TabIndex = 0
        '
        'lstVersion
        '
        Me.lstVersion.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lstVersion.BackColor = System.Drawing.Color.White
        Me.lstVersion.ForeColor = System.Drawing.Color.Black
        Me.lstVersion.FormattingEnabled = True
        Me.lstVersion.ItemHeight = 15
        Me.lstVersion.Location = New System.Drawing.Point(11, 118)
        Me.lstVersion.Name = "lstVersion"
        Me.lstVersion.Size = New System.Drawing.Size(363, 124)
        Me.lstVersion.TabIndex = 34
        '
        'Label31
        '
        Me.Label31.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(95, 95)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(195, 15)
        Me.Label31.TabIndex = 35
        Me.Label31.Text = "Data Will Be Imported From >> To:"
        '
        'Label32
        '
        Me.Label32.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(38, 250)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(310, 15)
        Me.Label32.TabIndex = 37
        Me.Label32.Text = "Click the Browse button to select the database to import"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.AutoSize = True
        Me.TableLayoutPanel5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.Controls.Add(Me.btnVersionBrowse, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.txtVersion, 0, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 273)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(367, 61)
        Me.TableLayoutPanel5.TabIndex = 1
        '
        'btnVersionBrowse
        '
        Me.btnVersionBrowse.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnVersionBrowse.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnVersionBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVersionBrowse.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVersionBrowse.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnVersionBrowse.Location = New System.Drawing.Point(300, 17)
        Me.btnVersionBrowse.Margin = New System.Windows.Forms.Padding(2)
        Me.btnVersionBrowse.Name = "btnVersionBrowse"
        Me.btnVersionBrowse.Size = New System.Drawing.Size(65, 26)
        Me.btnVersionBrowse.TabIndex = 0
        Me.btnVersionBrowse.Tag = ""
        Me.btnVersionBrowse.Text = "Browse"
        Me.btnVersionBrowse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnVersionBrowse.UseVisualStyleBackColor = False
        '
        'txtVersion
        '
        Me.txtVersion.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtVersion.BackColor = System.Drawing.Color.White
        Me.txtVersion.Location = New System.Drawing.Point(3, 3)
        Me.txtVersion.Multiline = True
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(292, 55)
        Me.txtVersion.TabIndex = 1
        '
        'btnVersion
        '
        Me.btnVersion.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnVersion.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnVersion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVersion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVersion.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnVersion.Location = New System.Drawing.Point(130, 349)
        Me.btnVersion.Margin = New System.Windows.Forms.Padding(2)
        Me.btnVersion.Name = "btnVersion"
        Me.btnVersion.Size = New System.Drawing.Size(126, 26)
        Me.btnVersion.TabIndex = 2
        Me.btnVersion.Tag = ""
        Me.btnVersion.Text = "Start Import"
        Me.btnVersion.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnVersion.UseVisualStyleBackColor = False
        '
        'pnlSupport
        '
        Me.pnlSupport.ColumnCount = 2
        Me.pnlSupport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlSupport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlSupport.Controls.Add(Me.Label36, 0, 1)
        Me.pnlSupport.Controls.Add(Me.lblSupport, 1, 2)
        Me.pnlSupport.Controls.Add(Me.lblWebAddress, 1, 1)
        Me.pnlSupport.Controls.Add(Me.Label40, 0, 0)
        Me.pnlSupport.Location = New System.Drawing.Point(26, 439)
        Me.pnlSupport.Name = "pnlSupport"
        Me.pnlSupport.RowCount = 4
        Me.pnlSupport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlSupport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlSupport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlSupport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlSupport.Size = New System.Drawing.Size(386, 90)
        Me.pnlSupport.TabIndex = 1
        '
        'Label36
        '
        Me.Label36.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(3, 30)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(99, 15)
        Me.Label36.TabIndex = 7
        Me.Label36.Text = "Visit us online at:"
        '
        'lblSupport
        '
        Me.lblSupport.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSupport.AutoSize = True
        Me.lblSupport.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSupport.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSupport.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblSupport.Location = New System.Drawing.Point(108, 55)
        Me.lblSupport.Name = "lblSupport"
        Me.lblSupport.Size = New System.Drawing.Size(156, 15)
        Me.lblSupport.TabIndex = 1
        Me.lblSupport.Text = "Click here to email Support"
        '
        'lblWebAddress
        '
        Me.lblWebAddress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblWebAddress.AutoSize = True
        Me.lblWebAddress.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblWebAddress.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWebAddress.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblWebAddress.Location = New System.Drawing.Point(108, 30)
        Me.lblWebAddress.Name = "lblWebAddress"
        Me.lblWebAddress.Size = New System.Drawing.Size(183, 15)
        Me.lblWebAddress.TabIndex = 0
        Me.lblWebAddress.Text = "https://www.vendor.example"
        '
        'Label40
        '
        Me.Label40.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label40.AutoSize = True
        Me.pnlSupport.SetColumnSpan(Me.Label40, 2)
        Me.Label40.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(3, 5)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(158, 15)
        Me.Label40.TabIndex = 6
        Me.Label40.Text = "Contact & Support Options"
        Me.Label40.UseMnemonic = False
        '
        'pnlSecurity
        '
        Me.pnlSecurity.ColumnCount = 2
        Me.pnlSecurity.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlSecurity.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlSecurity.Controls.Add(Me.Label41, 1, 0)
        Me.pnlSecurity.Controls.Add(Me.btnSecurity, 0, 3)
        Me.pnlSecurity.Controls.Add(Me.Label37, 0, 0)
        Me.pnlSecurity.Controls.Add(Me.Label38, 0, 1)
        Me.pnlSecurity.Controls.Add(Me.Label39, 0, 4)
        Me.pnlSecurity.Controls.Add(Me.chkSecurityEnable, 1, 2)
        Me.pnlSecurity.Controls.Add(Me.chkSecurityWinLogin, 1, 5)
        Me.pnlSecurity.Location = New System.Drawing.Point(459, 127)
        Me.pnlSecurity.Name = "pnlSecurity"
        Me.pnlSecurity.RowCount = 7
        Me.pnlSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlSecurity.Size = New System.Drawing.Size(449, 218)
        Me.pnlSecurity.TabIndex = 3
        '
        'Label41
        '
        Me.Label41.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label41.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label41.Location = New System.Drawing.Point(142, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(272, 37)
        Me.Label41.TabIndex = 4
        Me.Label41.Text = "See the section called ""Security Setup"" in the Selvizo Software User Guide for mo" &
    "re information."
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label41.UseMnemonic = False
        '
        'btnSecurity
        '
        Me.btnSecurity.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSecurity.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlSecurity.SetColumnSpan(Me.btnSecurity, 2)
        Me.btnSecurity.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSecurity.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSecurity.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnSecurity.Location = New System.Drawing.Point(111, 94)
        Me.btnSecurity.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSecurity.Name = "btnSecurity"
        Me.btnSecurity.Size = New System.Drawing.Size(226, 26)
        Me.btnSecurity.TabIndex = 1
        Me.btnSecurity.Tag = ""
        Me.btnSecurity.Text = "Setup Users & Passwords"
        Me.btnSecurity.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSecurity.UseMnemonic = False
        Me.btnSecurity.UseVisualStyleBackColor = False
        '
        'Label37
        '
        Me.Label37.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(3, 11)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(101, 15)
        Me.Label37.TabIndex = 1
        Me.Label37.Text = "Security Options"
        '
        'Label38
        '
        Me.Label38.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label38.AutoSize = True
        Me.pnlSecurity.SetColumnSpan(Me.Label38, 2)
        Me.Label38.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(3, 42)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(367, 15)
        Me.Label38.TabIndex = 3
        Me.Label38.Text = "Check if users will be required to enter Login Name and Password"
        '
        'Label39
        '
        Me.Label39.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.pnlSecurity.SetColumnSpan(Me.Label39, 2)
        Me.Label39.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(3, 127)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(430, 53)
        Me.Label39.TabIndex = 4
        Me.Label39.Text = resources.GetString("Label39.Text")
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkSecurityEnable
        '
        Me.chkSecurityEnable.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkSecurityEnable.AutoSize = True
        Me.chkSecurityEnable.Location = New System.Drawing.Point(110, 65)
        Me.chkSecurityEnable.Name = "chkSecurityEnable"
        Me.chkSecurityEnable.Size = New System.Drawing.Size(152, 19)
        Me.chkSecurityEnable.TabIndex = 0
        Me.chkSecurityEnable.Text = "Enable Security Logins"
        Me.chkSecurityEnable.UseMnemonic = False
        Me.chkSecurityEnable.UseVisualStyleBackColor = True
        '
        'chkSecurityWinLogin
        '
        Me.chkSecurityWinLogin.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkSecurityWinLogin.AutoSize = True
        Me.chkSecurityWinLogin.Location = New System.Drawing.Point(110, 183)
        Me.chkSecurityWinLogin.Name = "chkSecurityWinLogin"
        Me.chkSecurityWinLogin.Size = New System.Drawing.Size(180, 19)
        Me.chkSecurityWinLogin.TabIndex = 2
        Me.chkSecurityWinLogin.Text = "Enable Windows Auto-Login"
        Me.chkSecurityWinLogin.UseMnemonic = False
        Me.chkSecurityWinLogin.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.pnlFormDesigner)
        Me.TabPage4.Location = New System.Drawing.Point(4, 24)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(932, 553)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Custom Form Designer"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'pnlFormDesigner
        '
        Me.pnlFormDesigner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlFormDesigner.ColumnCount = 8
        Me.pnlFormDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlFormDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlFormDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlFormDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlFormDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.pnlFormDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlFormDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlFormDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlFormDesigner.Controls.Add(Me.lblChg1, 0, 1)
        Me.pnlFormDesigner.Controls.Add(Me.CtrlCustomOpts1, 0, 2)
        Me.pnlFormDesigner.Controls.Add(Me.lblChg2, 1, 1)
        Me.pnlFormDesigner.Controls.Add(Me.lblChg3, 2, 1)
        Me.pnlFormDesigner.Controls.Add(Me.cboFormName, 2, 0)
        Me.pnlFormDesigner.Controls.Add(Me.Label10, 0, 0)
        Me.pnlFormDesigner.Controls.Add(Me.btnClearSettings, 6, 1)
        Me.pnlFormDesigner.Controls.Add(Me.btnPreview, 5, 1)
        Me.pnlFormDesigner.Controls.Add(Me.lblFormTitle, 5, 0)
        Me.pnlFormDesigner.Location = New System.Drawing.Point(15, 14)
        Me.pnlFormDesigner.Name = "pnlFormDesigner"
        Me.pnlFormDesigner.RowCount = 5
        Me.pnlFormDesigner.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.pnlFormDesigner.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlFormDesigner.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlFormDesigner.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlFormDesigner.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlFormDesigner.Size = New System.Drawing.Size(904, 563)
        Me.pnlFormDesigner.TabIndex = 2
        '
        'lblChg1
        '
        Me.lblChg1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblChg1.AutoSize = True
        Me.lblChg1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChg1.ForeColor = System.Drawing.Color.Green
        Me.lblChg1.Location = New System.Drawing.Point(3, 39)
        Me.lblChg1.Name = "lblChg1"
        Me.lblChg1.Size = New System.Drawing.Size(70, 15)
        Me.lblChg1.TabIndex = 20
        Me.lblChg1.Text = "Click 'Save'"
        '
        'CtrlCustomOpts1
        '
        Me.CtrlCustomOpts1.AutoScroll = True
        Me.CtrlCustomOpts1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CtrlCustomOpts1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CtrlCustomOpts1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlFormDesigner.SetColumnSpan(Me.CtrlCustomOpts1, 7)
        Me.CtrlCustomOpts1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtrlCustomOpts1.Location = New System.Drawing.Point(3, 66)
        Me.CtrlCustomOpts1.Name = "CtrlCustomOpts1"
        Me.pnlFormDesigner.SetRowSpan(Me.CtrlCustomOpts1, 2)
        Me.CtrlCustomOpts1.Size = New System.Drawing.Size(883, 451)
        Me.CtrlCustomOpts1.TabIndex = 21
        '
        'lblChg2
        '
        Me.lblChg2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblChg2.AutoSize = True
        Me.lblChg2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChg2.ForeColor = System.Drawing.Color.Red
        Me.lblChg2.Location = New System.Drawing.Point(79, 39)
        Me.lblChg2.Name = "lblChg2"
        Me.lblChg2.Size = New System.Drawing.Size(71, 15)
        Me.lblChg2.TabIndex = 23
        Me.lblChg2.Text = "OR 'Cancel'"
        '
        'lblChg3
        '
        Me.lblChg3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblChg3.AutoSize = True
        Me.lblChg3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChg3.ForeColor = System.Drawing.Color.Black
        Me.lblChg3.Location = New System.Drawing.Point(156, 39)
        Me.lblChg3.Name = "lblChg3"
        Me.lblChg3.Size = New System.Drawing.Size(82, 15)
        Me.lblChg3.TabIndex = 24
        Me.lblChg3.Text = "...to Continue."
        '
        'cboFormName
        '
        Me.cboFormName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboFormName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboFormName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboFormName.BackColor = System.Drawing.Color.White
        Me.pnlFormDesigner.SetColumnSpan(Me.cboFormName, 2)
        Me.cboFormName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFormName.ForeColor = System.Drawing.Color.Black
        Me.cboFormName.FormattingEnabled = True
        Me.cboFormName.Location = New System.Drawing.Point(156, 4)
        Me.cboFormName.Name = "cboFormName"
        Me.cboFormName.Size = New System.Drawing.Size(240, 23)
        Me.cboFormName.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label10.AutoSize = True
        Me.pnlFormDesigner.SetColumnSpan(Me.Label10, 2)
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(134, 15)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Select the Form >>>>>"
        '
        'btnClearSettings
        '
        Me.btnClearSettings.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClearSettings.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnClearSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearSettings.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClearSettings.Location = New System.Drawing.Point(697, 33)
        Me.btnClearSettings.Name = "btnClearSettings"
        Me.btnClearSettings.Size = New System.Drawing.Size(133, 27)
        Me.btnClearSettings.TabIndex = 26
        Me.btnClearSettings.Text = "Clear Form Settings"
        Me.btnClearSettings.UseVisualStyleBackColor = False
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnPreview.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnPreview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPreview.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPreview.Location = New System.Drawing.Point(502, 33)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(133, 27)
        Me.btnPreview.TabIndex = 17
        Me.btnPreview.Text = "Preview Form"
        Me.btnPreview.UseVisualStyleBackColor = False
        '
        'lblFormTitle
        '
        Me.lblFormTitle.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFormTitle.AutoSize = True
        Me.pnlFormDesigner.SetColumnSpan(Me.lblFormTitle, 2)
        Me.lblFormTitle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormTitle.Location = New System.Drawing.Point(502, 7)
        Me.lblFormTitle.Name = "lblFormTitle"
        Me.lblFormTitle.Size = New System.Drawing.Size(107, 15)
        Me.lblFormTitle.TabIndex = 22
        Me.lblFormTitle.Text = "No Form Selected"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlContacts)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(932, 553)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Lists - Contacts & Contact Notes"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'pnlContacts
        '
        Me.pnlContacts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlContacts.BackColor = System.Drawing.Color.Transparent
        Me.pnlContacts.ColumnCount = 9
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlContacts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlContacts.Controls.Add(Me.btnContacts, 3, 7)
        Me.pnlContacts.Controls.Add(Me.Label12, 0, 8)
        Me.pnlContacts.Controls.Add(Me.County, 0, 3)
        Me.pnlContacts.Controls.Add(Me.btnCounty, 1, 3)
        Me.pnlContacts.Controls.Add(Me.Industry_Type, 3, 3)
        Me.pnlContacts.Controls.Add(Me.btnIndustry_Type, 4, 3)
        Me.pnlContacts.Controls.Add(Me.Label6, 0, 1)
        Me.pnlContacts.Controls.Add(Me.Country, 0, 5)
        Me.pnlContacts.Controls.Add(Me.btnCountry, 1, 5)
        Me.pnlContacts.Controls.Add(Me.Finance_Terms, 0, 7)
        Me.pnlContacts.Controls.Add(Me.btnFinance_Terms, 1, 7)
        Me.pnlContacts.Controls.Add(Me.Label2, 6, 1)
        Me.pnlContacts.Controls.Add(Me.Communication_Type, 6, 3)
        Me.pnlContacts.Controls.Add(Me.Classification, 3, 5)
        Me.pnlContacts.Controls.Add(Me.btnClassification, 4, 5)
        Me.pnlContacts.Controls.Add(Me.btnCommunication_Type, 7, 3)
        Me.pnlContacts.Controls.Add(Me.Label9, 3, 1)
        Me.pnlContacts.Controls.Add(Me.lblCounty, 0, 2)
        Me.pnlContacts.Controls.Add(Me.lblCountry, 0, 4)
        Me.pnlContacts.Controls.Add(Me.lblFinance_Terms, 0, 6)
        Me.pnlContacts.Controls.Add(Me.lblIndustry_Type, 3, 2)
        Me.pnlContacts.Controls.Add(Me.lblClassification, 3, 4)
        Me.pnlContacts.Controls.Add(Me.lblCommunication_Type, 6, 2)
        Me.pnlContacts.Controls.Add(Me.Label1, 0, 0)
        Me.pnlContacts.Controls.Add(Me.btnSaveContacts, 6, 7)
        Me.pnlContacts.ForeColor = System.Drawing.Color.Black
        Me.pnlContacts.Location = New System.Drawing.Point(32, 16)
        Me.pnlContacts.Name = "pnlContacts"
        Me.pnlContacts.RowCount = 9
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlContacts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlContacts.Size = New System.Drawing.Size(884, 532)
        Me.pnlContacts.TabIndex = 0
        '
        'btnContacts
        '
        Me.btnContacts.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnContacts.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnContacts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnContacts.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContacts.ForeColor = System.Drawing.Color.Black
        Me.btnContacts.Location = New System.Drawing.Point(304, 409)
        Me.btnContacts.Margin = New System.Windows.Forms.Padding(2)
        Me.btnContacts.Name = "btnContacts"
        Me.btnContacts.Size = New System.Drawing.Size(56, 26)
        Me.btnContacts.TabIndex = 8
        Me.btnContacts.Tag = ""
        Me.btnContacts.Text = "Colors"
        Me.btnContacts.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnContacts.UseVisualStyleBackColor = False
        Me.btnContacts.Visible = False
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label12.AutoSize = True
        Me.pnlContacts.SetColumnSpan(Me.Label12, 9)
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(318, 498)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(248, 15)
        Me.Label12.TabIndex = 31
        Me.Label12.Text = "Double-click on an item in the list to delete it"
        '
        'County
        '
        Me.County.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.County.BackColor = System.Drawing.Color.White
        Me.County.ForeColor = System.Drawing.Color.Black
        Me.County.FormattingEnabled = True
        Me.County.ItemHeight = 15
        Me.County.Location = New System.Drawing.Point(3, 88)
        Me.County.Name = "County"
        Me.County.Size = New System.Drawing.Size(196, 109)
        Me.County.TabIndex = 1
        Me.County.Tag = "Contacts"
        '
        'btnCounty
        '
        Me.btnCounty.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnCounty.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnCounty.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCounty.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCounty.ForeColor = System.Drawing.Color.Black
        Me.btnCounty.Location = New System.Drawing.Point(204, 129)
        Me.btnCounty.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCounty.Name = "btnCounty"
        Me.btnCounty.Size = New System.Drawing.Size(56, 26)
        Me.btnCounty.TabIndex = 0
        Me.btnCounty.Tag = ""
        Me.btnCounty.Text = "Add"
        Me.btnCounty.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCounty.UseVisualStyleBackColor = False
        '
        'Industry_Type
        '
        Me.Industry_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Industry_Type.BackColor = System.Drawing.Color.White
        Me.Industry_Type.ForeColor = System.Drawing.Color.Black
        Me.Industry_Type.FormattingEnabled = True
        Me.Industry_Type.ItemHeight = 15
        Me.Industry_Type.Location = New System.Drawing.Point(305, 88)
        Me.Industry_Type.Name = "Industry_Type"
        Me.Industry_Type.Size = New System.Drawing.Size(196, 109)
        Me.Industry_Type.TabIndex = 7
        Me.Industry_Type.Tag = "Contacts"
        '
        'btnIndustry_Type
        '
        Me.btnIndustry_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnIndustry_Type.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnIndustry_Type.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnIndustry_Type.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIndustry_Type.ForeColor = System.Drawing.Color.Black
        Me.btnIndustry_Type.Location = New System.Drawing.Point(506, 129)
        Me.btnIndustry_Type.Margin = New System.Windows.Forms.Padding(2)
        Me.btnIndustry_Type.Name = "btnIndustry_Type"
        Me.btnIndustry_Type.Size = New System.Drawing.Size(56, 26)
        Me.btnIndustry_Type.TabIndex = 6
        Me.btnIndustry_Type.Tag = ""
        Me.btnIndustry_Type.Text = "Add"
        Me.btnIndustry_Type.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnIndustry_Type.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(3, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 19)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Contacts"
        '
        'Country
        '
        Me.Country.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Country.BackColor = System.Drawing.Color.White
        Me.Country.ForeColor = System.Drawing.Color.Black
        Me.Country.FormattingEnabled = True
        Me.Country.ItemHeight = 15
        Me.Country.Location = New System.Drawing.Point(3, 228)
        Me.Country.Name = "Country"
        Me.Country.Size = New System.Drawing.Size(196, 109)
        Me.Country.TabIndex = 3
        Me.Country.Tag = "Contacts"
        '
        'btnCountry
        '
        Me.btnCountry.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnCountry.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnCountry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCountry.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCountry.ForeColor = System.Drawing.Color.Black
        Me.btnCountry.Location = New System.Drawing.Point(204, 269)
        Me.btnCountry.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCountry.Name = "btnCountry"
        Me.btnCountry.Size = New System.Drawing.Size(56, 26)
        Me.btnCountry.TabIndex = 2
        Me.btnCountry.Tag = ""
        Me.btnCountry.Text = "Add"
        Me.btnCountry.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCountry.UseVisualStyleBackColor = False
        '
        'Finance_Terms
        '
        Me.Finance_Terms.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Finance_Terms.BackColor = System.Drawing.Color.White
        Me.Finance_Terms.ForeColor = System.Drawing.Color.Black
        Me.Finance_Terms.FormattingEnabled = True
        Me.Finance_Terms.ItemHeight = 15
        Me.Finance_Terms.Location = New System.Drawing.Point(3, 368)
        Me.Finance_Terms.Name = "Finance_Terms"
        Me.Finance_Terms.Size = New System.Drawing.Size(196, 109)
        Me.Finance_Terms.TabIndex = 5
        Me.Finance_Terms.Tag = "Contacts"
        '
        'btnFinance_Terms
        '
        Me.btnFinance_Terms.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnFinance_Terms.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnFinance_Terms.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFinance_Terms.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFinance_Terms.ForeColor = System.Drawing.Color.Black
        Me.btnFinance_Terms.Location = New System.Drawing.Point(204, 409)
        Me.btnFinance_Terms.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFinance_Terms.Name = "btnFinance_Terms"
        Me.btnFinance_Terms.Size = New System.Drawing.Size(56, 26)
        Me.btnFinance_Terms.TabIndex = 4
        Me.btnFinance_Terms.Tag = ""
        Me.btnFinance_Terms.Text = "Add"
        Me.btnFinance_Terms.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFinance_Terms.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(607, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(118, 19)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Contact Notes"
        '
        'Communication_Type
        '
        Me.Communication_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Communication_Type.BackColor = System.Drawing.Color.White
        Me.Communication_Type.ForeColor = System.Drawing.Color.Black
        Me.Communication_Type.FormattingEnabled = True
        Me.Communication_Type.ItemHeight = 15
        Me.Communication_Type.Location = New System.Drawing.Point(607, 88)
        Me.Communication_Type.Name = "Communication_Type"
        Me.Communication_Type.Size = New System.Drawing.Size(196, 109)
        Me.Communication_Type.TabIndex = 11
        Me.Communication_Type.Tag = "Contact_Notes"
        '
        'Classification
        '
        Me.Classification.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Classification.BackColor = System.Drawing.Color.White
        Me.Classification.ForeColor = System.Drawing.Color.Black
        Me.Classification.FormattingEnabled = True
        Me.Classification.ItemHeight = 15
        Me.Classification.Location = New System.Drawing.Point(305, 228)
        Me.Classification.Name = "Classification"
        Me.Classification.Size = New System.Drawing.Size(196, 109)
        Me.Classification.TabIndex = 9
        Me.Classification.Tag = "Contacts"
        '
        'btnClassification
        '
        Me.btnClassification.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnClassification.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnClassification.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClassification.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClassification.ForeColor = System.Drawing.Color.Black
        Me.btnClassification.Location = New System.Drawing.Point(506, 269)
        Me.btnClassification.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClassification.Name = "btnClassification"
        Me.btnClassification.Size = New System.Drawing.Size(56, 26)
        Me.btnClassification.TabIndex = 8
        Me.btnClassification.Tag = ""
        Me.btnClassification.Text = "Add"
        Me.btnClassification.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClassification.UseVisualStyleBackColor = False
        '
        'btnCommunication_Type
        '
        Me.btnCommunication_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnCommunication_Type.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnCommunication_Type.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCommunication_Type.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCommunication_Type.ForeColor = System.Drawing.Color.Black
        Me.btnCommunication_Type.Location = New System.Drawing.Point(808, 129)
        Me.btnCommunication_Type.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCommunication_Type.Name = "btnCommunication_Type"
        Me.btnCommunication_Type.Size = New System.Drawing.Size(56, 26)
        Me.btnCommunication_Type.TabIndex = 10
        Me.btnCommunication_Type.Tag = ""
        Me.btnCommunication_Type.Text = "Add"
        Me.btnCommunication_Type.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCommunication_Type.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(305, 33)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 19)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "Contacts"
        '
        'lblCounty
        '
        Me.lblCounty.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCounty.AutoSize = True
        Me.lblCounty.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounty.ForeColor = System.Drawing.Color.Black
        Me.lblCounty.Location = New System.Drawing.Point(3, 65)
        Me.lblCounty.Name = "lblCounty"
        Me.lblCounty.Size = New System.Drawing.Size(48, 15)
        Me.lblCounty.TabIndex = 10
        Me.lblCounty.Text = "County"
        '
        'lblCountry
        '
        Me.lblCountry.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountry.ForeColor = System.Drawing.Color.Black
        Me.lblCountry.Location = New System.Drawing.Point(3, 205)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(53, 15)
        Me.lblCountry.TabIndex = 15
        Me.lblCountry.Text = "Country"
        '
        'lblFinance_Terms
        '
        Me.lblFinance_Terms.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFinance_Terms.AutoSize = True
        Me.lblFinance_Terms.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFinance_Terms.ForeColor = System.Drawing.Color.Black
        Me.lblFinance_Terms.Location = New System.Drawing.Point(3, 345)
        Me.lblFinance_Terms.Name = "lblFinance_Terms"
        Me.lblFinance_Terms.Size = New System.Drawing.Size(92, 15)
        Me.lblFinance_Terms.TabIndex = 11
        Me.lblFinance_Terms.Text = "Finance Terms"
        '
        'lblIndustry_Type
        '
        Me.lblIndustry_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblIndustry_Type.AutoSize = True
        Me.lblIndustry_Type.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIndustry_Type.ForeColor = System.Drawing.Color.Black
        Me.lblIndustry_Type.Location = New System.Drawing.Point(305, 65)
        Me.lblIndustry_Type.Name = "lblIndustry_Type"
        Me.lblIndustry_Type.Size = New System.Drawing.Size(85, 15)
        Me.lblIndustry_Type.TabIndex = 14
        Me.lblIndustry_Type.Text = "Industry Type"
        '
        'lblClassification
        '
        Me.lblClassification.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblClassification.AutoSize = True
        Me.lblClassification.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClassification.ForeColor = System.Drawing.Color.Black
        Me.lblClassification.Location = New System.Drawing.Point(305, 205)
        Me.lblClassification.Name = "lblClassification"
        Me.lblClassification.Size = New System.Drawing.Size(85, 15)
        Me.lblClassification.TabIndex = 20
        Me.lblClassification.Text = "Classification"
        '
        'lblCommunication_Type
        '
        Me.lblCommunication_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCommunication_Type.AutoSize = True
        Me.lblCommunication_Type.BackColor = System.Drawing.Color.White
        Me.lblCommunication_Type.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommunication_Type.ForeColor = System.Drawing.Color.Black
        Me.lblCommunication_Type.Location = New System.Drawing.Point(607, 65)
        Me.lblCommunication_Type.Name = "lblCommunication_Type"
        Me.lblCommunication_Type.Size = New System.Drawing.Size(128, 15)
        Me.lblCommunication_Type.TabIndex = 21
        Me.lblCommunication_Type.Text = "Communication Type"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.AutoSize = True
        Me.pnlContacts.SetColumnSpan(Me.Label1, 9)
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(199, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(485, 15)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Below are the lists of values for each drop-down field on Contacts and Contact No" &
    "tes"
        '
        'btnSaveContacts
        '
        Me.btnSaveContacts.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSaveContacts.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnSaveContacts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveContacts.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveContacts.ForeColor = System.Drawing.Color.Black
        Me.btnSaveContacts.Location = New System.Drawing.Point(634, 409)
        Me.btnSaveContacts.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveContacts.Name = "btnSaveContacts"
        Me.btnSaveContacts.Size = New System.Drawing.Size(142, 26)
        Me.btnSaveContacts.TabIndex = 32
        Me.btnSaveContacts.Tag = ""
        Me.btnSaveContacts.Text = "Save These Settings"
        Me.btnSaveContacts.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveContacts.UseVisualStyleBackColor = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.pnlAppraisals)
        Me.TabPage3.Location = New System.Drawing.Point(4, 24)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(932, 553)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Lists - Appraisals"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'pnlAppraisals
        '
        Me.pnlAppraisals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlAppraisals.BackColor = System.Drawing.Color.Transparent
        Me.pnlAppraisals.ColumnCount = 9
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlAppraisals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlAppraisals.Controls.Add(Me.btnAppraisals, 0, 7)
        Me.pnlAppraisals.Controls.Add(Me.btnSaveAppraisals, 8, 7)
        Me.pnlAppraisals.Controls.Add(Me.Label22, 0, 8)
        Me.pnlAppraisals.Controls.Add(Me.Appraisal_Status, 0, 3)
        Me.pnlAppraisals.Controls.Add(Me.btnAppraisal_Status, 1, 3)
        Me.pnlAppraisals.Controls.Add(Me.Item_Unit, 3, 3)
        Me.pnlAppraisals.Controls.Add(Me.btnItem_Unit, 4, 3)
        Me.pnlAppraisals.Controls.Add(Me.Label17, 0, 1)
        Me.pnlAppraisals.Controls.Add(Me.Item_Type, 3, 5)
        Me.pnlAppraisals.Controls.Add(Me.btnItem_Type, 4, 5)
        Me.pnlAppraisals.Controls.Add(Me.Label19, 3, 1)
        Me.pnlAppraisals.Controls.Add(Me.lblAppraisal_Status, 0, 2)
        Me.pnlAppraisals.Controls.Add(Me.lblItem_Unit, 3, 2)
        Me.pnlAppraisals.Controls.Add(Me.lblItem_Type, 3, 4)
        Me.pnlAppraisals.Controls.Add(Me.Label27, 0, 0)
        Me.pnlAppraisals.Controls.Add(Me.lblItem_Condition, 3, 6)
        Me.pnlAppraisals.Controls.Add(Me.Item_Condition, 3, 7)
        Me.pnlAppraisals.Controls.Add(Me.btnItem_Condition, 4, 7)
        Me.pnlAppraisals.Location = New System.Drawing.Point(32, 16)
        Me.pnlAppraisals.Name = "pnlAppraisals"
        Me.pnlAppraisals.RowCount = 9
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlAppraisals.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlAppraisals.Size = New System.Drawing.Size(880, 522)
        Me.pnlAppraisals.TabIndex = 0
        '
        'btnAppraisals
        '
        Me.btnAppraisals.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnAppraisals.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnAppraisals.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAppraisals.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAppraisals.ForeColor = System.Drawing.Color.Black
        Me.btnAppraisals.Location = New System.Drawing.Point(2, 409)
        Me.btnAppraisals.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAppraisals.Name = "btnAppraisals"
        Me.btnAppraisals.Size = New System.Drawing.Size(56, 26)
        Me.btnAppraisals.TabIndex = 7
        Me.btnAppraisals.Tag = ""
        Me.btnAppraisals.Text = "Colors"
        Me.btnAppraisals.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAppraisals.UseVisualStyleBackColor = False
        Me.btnAppraisals.Visible = False
        '
        'btnSaveAppraisals
        '
        Me.btnSaveAppraisals.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSaveAppraisals.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnSaveAppraisals.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAppraisals.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAppraisals.ForeColor = System.Drawing.Color.Black
        Me.btnSaveAppraisals.Location = New System.Drawing.Point(671, 409)
        Me.btnSaveAppraisals.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveAppraisals.Name = "btnSaveAppraisals"
        Me.btnSaveAppraisals.Size = New System.Drawing.Size(142, 26)
        Me.btnSaveAppraisals.TabIndex = 33
        Me.btnSaveAppraisals.Tag = ""
        Me.btnSaveAppraisals.Text = "Save These Settings"
        Me.btnSaveAppraisals.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveAppraisals.UseVisualStyleBackColor = False
        '
        'Label22
        '
        Me.Label22.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label22.AutoSize = True
        Me.pnlAppraisals.SetColumnSpan(Me.Label22, 9)
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Black
        Me.Label22.Location = New System.Drawing.Point(316, 493)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(248, 15)
        Me.Label22.TabIndex = 32
        Me.Label22.Text = "Double-click on an item in the list to delete it"
        '
        'Appraisal_Status
        '
        Me.Appraisal_Status.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Appraisal_Status.BackColor = System.Drawing.Color.White
        Me.Appraisal_Status.ForeColor = System.Drawing.Color.Black
        Me.Appraisal_Status.FormattingEnabled = True
        Me.Appraisal_Status.ItemHeight = 15
        Me.Appraisal_Status.Location = New System.Drawing.Point(3, 88)
        Me.Appraisal_Status.Name = "Appraisal_Status"
        Me.Appraisal_Status.Size = New System.Drawing.Size(196, 109)
        Me.Appraisal_Status.TabIndex = 1
        Me.Appraisal_Status.Tag = "Appraisals"
        '
        'btnAppraisal_Status
        '
        Me.btnAppraisal_Status.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnAppraisal_Status.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnAppraisal_Status.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAppraisal_Status.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAppraisal_Status.ForeColor = System.Drawing.Color.Black
        Me.btnAppraisal_Status.Location = New System.Drawing.Point(204, 129)
        Me.btnAppraisal_Status.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAppraisal_Status.Name = "btnAppraisal_Status"
        Me.btnAppraisal_Status.Size = New System.Drawing.Size(56, 26)
        Me.btnAppraisal_Status.TabIndex = 0
        Me.btnAppraisal_Status.Tag = ""
        Me.btnAppraisal_Status.Text = "Add"
        Me.btnAppraisal_Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAppraisal_Status.UseVisualStyleBackColor = False
        '
        'Item_Unit
        '
        Me.Item_Unit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Item_Unit.BackColor = System.Drawing.Color.White
        Me.Item_Unit.ForeColor = System.Drawing.Color.Black
        Me.Item_Unit.FormattingEnabled = True
        Me.Item_Unit.ItemHeight = 15
        Me.Item_Unit.Location = New System.Drawing.Point(305, 88)
        Me.Item_Unit.Name = "Item_Unit"
        Me.Item_Unit.Size = New System.Drawing.Size(196, 109)
        Me.Item_Unit.TabIndex = 3
        Me.Item_Unit.Tag = "Appraisal_Items"
        '
        'btnItem_Unit
        '
        Me.btnItem_Unit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnItem_Unit.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnItem_Unit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnItem_Unit.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnItem_Unit.ForeColor = System.Drawing.Color.Black
        Me.btnItem_Unit.Location = New System.Drawing.Point(506, 129)
        Me.btnItem_Unit.Margin = New System.Windows.Forms.Padding(2)
        Me.btnItem_Unit.Name = "btnItem_Unit"
        Me.btnItem_Unit.Size = New System.Drawing.Size(56, 26)
        Me.btnItem_Unit.TabIndex = 2
        Me.btnItem_Unit.Tag = ""
        Me.btnItem_Unit.Text = "Add"
        Me.btnItem_Unit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnItem_Unit.UseVisualStyleBackColor = False
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(3, 33)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(90, 19)
        Me.Label17.TabIndex = 12
        Me.Label17.Text = "Appraisals"
        '
        'Item_Type
        '
        Me.Item_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Item_Type.BackColor = System.Drawing.Color.White
        Me.Item_Type.ForeColor = System.Drawing.Color.Black
        Me.Item_Type.FormattingEnabled = True
        Me.Item_Type.ItemHeight = 15
        Me.Item_Type.Location = New System.Drawing.Point(305, 228)
        Me.Item_Type.Name = "Item_Type"
        Me.Item_Type.Size = New System.Drawing.Size(196, 109)
        Me.Item_Type.TabIndex = 5
        Me.Item_Type.Tag = "Appraisal_Items"
        '
        'btnItem_Type
        '
        Me.btnItem_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnItem_Type.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnItem_Type.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnItem_Type.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnItem_Type.ForeColor = System.Drawing.Color.Black
        Me.btnItem_Type.Location = New System.Drawing.Point(506, 269)
        Me.btnItem_Type.Margin = New System.Windows.Forms.Padding(2)
        Me.btnItem_Type.Name = "btnItem_Type"
        Me.btnItem_Type.Size = New System.Drawing.Size(56, 26)
        Me.btnItem_Type.TabIndex = 4
        Me.btnItem_Type.Tag = ""
        Me.btnItem_Type.Text = "Add"
        Me.btnItem_Type.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnItem_Type.UseVisualStyleBackColor = False
        '
        'Label19
        '
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(305, 33)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(126, 19)
        Me.Label19.TabIndex = 26
        Me.Label19.Text = "Appraisal Items"
        '
        'lblAppraisal_Status
        '
        Me.lblAppraisal_Status.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAppraisal_Status.AutoSize = True
        Me.lblAppraisal_Status.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppraisal_Status.ForeColor = System.Drawing.Color.Black
        Me.lblAppraisal_Status.Location = New System.Drawing.Point(3, 65)
        Me.lblAppraisal_Status.Name = "lblAppraisal_Status"
        Me.lblAppraisal_Status.Size = New System.Drawing.Size(102, 15)
        Me.lblAppraisal_Status.TabIndex = 10
        Me.lblAppraisal_Status.Text = "Appraisal Status"
        '
        'lblItem_Unit
        '
        Me.lblItem_Unit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblItem_Unit.AutoSize = True
        Me.lblItem_Unit.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItem_Unit.ForeColor = System.Drawing.Color.Black
        Me.lblItem_Unit.Location = New System.Drawing.Point(305, 65)
        Me.lblItem_Unit.Name = "lblItem_Unit"
        Me.lblItem_Unit.Size = New System.Drawing.Size(98, 15)
        Me.lblItem_Unit.TabIndex = 14
        Me.lblItem_Unit.Text = "Unit of Measure"
        '
        'lblItem_Type
        '
        Me.lblItem_Type.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblItem_Type.AutoSize = True
        Me.lblItem_Type.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItem_Type.ForeColor = System.Drawing.Color.Black
        Me.lblItem_Type.Location = New System.Drawing.Point(305, 205)
        Me.lblItem_Type.Name = "lblItem_Type"
        Me.lblItem_Type.Size = New System.Drawing.Size(63, 15)
        Me.lblItem_Type.TabIndex = 20
        Me.lblItem_Type.Text = "Item Type"
        '
        'Label27
        '
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label27.AutoSize = True
        Me.pnlAppraisals.SetColumnSpan(Me.Label27, 9)
        Me.Label27.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(188, 5)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(504, 15)
        Me.Label27.TabIndex = 29
        Me.Label27.Text = "Below are the lists of values for each drop-down field on Appraisals and Apprais" &
    "al Items"
        '
        'lblItem_Condition
        '
        Me.lblItem_Condition.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblItem_Condition.AutoSize = True
        Me.lblItem_Condition.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItem_Condition.ForeColor = System.Drawing.Color.Black
        Me.lblItem_Condition.Location = New System.Drawing.Point(305, 345)
        Me.lblItem_Condition.Name = "lblItem_Condition"
        Me.lblItem_Condition.Size = New System.Drawing.Size(61, 15)
        Me.lblItem_Condition.TabIndex = 21
        Me.lblItem_Condition.Text = "Condition"
        '
        'Item_Condition
        '
        Me.Item_Condition.BackColor = System.Drawing.Color.White
        Me.Item_Condition.ForeColor = System.Drawing.Color.Black
        Me.Item_Condition.FormattingEnabled = True
        Me.Item_Condition.ItemHeight = 15
        Me.Item_Condition.Location = New System.Drawing.Point(305, 368)
        Me.Item_Condition.Name = "Item_Condition"
        Me.Item_Condition.Size = New System.Drawing.Size(196, 109)
        Me.Item_Condition.TabIndex = 7
        Me.Item_Condition.Tag = "Appraisal_Items"
        '
        'btnItem_Condition
        '
        Me.btnItem_Condition.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnItem_Condition.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnItem_Condition.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnItem_Condition.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnItem_Condition.ForeColor = System.Drawing.Color.Black
        Me.btnItem_Condition.Location = New System.Drawing.Point(506, 409)
        Me.btnItem_Condition.Margin = New System.Windows.Forms.Padding(2)
        Me.btnItem_Condition.Name = "btnItem_Condition"
        Me.btnItem_Condition.Size = New System.Drawing.Size(56, 26)
        Me.btnItem_Condition.TabIndex = 6
        Me.btnItem_Condition.Tag = ""
        Me.btnItem_Condition.Text = "Add"
        Me.btnItem_Condition.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnItem_Condition.UseVisualStyleBackColor = False
        '
        'mnuLists
        '
        Me.mnuLists.BackColor = System.Drawing.Color.White
        Me.mnuLists.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.mnuLists.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miMoveUp, Me.miMoveDown, Me.sepList1, Me.miListCopy, Me.miListPaste})
        Me.mnuLists.Name = "mnuSales"
        Me.mnuLists.ShowImageMargin = False
        Me.mnuLists.ShowItemToolTips = False
        Me.mnuLists.Size = New System.Drawing.Size(190, 98)
        '
        'miMoveUp
        '
        Me.miMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.miMoveUp.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.miMoveUp.Name = "miMoveUp"
        Me.miMoveUp.Size = New System.Drawing.Size(189, 22)
        Me.miMoveUp.Text = "Move Up"
        '
        'miMoveDown
        '
        Me.miMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.miMoveDown.Name = "miMoveDown"
        Me.miMoveDown.Size = New System.Drawing.Size(189, 22)
        Me.miMoveDown.Text = "Move Down"
        '
        'sepList1
        '
        Me.sepList1.Name = "sepList1"
        Me.sepList1.Size = New System.Drawing.Size(186, 6)
        '
        'miListCopy
        '
        Me.miListCopy.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.miListCopy.Name = "miListCopy"
        Me.miListCopy.Size = New System.Drawing.Size(189, 22)
        Me.miListCopy.Text = "Copy List to Clipboard"
        '
        'miListPaste
        '
        Me.miListPaste.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.miListPaste.Name = "miListPaste"
        Me.miListPaste.Size = New System.Drawing.Size(189, 22)
        Me.miListPaste.Text = "Paste List from Clipboard"
        '
        'dlgSetup
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(964, 632)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 370)
        Me.Name = "dlgSetup"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Setup Wizard"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.pnlPreferences.ResumeLayout(False)
        Me.pnlPreferences.PerformLayout()
        Me.pnlSQLServer.ResumeLayout(False)
        Me.pnlSQLServer.PerformLayout()
        Me.pnlReports.ResumeLayout(False)
        Me.pnlReports.PerformLayout()
        Me.pnlImport.ResumeLayout(False)
        Me.pnlImport.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.pnlSupport.ResumeLayout(False)
        Me.pnlSupport.PerformLayout()
        Me.pnlSecurity.ResumeLayout(False)
        Me.pnlSecurity.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.pnlFormDesigner.ResumeLayout(False)
        Me.pnlFormDesigner.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.pnlContacts.ResumeLayout(False)
        Me.pnlContacts.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.pnlAppraisals.ResumeLayout(False)
        Me.pnlAppraisals.PerformLayout()
        Me.mnuLists.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
