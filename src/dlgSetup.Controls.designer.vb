Partial Class dlgSetup
    Inherits baseDlg

#Region " Windows Form Designer generated code "

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepCancel As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents pnlContacts As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents County As System.Windows.Forms.ListBox
    Friend WithEvents lblCounty As System.Windows.Forms.Label
    Friend WithEvents btnCounty As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblIndustry_Type As System.Windows.Forms.Label
    Friend WithEvents Industry_Type As System.Windows.Forms.ListBox
    Friend WithEvents btnIndustry_Type As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents Country As System.Windows.Forms.ListBox
    Friend WithEvents btnCountry As System.Windows.Forms.Button
    Friend WithEvents lblFinance_Terms As System.Windows.Forms.Label
    Friend WithEvents Finance_Terms As System.Windows.Forms.ListBox
    Friend WithEvents btnFinance_Terms As System.Windows.Forms.Button
    Friend WithEvents lblClassification As System.Windows.Forms.Label
    Friend WithEvents lblCommunication_Type As System.Windows.Forms.Label
    Friend WithEvents btnClassification As System.Windows.Forms.Button
    Friend WithEvents btnCommunication_Type As System.Windows.Forms.Button
    Friend WithEvents Classification As System.Windows.Forms.ListBox
    Friend WithEvents Communication_Type As System.Windows.Forms.ListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlAppraisals As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Appraisal_Status As System.Windows.Forms.ListBox
    Friend WithEvents btnAppraisal_Status As System.Windows.Forms.Button
    Friend WithEvents Item_Unit As System.Windows.Forms.ListBox
    Friend WithEvents btnItem_Unit As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Item_Type As System.Windows.Forms.ListBox
    Friend WithEvents btnItem_Type As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents lblAppraisal_Status As System.Windows.Forms.Label
    Friend WithEvents lblItem_Unit As System.Windows.Forms.Label
    Friend WithEvents lblItem_Type As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents lblItem_Condition As System.Windows.Forms.Label
    Friend WithEvents Item_Condition As System.Windows.Forms.ListBox
    Friend WithEvents btnItem_Condition As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents pnlImport As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents cboVersion As ComboBox
    Friend WithEvents lstVersion As ListBox
    Friend WithEvents Label31 As Label
    Friend WithEvents btnVersion As Button
    Friend WithEvents Label32 As Label
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents btnVersionBrowse As Button
    Friend WithEvents txtVersion As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents btnReportSettings As Button
    Friend WithEvents pnlSecurity As TableLayoutPanel
    Friend WithEvents lblSupport As Label
    Friend WithEvents lblWebAddress As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents chkSecurityEnable As CheckBox

#End Region

End Class
