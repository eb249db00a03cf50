''' <summary>
''' The preferences dialog: form back colour and grid selection colour (section "Preferences",
''' ARGB integers), and backing up the database on close to a folder and/or to the cloud folder
''' (section "Backup": "BackupToFolder"/"BackupToCloud" "Yes"/"No", "BackupFolder", "CloudFolder").
''' </summary>
Friend Class dlgPrefs
    Inherits baseDlg

    ''' <summary>
    ''' The tabs are docked at the top with a height of 190. That leaves the strip below, from y 202
    ''' in the 240-high client area, for OK and Cancel.
    ''' </summary>
    Friend tabPrefs As New TabControl With {.Dock = DockStyle.Top, .Height = 190}
    Friend tabColors As New TabPage("Colors")
    Friend tabBackup As New TabPage("Backup")
    ''' <summary>
    ''' The colour buttons are flat so their BackColor shows as a swatch of the chosen colour.
    ''' </summary>
    Friend WithEvents btnFormColor As New Button With {.Text = "Form Background", .FlatStyle = FlatStyle.Flat}
    Friend WithEvents btnGridColor As New Button With {.Text = "Grid Selection", .FlatStyle = FlatStyle.Flat}
    Friend chkBackupFolder As New CheckBox With {.Text = "Back up the database to this folder on close"}
    Friend txtBackupFolder As New TextBox
    Friend WithEvents btnBackupFolder As New Button With {.Text = "..."}
    Friend chkBackupCloud As New CheckBox With {.Text = "Back up the database to the cloud folder on close"}
    Friend txtCloudFolder As New TextBox
    Friend WithEvents btnCloudFolder As New Button With {.Text = "..."}
    Friend WithEvents btnOK As New Button With {.Text = "OK", .BackColor = SystemColors.Control}
    ''' <summary>
    ''' Cancel closes through its DialogResult and has no handler, so nothing is saved. Only
    ''' btnOK_Click calls SavePreferences.
    ''' </summary>
    Friend btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .BackColor = SystemColors.Control}

    Public Sub New()
        MyBase.New()
        Me.Text = "Preferences"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(460, 240)
        btnFormColor.SetBounds(20, 25, 180, 40)
        btnGridColor.SetBounds(230, 25, 180, 40)
        tabColors.Controls.AddRange(New Control() {btnFormColor, btnGridColor})
        chkBackupFolder.SetBounds(10, 10, 420, 22)
        txtBackupFolder.SetBounds(28, 35, 370, 22)
        btnBackupFolder.SetBounds(402, 34, 30, 24)
        chkBackupCloud.SetBounds(10, 75, 420, 22)
        txtCloudFolder.SetBounds(28, 100, 370, 22)
        btnCloudFolder.SetBounds(402, 99, 30, 24)
        tabBackup.Controls.AddRange(New Control() {chkBackupFolder, txtBackupFolder, btnBackupFolder, chkBackupCloud, txtCloudFolder, btnCloudFolder})
        tabPrefs.TabPages.AddRange(New TabPage() {tabColors, tabBackup})
        btnOK.SetBounds(280, 202, 80, 28)
        btnCancel.SetBounds(368, 202, 80, 28)
        Me.Controls.AddRange(New Control() {tabPrefs, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>Fills the controls from the saved preferences; showBackup brings the backup tab to the front.</summary>
    Friend Sub LoadPreferences(ByVal showBackup As Boolean)
        Try
            _backcolorDark = gPrefs.PrefFormBackColor
            Me.BackColor = _backcolorDark
            ' The two buttons' BackColor values are the only place the edited colours are held.
            ' SavePreferences reads them back from there.
            btnFormColor.BackColor = gPrefs.PrefFormBackColor
            btnGridColor.BackColor = gPrefs.PrefGridSelectionColor
            ' Any stored value other than "Yes", including an empty or missing one, leaves the box
            ' unchecked.
            chkBackupFolder.Checked = (gPrefs.UserPrefRead("Backup", "BackupToFolder") = "Yes")
            chkBackupCloud.Checked = (gPrefs.UserPrefRead("Backup", "BackupToCloud") = "Yes")
            txtBackupFolder.Text = mData.BackupFolder(False)
            txtCloudFolder.Text = mData.BackupFolder(True)
            ' An empty backup folder is shown as a "Backup" folder under the application data
            ' folder. An empty cloud folder stays empty.
            If txtBackupFolder.Text.Length = 0 Then txtBackupFolder.Text = System.IO.Path.Combine(gPrefs.AppDataFolder(), "Backup")
            ' Without showBackup the Colors tab, the first page, stays in front.
            If showBackup Then tabPrefs.SelectedTab = tabBackup
            _isLoaded = True
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>Saves the controls' values to the preferences.</summary>
    Friend Sub SavePreferences()
        Try
            ' ToArgb gives a signed Int32, stored as decimal text. For example, opaque white is -1
            ' and opaque pure red (FFFF0000) is -65536.
            gPrefs.UserPrefSave("Preferences", "FormBackColor", btnFormColor.BackColor.ToArgb.ToString)
            gPrefs.UserPrefSave("Preferences", "GridSelectionColor", btnGridColor.BackColor.ToArgb.ToString)
            ' Written as "Yes"/"No", the same values LoadPreferences compares against.
            gPrefs.UserPrefSave("Backup", "BackupToFolder", If(chkBackupFolder.Checked, "Yes", "No"))
            gPrefs.UserPrefSave("Backup", "BackupToCloud", If(chkBackupCloud.Checked, "Yes", "No"))
            ' The folder is saved trimmed. An emptied folder is saved as empty, and the next load
            ' shows the default Backup folder again.
            gPrefs.UserPrefSave("Backup", "BackupFolder", txtBackupFolder.Text.Trim)
            gPrefs.UserPrefSave("Backup", "CloudFolder", txtCloudFolder.Text.Trim)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub btnColor_Click(sender As Object, e As EventArgs) Handles btnFormColor.Click, btnGridColor.Click
        ' One handler serves both colour buttons. The sender tells which button's colour is being
        ' edited.
        Dim btn As Button = CType(sender, Button)
        ' The colour returned by gDialogs.ShowColorDialog, which starts from the button's current
        ' colour, becomes the button's new colour.
        btn.BackColor = gDialogs.ShowColorDialog(btn.BackColor, True)
    End Sub

    Private Sub btnFolder_Click(sender As Object, e As EventArgs) Handles btnBackupFolder.Click, btnCloudFolder.Click
        ' Any sender other than btnBackupFolder edits the cloud folder box.
        Dim txt As TextBox = If(sender Is btnBackupFolder, txtBackupFolder, txtCloudFolder)
        ' The folder browser opens at the folder already typed. Using disposes the dialog after it
        ' closes.
        Using dlg As New FolderBrowserDialog With {.SelectedPath = txt.Text}
            If dlg.ShowDialog = DialogResult.OK Then txt.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Saving happens before the dialog closes. A save error is logged inside SavePreferences,
        ' and the dialog still closes with OK.
        SavePreferences()
        _isClosing = True
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
