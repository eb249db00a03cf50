' Main launcher form: on opening it hides itself, logs in or lets the user pick a database, then
' fills in the version, database path, license notice and permission-based buttons before showing
' itself again. Buttons lead to table pages, preferences, the support site, the setup wizard and a
' features dialog. The features dialog is created lazily and tracked by _featuresLoaded, so
' SetSecurity and the closing handler can reach it. Closing saves the sticky note and runs
' whichever backups are switched on. Ctrl followed by Space resets window placement.
Imports System.IO

Friend Class fMain
    Inherits baseMain

    'loads into a new form of datatype dlgFeatures on request
    Private _dlgFeatures As dlgFeatures = Nothing
    ''' <summary>
    ''' Set True by the first Utilities click and never reset in this class.
    ''' </summary>
    Friend _featuresLoaded As Boolean = False

#Region "Form Methods"

    Friend Overrides Sub OpenPage()
        ' The form stays hidden while its labels and buttons are rebuilt and is shown only at the
        ' end; an exception skips the remaining steps, including Show and _isLoaded, and is sent
        ' to the error log.
        Try
            Me.Hide()
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            _isLoggedIn = ApplicationOpen()
            _curDatabase = CurrentDatabase

            ' Offers the database list only when ApplicationOpen did not log the user in.
            If Not _isLoggedIn Then
                OpenDBFromList()
            End If

            lblVersion.Text = VersionBuild(True)
            ' Reads CurrentDatabase again rather than _curDatabase, so a database picked from the
            ' list is the one displayed.
            ShowCurrentPath(CurrentDatabase)
            SetSecurity()
            RegisterLicenseShowMenu()

            Me.TopMost = False
            LocateMe(Me, False, "", False, False)
            Me.BringToFront()
            Me.Show()
            _isLoaded = True

        Catch ex As Exception
            WriteErrorLog("OpenPage Failed:" & vbCrLf & ex.Message, ex.ToString, True)
        End Try
    End Sub

    Friend Overrides Sub ShowLoginName(loginName As String)
        lblLogin.Text = "Logged In As " & loginName
    End Sub

    Private Sub btnRegisterLicense_Click(sender As System.Object, e As System.EventArgs) Handles btnRegisterLicense.Click
        RegisterLicense()
        RegisterLicenseShowMenu()
    End Sub

    ''' <summary>
    ''' The license label and register button start hidden and are shown only for a trial with days
    ''' left or an expired trial. A trial with 0 or fewer days enters the first branch, skips the
    ''' inner block and never reaches the ElseIf, so nothing is shown. For example, 5 days gives
    ''' "TRIAL VERSION" and "5 Days Remaining" on two lines.
    ''' </summary>
    Friend Sub RegisterLicenseShowMenu()

        Dim showRegister As Boolean = False

        Try
            lblLicense.Visible = False

            If IsTrialVersion Then
                Dim daysRemaining As Integer = TrialDaysRemaining
                If daysRemaining > 0 Then
                    lblLicense.Text = "TRIAL VERSION" & vbCrLf & daysRemaining.ToString & " Days Remaining"
                    lblLicense.Visible = True
                    showRegister = True
                End If
            ElseIf IsExpiredVersion Then
                lblLicense.Text = "TRIAL VERSION" & vbCrLf & "Is Expired"
                lblLicense.Visible = True
                showRegister = True
            End If

            btnRegisterLicense.Visible = showRegister

            ' The title is rebuilt on every call, so it also refreshes after registering from the
            ' button.
            Me.Text = AppTitleCustom & " - " & VersionBuild(True)

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub

    Friend Overrides Sub OpenCustomSettings()
        OpenTablePage(_tblSysLkups, False)
    End Sub

    Friend Sub ShowCurrentPath(currentPath As String)
        On Error Resume Next

        lblDB.Cursor = Cursors.Default
        ' An empty path shows NO_DB_CONNECTION and disables the wizard; btnSetupWizard_Click tests
        ' that same label text.
        If currentPath.Length > 0 Then
            ' A trailing backslash is trimmed, so "C:\Data\" is displayed as "C:\Data".
            If currentPath.EndsWith("\") = True Then
                currentPath = currentPath.TrimEnd("\"c)
            End If

            ' A hand cursor marks a file-based database whose folder can be opened by clicking;
            ' SQL types keep the default cursor.
            Select Case CurrentDatabaseType
                Case FileTypeSQL, FileTypeSQLEXP
                    lblDB.Cursor = Cursors.Default
                Case Else
                    lblDB.Cursor = Cursors.Hand
            End Select

            lblDB.Text = currentPath
            btnSetupWizard.Enabled = True
        Else
            lblDB.Text = NO_DB_CONNECTION
            btnSetupWizard.Enabled = False
        End If
    End Sub

    Private Sub lblDB_Click(sender As Object, e As System.EventArgs) Handles lblDB.Click
        On Error Resume Next
        ' The cursor set by ShowCurrentPath acts as the flag for whether the path is a folder on
        ' disk.
        If lblDB.Cursor = Cursors.Hand Then
            Dim path As String = CurrentDatabase

            ' For "C:\Data\file" this gives "C:\Data", which becomes "C:\Data\" before the
            ' existence check and launch.
            Dim localPath As String = System.IO.Path.GetDirectoryName(path)
            If localPath.Length > 0 Then
                If localPath.EndsWith("\") = False Then
                    localPath &= "\"
                End If

                If System.IO.Directory.Exists(localPath) = True Then
                    LaunchFile(localPath, 0, False)
                End If
            End If
        End If
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click, picClose.Click
        On Error Resume Next
        ' ApplicationClose can veto closing by returning False.
        If ApplicationClose() Then
            Me.Close()
        End If
    End Sub

    Private Sub fMain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        On Error Resume Next
        ' On Error Resume Next lets each later step run even if an earlier one fails. The folder
        ' and cloud backups are separate flags, so both can run.
        CtrlMainNote1.SaveStickyNote()

        If _backupToFolder = True Then
            BackupDatabase(False, False)
        End If

        If _backupToCloud = True Then
            BackupDatabase(True, False)
        End If

        ' The features dialog is closed only if it was ever created.
        If _featuresLoaded = True Then
            _dlgFeatures.Close()
        End If
    End Sub

    Private Sub Me_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseDown, lblVersion.MouseDown
        FormMouseDown(sender, e)
    End Sub

    Private Sub Me_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseUp, lblVersion.MouseUp
        FormMouseUp(sender, e)
    End Sub

    Private Sub Me_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseMove, lblVersion.MouseMove
        FormMouseMove(sender, e)
    End Sub

    Private Sub picMinimize_Click(sender As Object, e As System.EventArgs) Handles picMinimize.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnSetupWizard_Click(sender As System.Object, e As System.EventArgs) Handles btnSetupWizard.Click

        Dim dlg As dlgSetup = New dlgSetup

        Try
            ' Connection state is judged from the label text set by ShowCurrentPath.
            If lblDB.Text <> NO_DB_CONNECTION Then
                ' Open application objects are closed before the wizard runs; preferences are
                ' refreshed only when the wizard reports success.
                CloseAllAppObjects(False)
                If dlg.ShowSetupWizard() Then
                    PreferencesUpdated()
                End If
            Else
                Dim message As String = "You are not connected to a database.  Please open a database by clicking on 'Utilities >> Open Database, or create a NEW database (Utilities >> New Database), then open the Setup Wizard to customize it."
                MessageBox.Show(message, NO_DB_CONNECTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        Finally
            dlg = Nothing
        End Try
    End Sub
#End Region

#Region "Security Methods"

    Friend Overrides Sub SetSecurity()
        Dim securityExceptions As String = "btnUtilities|btnGuides|btnPrefs|btnClose"
        Dim hasAccess As Boolean = False
        Dim buttonModifier As Integer = 0

        Try
            ' While a debugger is attached, the enterprise, replication and listener license flags
            ' are forced on.
            If System.Diagnostics.Debugger.IsAttached Then
                LicenseIsEnterprise = True
                LicenseHasReplication = True
                LicenseEnableListener = True
            End If
            SetBaseSecurity(securityExceptions)

            'start off w/ all tabs disabled
            btnAppraisals.Enabled = False
            btnContacts.Enabled = False

            ' The wizard is visible only to admins, yet it is enabled for any logged-in user
            ' further down.
            btnSetupWizard.Visible = False

            ' Admins get every table button; other users get each button from their access to that
            ' table. A user who is not logged in keeps both disabled.
            If _isLoggedIn Then
                If _userIsAdmin Then
                    btnContacts.Enabled = True
                    btnAppraisals.Enabled = True
                    btnSetupWizard.Visible = True
                Else
                    hasAccess = UserAccessByTable(False, False, True, _tblContacts, "")
                    btnContacts.Enabled = hasAccess

                    hasAccess = UserAccessByTable(False, False, True, _tblAppraisals, "")
                    btnAppraisals.Enabled = hasAccess
                End If
            End If

            CtrlMainNote1.InitializeControl()

            ' An open features dialog is refreshed so its options follow the new permissions.
            If _featuresLoaded = True Then
                _dlgFeatures.EnableDisableOptions()
            End If

            btnSetupWizard.Enabled = _isLoggedIn
        Catch ex As Exception
            WriteErrorLog("SetSecurity Failed:" & vbCrLf & ex.Message, ex.ToString, False)
        End Try
    End Sub
#End Region

#Region "Button Events"

    Private Sub btnPrefs_MouseEnter(sender As Object, e As System.EventArgs) Handles btnPrefs.MouseEnter, btnUtilities.MouseEnter, btnGuides.MouseEnter, btnSetupWizard.MouseEnter
        ' The cast requires every listed sender to be a Label. The replaced font is disposed only
        ' after the new one is assigned.
        Dim lbl As Label = CType(sender, Label)
        Dim oldFont As Font = lbl.Font
        lbl.Font = New Font(lbl.Font.Name, 9, FontStyle.Bold Or FontStyle.Italic)
        oldFont.Dispose()
    End Sub

    Private Sub btnPrefs_MouseLeave(sender As Object, e As System.EventArgs) Handles btnPrefs.MouseLeave, btnUtilities.MouseLeave, btnGuides.MouseLeave, btnSetupWizard.MouseLeave
        Dim lbl As Label = CType(sender, Label)
        Dim oldFont As Font = lbl.Font
        lbl.Font = New Font(lbl.Font.Name, 9, FontStyle.Italic)
        oldFont.Dispose()
    End Sub

    Private Sub btnUtilities_Click(sender As Object, e As System.EventArgs) Handles btnUtilities.Click
        ' The first click creates and shows the dialog, and later clicks only bring it forward.
        If _featuresLoaded = False Then
            _dlgFeatures = New dlgFeatures
            _dlgFeatures.ShowFeatures()
        Else
            _dlgFeatures.BringToFront()
        End If

        _featuresLoaded = True
    End Sub

    Private Sub btnGuides_Click(sender As Object, e As System.EventArgs) Handles btnGuides.Click
        OpenWebSite(AppSupportAddress)
    End Sub

    Private Sub btnPrefs_Click(sender As Object, e As System.EventArgs) Handles btnPrefs.Click
        ShowPreferences(False)
    End Sub

    ''' <summary>
    ''' shows user preferences dialog
    ''' </summary>
    ''' <param name="showBackup">tells form to bring the backup section to the front</param>
    Private Sub ShowPreferences(ByVal showBackup As Boolean)
        Dim prevState As Boolean = Me.TopMost

        Try
            ' TopMost is cleared so the preferences dialog can appear above this form, then put
            ' back afterwards.
            Me.TopMost = False
            ' show preferences
            gPrefs.ShowPreferences(showBackup)
            PreferencesUpdated()

            Me.TopMost = prevState
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub
#End Region

#Region "Form Table Link Events"

    Private Sub btnContacts_Click(sender As Object, e As System.EventArgs) Handles btnContacts.Click
        OpenTablePage(_tblContacts, False)
    End Sub

    Private Sub btnAppraisals_Click(sender As Object, e As System.EventArgs) Handles btnAppraisals.Click
        OpenTablePage(_tblAppraisals, False)
    End Sub
#End Region

#Region "Menu Custom Events"

    ''' <summary>
    ''' Remembers that the most recent key pressed was Control.
    ''' </summary>
    Private _ctrlKey As Boolean = False

    ''' <summary>
    ''' used to reset window placement
    ''' </summary>
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lblTitle.KeyDown, Me.KeyDown
        On Error Resume Next

        ' Control sets the flag and any other key clears it, so only Space pressed straight after
        ' Control moves the windows home.
        If e.KeyCode = Windows.Forms.Keys.ControlKey Then
            _ctrlKey = True
        Else
            If e.KeyCode = System.Windows.Forms.Keys.Space Then
                If _ctrlKey Then 'i.e. ctrl-space is pressed
                    MoveWindowsHome()
                End If
            End If
            _ctrlKey = False
        End If
    End Sub

    Private Sub CtrlMainNote1__BackDoorOpen() Handles CtrlMainNote1._BackDoorOpen
        On Error Resume Next
        ' Only admins switch on SupportAdminIsLoggedIn; the event is ignored for other users.
        If _userIsAdmin = True Then
            'open admin menu from notes

            SupportAdminIsLoggedIn = True
        End If
    End Sub

#End Region

End Class
