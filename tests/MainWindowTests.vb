''' <summary>The main window: login and security, licence label, sticky note, preferences, links.</summary>
Public Class MainWindowTests

    ''' <summary>A new database with security on and one user, made current.</summary>
    Private Shared Function NewSecureDb(ByVal user As String, ByVal pwd As String, ByVal isAdmin As String, ByVal rights As String) As String
        ' Each call gets a fresh data folder, so the fixed file name cannot clash with an earlier
        ' test.
        Dim path As String = System.IO.Path.Combine(TestDb.NewDataFolder(), "secure.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        mData.SetCurrentDatabase(path)
        ' This is saved as a setting of the database just made current, before the user row is
        ' added.
        gBase.SaveSystemSetting("NetBIOS", "Yes")
        ' The inserted user is active and not deleted. Table_Rights names the tables a non-admin
        ' may open, as the rights test shows with "Contacts".
        gData.ExecuteUpdateQuery(mData.CurrentConnectionString, "INSERT INTO System_Security (KeyID, IsActive, IsDeleted, User_Name, User_Password, Is_Admin, Table_Rights) VALUES (@k, 'Yes', 'No', @u, @p, @a, @r)",
                                 False, False, New Dictionary(Of String, Object) From {{"@k", mData.CreateUniqueID()}, {"@u", user}, {"@p", pwd}, {"@a", isAdmin}, {"@r", rights}})
        Return path
    End Function

    ''' <summary>Raises a control's Click as a mouse click would.</summary>
    Private Shared Sub ClickOn(ByVal ctrl As Control)
        ' PerformClick raises Click only for a control that can be selected, and these forms are
        ' never shown. Invoking the protected OnClick by reflection raises it anyway.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctrl, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub LoginDialogRefusesWrongPasswordThenAccepts()
        NewSecureDb("clerk", "s3cret", "No", "Contacts")
        ' No user is logged in yet, so the main window built next starts with these buttons
        ' disabled.
        Assert.False(gBase.LoginCurrentUser(False))
        Dim frm As New fMain With {._isLoggedIn = gBase.UserIsLoggedIn()}
        frm.SetSecurity()
        Assert.False(frm.btnContacts.Enabled)
        Assert.False(frm.btnRegisterLicense.Enabled)
        Using dlg As New dlgLogin
            dlg.Show()
            ' The name typed in a different case is accepted once the password is right, while the
            ' password in a different case is refused. Names therefore match without regard to
            ' case, and passwords must match exactly.
            dlg.txtUser.Text = "Clerk"
            dlg.txtPassword.Text = "S3CRET"
            dlg.btnOK.PerformClick()
            Assert.NotEqual(DialogResult.OK, dlg.DialogResult)
            Assert.False(gBase.UserIsLoggedIn())
            dlg.txtPassword.Text = "s3cret"
            dlg.btnOK.PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
        End Using
        ' After login the stored spelling of the name is used, not the typed one.
        Assert.Equal("clerk", gBase.UserName)
        Assert.False(gBase.UserIsAdmin())
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub StartWithWindowsLoginNeedsNoPassword()
        ' LastDatabase points at the new database. It is then closed, so ApplicationOpen has to
        ' reopen it from the preference, and the user row is named after the current account.
        gPrefs.UserPrefSave("Database", "LastDatabase", NewSecureDb(Environment.UserName, "unused", "Yes", ""))
        ' With this setting the account name alone logs in; the "unused" password is never
        ' entered.
        gBase.SaveSystemSetting("WinBIOS", "Yes")
        mData.SetCurrentDatabase("")
        Assert.True(gApp.ApplicationOpen())
        Assert.True(gBase.UserIsAdmin())
    End Sub

    <Fact>
    Public Sub NonAdminWithoutAppraisalsRightGetsAppraisalsDisabled()
        NewSecureDb("clerk", "pw", "No", "Contacts")
        Assert.True(gBase.LoginUser("clerk", "pw", False))
        Dim frm As New fMain With {._isLoggedIn = True}
        frm.SetSecurity()
        Assert.False(frm.btnAppraisals.Enabled)
        Assert.True(frm.btnContacts.Enabled)
        Assert.False(frm._userIsAdmin)
        Assert.Equal("Logged In As clerk", frm.lblLogin.Text)
        ' A table the user has no right to gets a filter that matches no rows; an allowed table
        ' gets an empty filter.
        Assert.Equal("1 = 0", gBase.SecurityFilterByUserKey(gApp._tblAppraisals))
        Assert.Equal("", gBase.SecurityFilterByUserKey(gApp._tblContacts))
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub TrialLabelShowsDaysLeftThenExpired()
        TestDb.NewDataFolder()
        Dim frm As New fMain
        ' The trial runs 30 days: a first run 18 days ago leaves 30 − 18 = 12.
        gPrefs.UserPrefSave("License", "FirstRunDate", Today.AddDays(-18).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))
        frm.RegisterLicenseShowMenu()
        Assert.Equal("TRIAL VERSION" & vbCrLf & "12 Days Remaining", frm.lblLicense.Text)
        ' Tall enough for both lines (Mono draws no line that does not fully fit).
        Assert.True(frm.lblLicense.Height >= TextRenderer.MeasureText(frm.lblLicense.Text, frm.lblLicense.Font).Height)
        ' 31 days ago is past the 30-day trial.
        gPrefs.UserPrefSave("License", "FirstRunDate", Today.AddDays(-31).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))
        frm.RegisterLicenseShowMenu()
        Assert.Equal("TRIAL VERSION" & vbCrLf & "Is Expired", frm.lblLicense.Text)
        ' A first-run date after today counts as long past, not as today.
        gPrefs.UserPrefSave("License", "FirstRunDate", "2099-01-01")
        frm.RegisterLicenseShowMenu()
        Assert.Equal("TRIAL VERSION" & vbCrLf & "Is Expired", frm.lblLicense.Text)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub RegisterLicenseIsRefusedAndTrialStays()
        TestDb.NewDataFolder()
        ' A new data folder has no first-run date, so all 30 days remain.
        Assert.Equal(30, gApp.TrialDaysRemaining)
        Assert.False(gApp.RegisterLicenseKey("ABCD-EFGH-1234", False))
        Assert.True(gApp.IsTrialVersion)
        Assert.Equal(30, gApp.TrialDaysRemaining)
    End Sub

    <Fact>
    Public Sub NoteIsSavedOnLosingFocusAndSurvivesRestart()
        TestDb.NewDataFolder()
        Using host As New Form
            Dim note As New ctrlMainNote
            Dim other As New TextBox With {.Top = 250}
            host.Controls.AddRange(New Control() {note, other})
            ' The host must be shown, activated and its messages pumped, so that focus really
            ' moves and the note sees it leave.
            host.Show()
            host.Activate()
            Application.DoEvents()
            note.InitializeControl()
            note.txtNote.Focus()
            note.txtNote.Text = "Call the insurer" & vbCrLf & "on Monday"
            other.Focus()
            Application.DoEvents()
        End Using
        ' A new note control reads the saved text back, as a restarted window would.
        Using note As New ctrlMainNote
            note.InitializeControl()
            Assert.Equal("Call the insurer" & vbCrLf & "on Monday", note.txtNote.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PreferencesAreSavedAndApplied()
        TestDb.NewDataFolder()
        Using dlg As New dlgPrefs
            ' Passing True opens the dialog on the backup tab.
            dlg.LoadPreferences(True)
            Assert.Same(dlg.tabBackup, dlg.tabPrefs.SelectedTab)
            dlg.btnFormColor.BackColor = Color.Navy
            dlg.chkBackupCloud.Checked = True
            dlg.SavePreferences()
        End Using
        Assert.Equal(Color.Navy.ToArgb, gPrefs.PrefFormBackColor.ToArgb)
        Dim frm As New fMain
        ' The features window is open before PreferencesUpdated, so the new colour is pushed to
        ' it.
        Dim utilities As New dlgFeatures
        utilities.Show()
        frm.PreferencesUpdated()
        ' Ticking the cloud box turned cloud backup on and left folder backup off.
        Assert.True(frm._backupToCloud)
        Assert.False(frm._backupToFolder)
        Assert.Equal(Color.Navy.ToArgb, utilities.BackColor.ToArgb)
        utilities.Close()
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub GuidesHandsSupportAddressToOpener()
        Dim log As String = System.IO.Path.Combine(TestDb.NewDataFolder(), "opened.log")
        ' Both variables are set before the click, so the process the click starts inherits them;
        ' the stubs folder is placed ahead of the usual PATH.
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", log)
        Dim stubs As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs"))
        Environment.SetEnvironmentVariable("PATH", stubs & System.IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Dim frm As New fMain
        ClickOn(frm.btnGuides)
        ' The opener runs apart from the test, so the test waits up to 50 × 100 ms = 5 seconds for
        ' its log.
        For i As Integer = 1 To 50
            If System.IO.File.Exists(log) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(gApp.AppSupportAddress, System.IO.File.ReadAllText(log).Trim)
        frm.Dispose()
    End Sub

End Class
