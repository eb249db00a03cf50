' Hosts the general page of the setup dialog. ShowSetupWizard builds the table list and form
' selector, loads each table's custom settings and then the general settings, clears every change
' flag, and shows the dialog modally, saving its position on close. The click handlers open
' preferences, security, server info, report settings, the web site and a support email. The
' version combo sets _versionToRun, which picks the table mappings listed and the file-type order
' offered when browsing. The conversion button is enabled only when a version is chosen and a path
' is entered.
Partial Class dlgSetup
    Inherits baseDlg

    Friend Function ShowSetupWizard() As Boolean
        Dim status As Boolean = False
        Try
            _backcolorDark = gPrefs.PrefFormBackColor
            _isClosing = False
            ' _listTables holds the four table names while the dialog is open; the Finally block
            ' sets it back to Nothing.
            _listTables = New List(Of String)
            _listTables.Add(_contactsTblName)
            _listTables.Add(_contactNotesTblName)
            _listTables.Add(_appraisalsTblName)
            _listTables.Add(_appraisalItmsTblName)
            Me.ShowInTaskbar = True
            Me.Icon = fMain.Icon
            With Me.cboFormName
                .Items.Clear()
                .Sorted = False
                .Items.Add("Contacts Form")
                .Items.Add("Contact Notes Form")
                .Items.Add("Appraisals Form")
                .Items.Add("Appraisal Items Form")
                .Text = "Contacts Form"
            End With

            ' All four tables' custom settings and the general settings are read before the change
            ' flags are cleared, so change events raised while loading leave no flag set.
            ReadCustomSettings(_contactNotesTblName, "")
            ReadCustomSettings(_appraisalsTblName, "")
            ReadCustomSettings(_appraisalItmsTblName, "")
            ReadCustomSettings(_contactsTblName, "")

            ShowHelpText()

            ReadSettings()
            UpdateUIIsChanged(False)
            _generalChanged = False
            _contactsChanged = False
            _contactNotesChanged = False
            _appraisalsChanged = False
            _appraisalItmsChanged = False

            gForms.LocateMe(Me, False, "", False, False)
            _isLoaded = True

            ' ShowDialog blocks until the dialog closes. Only an OK result returns True; an
            ' exception is logged and returns False.
            If Me.ShowDialog = Windows.Forms.DialogResult.OK Then
                status = True
            End If

            gForms.LocateMeSave(Me, "")

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            ' The per-table field, label and visibility arrays are released whether or not an
            ' exception occurred, so the next call does not reuse them.
            _appraisalFields = Nothing
            _appraisalLabels = Nothing
            _appraisalVisible = Nothing
            _appraisalItmsFields = Nothing
            _appraisalItmsLabels = Nothing
            _appraisalItmsVisible = Nothing
            _contactNotesFields = Nothing
            _contactNotesLabels = Nothing
            _contactNotesVisible = Nothing
            _contactFields = Nothing
            _contactLabels = Nothing
            _contactVisible = Nothing
            _listTables = Nothing
        End Try

        Return status
    End Function

    Private Sub lblWebAddress_Click(sender As Object, e As EventArgs) Handles lblWebAddress.Click
        OpenWebSite(gApp.AppWebAddress)
    End Sub

    Private Sub lblSupport_Click(sender As Object, e As EventArgs) Handles lblSupport.Click
        RequestSendEmail(gApp.AppEmailAddress, My.Application.Info.AssemblyName & " Request for Information", "", True)
    End Sub

    Private Sub btnReportSettings_Click(sender As Object, e As EventArgs) Handles btnReportSettings.Click
        ShowCustomReportSettings()
    End Sub

    Private Sub btnSecurity_Click(sender As Object, e As EventArgs) Handles btnSecurity.Click
        OpenNextPage(gBase._tblSysSecurity, "", False, "")
    End Sub

    Private Sub btnSQLServer_Click(sender As Object, e As EventArgs) Handles btnSQLServer.Click
        ' Any error raised by the server prompt is ignored.
        On Error Resume Next
        PromptUserToUpdateServerInfo(False)
    End Sub

    Private Sub btnPrefs_Click(sender As Object, e As EventArgs) Handles btnPrefs.Click
        On Error Resume Next
        gPrefs.ShowPreferences(True)
    End Sub

    Private Sub SecurityCheckboxes_CheckedChanged(sender As Object, e As EventArgs) Handles chkSecurityEnable.CheckedChanged, chkSecurityWinLogin.CheckedChanged
        On Error Resume Next
        ' The security button and the Windows-login box follow the enable box. Unchecking enable
        ' also clears Windows-login, which raises this same handler again and sets the same state.
        Me.btnSecurity.Enabled = chkSecurityEnable.Checked
        Me.chkSecurityWinLogin.Enabled = chkSecurityEnable.Checked
        If Not chkSecurityEnable.Checked Then
            chkSecurityWinLogin.Checked = False
        End If
        _generalChanged = True
        EnableDisableButtons()
    End Sub

    Private Sub btnClearSettings_Click(sender As Object, e As EventArgs) Handles btnClearSettings.Click
        ' The help text is refreshed only when ClearCustomOptions returns True.
        If ClearCustomOptions() Then
            ShowHelpText()
        End If
    End Sub

    Private Sub cboVersion_DropDownClosed(sender As Object, e As EventArgs) Handles cboVersion.DropDownClosed
        Dim versionText As String = cboVersion.Text
        ' Checked in the order 5, 6, 7, and the first digit found wins. Text containing none of
        ' them gives 0, which empties the list and disables btnVersion.
        If versionText.Contains("5") Then
            _versionToRun = 5
        ElseIf versionText.Contains("6") Then
            _versionToRun = 6
        ElseIf versionText.Contains("7") Then
            _versionToRun = 7
        Else
            _versionToRun = 0
        End If
        FillVersionList()
    End Sub
    Private Sub FillVersionList()
        Try
            Me.lstVersion.Items.Clear()
            Me.lstVersion.Sorted = False
            ' Version 5 lists four mappings, including Address Book to Contacts. Versions 6 and 7
            ' share the same six mappings.
            Select Case _versionToRun
                Case 5
                    Me.lstVersion.Items.Add("Address Book   >>   Contacts")
                    Me.lstVersion.Items.Add("Appraisals   >>   Appraisals")
                    Me.lstVersion.Items.Add("Appraisal Items  >>  Appraisal Items")
                    Me.lstVersion.Items.Add("File Attachments  >>  System_Attachments")
                Case 6, 7
                    Me.lstVersion.Items.Add("Contacts   >>   Contacts")
                    Me.lstVersion.Items.Add("Contact Notes   >>   Contact Notes")
                    Me.lstVersion.Items.Add("Appraisals   >>   Appraisals")
                    Me.lstVersion.Items.Add("Appraisal Items  >>  Appraisal Items")
                    Me.lstVersion.Items.Add("System Notes  >>  System_Notes")
                    Me.lstVersion.Items.Add("System Attachments  >>  System_Attachments")
                Case Else
            End Select

            ' Both conditions are required. For example, version 6 with an empty path leaves the
            ' button disabled.
            Me.btnVersion.Enabled = _versionToRun > 0 And Me.txtVersion.Text.Length > 0
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub btnVersionBrowse_Click(sender As Object, e As EventArgs) Handles btnVersionBrowse.Click
        On Error Resume Next
        Dim startPath As String = Me.txtVersion.Text
        ' Version 5 lists .mdb first. Any other value, including 0, lists .sdb first.
        Dim patterns As String = ".mdb|.sdb"
        If _versionToRun <> 5 Then
            patterns = ".sdb|.mdb"
        End If
        Dim chosenPath As String = gDialogs.ShowOpenDialog("Select A Database", patterns, startPath, False)
        ' An empty result, such as a cancelled dialog, keeps the existing path.
        If chosenPath.Length > 0 Then
            txtVersion.Text = chosenPath
        End If
        ' Uses the same enabling rule as FillVersionList, so a newly chosen path can enable
        ' conversion without reselecting the version.
        Me.btnVersion.Enabled = _versionToRun > 0 And Me.txtVersion.Text.Length > 0
    End Sub

    Private Sub btnVersion_Click(sender As Object, e As EventArgs) Handles btnVersion.Click
        StartConversionImport()
    End Sub

End Class
