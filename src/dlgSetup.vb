' Declares the controls and working state of a setup dialog that derives from baseDlg, with the
' designer-generated half of the partial class holding the widget fields. The controls include
' table layout panels, buttons, labels, a check box, a tab page, a combo box and a ctrlCustomOpts
' instance. A context menu offers copy, paste, move-up and move-down commands. Separate private
' fields hold list state and four groups of three string arrays each.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dlgSetup
    Inherits baseDlg

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents, so handlers elsewhere in the class can attach through Handles clauses,
    ''' and assigning a new instance to one of these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents chkSecurityWinLogin As System.Windows.Forms.CheckBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents pnlSupport As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnSecurity As System.Windows.Forms.Button
    Friend WithEvents pnlReports As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnSaveContacts As System.Windows.Forms.Button
    Friend WithEvents btnSaveAppraisals As System.Windows.Forms.Button
    Friend WithEvents pnlSQLServer As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents btnSQLServer As System.Windows.Forms.Button
    Friend WithEvents pnlPreferences As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnPrefs As System.Windows.Forms.Button
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents pnlFormDesigner As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblChg1 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CtrlCustomOpts1 As baseCode8.ctrlCustomOpts
    Friend WithEvents cboFormName As System.Windows.Forms.ComboBox
    Friend WithEvents lblChg2 As System.Windows.Forms.Label
    Friend WithEvents lblChg3 As System.Windows.Forms.Label
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents lblFormTitle As System.Windows.Forms.Label
    Friend WithEvents btnClearSettings As System.Windows.Forms.Button
    Friend WithEvents btnAppraisals As System.Windows.Forms.Button
    Friend WithEvents btnContacts As System.Windows.Forms.Button
    ''' <summary>
    ''' The four menu items share this one strip, so whatever handles them has to find out from
    ''' other state which list the command applies to.
    ''' </summary>
    Friend WithEvents mnuLists As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miListCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepList1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miListPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miMoveDown As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' These fields start as Nothing, so any use before assignment raises a NullReferenceException;
    ''' _selectedList refers to an existing ListBox rather than owning one.
    ''' </summary>
    Private _listTables As List(Of String)
    Private _selectedList As ListBox
    Private _listItems As List(Of String)

    ''' <summary>
    ''' Each group has field, label and visible arrays; nothing here checks that a group's three
    ''' arrays have matching lengths.
    ''' </summary>
    Private _contactFields As String()
    Private _contactLabels As String()
    Private _contactVisible As String()

    Private _contactNotesFields As String()
    Private _contactNotesLabels As String()
    Private _contactNotesVisible As String()

    Private _appraisalFields As String()
    Private _appraisalLabels As String()
    Private _appraisalVisible As String()

    Private _appraisalItmsFields As String()
    Private _appraisalItmsLabels As String()
    Private _appraisalItmsVisible As String()

End Class
