''' <summary>
''' The application: its table names, identity, licence state and open table objects.
''' </summary>
Friend Module gApp

    Friend _tblContacts As String = "Contacts"
    Friend _tblContactNotes As String = "Contact_Notes"
    Friend _tblAppraisals As String = "Appraisals"
    Friend _tblAppraisalItems As String = "Appraisal_Items"

    Friend Const NO_DB_CONNECTION As String = "No Database Connection"
    Friend Const BARCHART_COLORS_DEFAULT As String = "Default"

    Friend StickyNoteTable As String = "System_Notes"
    Friend StickyNoteKeyFld As String = "KeyID"
    Friend AppHasMainMenuReports As Boolean = False
    Friend IsMultiSourceApplication As Boolean = False

    Friend LicenseIsEnterprise As Boolean = False
    Friend LicenseHasReplication As Boolean = False
    Friend LicenseEnableListener As Boolean = False
    Friend SupportAdminIsLoggedIn As Boolean = False

    Friend ReadOnly Property AppTitleCustom As String
        Get
            Return "Appraisals"
        End Get
    End Property

    Friend Function VersionBuild(Optional ByVal includeBuild As Boolean = True) As String
        Dim v As Version = GetType(gApp).Assembly.GetName.Version
        Return "Version " & v.Major & "." & v.Minor.ToString("00") & If(includeBuild, " (Build " & v.Build & ")", "")
    End Function

    ''' <summary>An address setting from the program's config file.</summary>
    Private Function AppSetting(ByVal key As String, ByVal defaultValue As String) As String
        Dim s As String = System.Configuration.ConfigurationManager.AppSettings(key)
        Return If(String.IsNullOrEmpty(s), defaultValue, s)
    End Function

    Friend ReadOnly Property AppSupportAddress As String
        Get
            Return AppSetting("AppSupportAddress", "http://localhost/support")
        End Get
    End Property

    Friend ReadOnly Property AppWebAddress As String
        Get
            Return AppSetting("AppWebAddress", "http://localhost/")
        End Get
    End Property

    Friend ReadOnly Property AppEmailAddress As String
        Get
            Return AppSetting("AppEmailAddress", "support@localhost")
        End Get
    End Property

    Friend ReadOnly Property IsTrialVersion As Boolean
        Get
            ' No licence can be registered here, so the program is a trial until the days run out.
            Return TrialDaysRemaining > 0
        End Get
    End Property

    Friend ReadOnly Property TrialDaysRemaining As Integer
        Get
            Dim daysUsed As Double = (Today - TrialStartDate()).TotalDays
            Return CInt(Math.Max(0, Math.Min(TRIAL_DAYS, TRIAL_DAYS - daysUsed)))
        End Get
    End Property

    Friend ReadOnly Property IsExpiredVersion As Boolean
        Get
            Return TrialDaysRemaining <= 0
        End Get
    End Property

    ''' <summary>Asks for a licence key and sends it to the licence server (see RegisterLicenseKey).</summary>
    Friend Sub RegisterLicense()
        Try
            Dim key As String = InputBox("Enter your licence key:", "Register License", "").Trim
            If key.Length > 0 Then RegisterLicenseKey(key, True)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the last database (preferences "Database", "LastDatabase") when it is still a valid
    ''' database of this program. True when it opened; False asks the main window to let the user
    ''' choose one (OpenDBFromList).
    ''' </summary>
    Friend Function ApplicationOpen() As Boolean
        Try
            Dim lastDb As String = gPrefs.UserPrefRead("Database", "LastDatabase")
            If lastDb.Length = 0 OrElse Not System.IO.File.Exists(lastDb) Then Return False
            ' True only when the database opened and a user logged in to it.
            Return mData.OpenDatabase(lastDb, False) AndAlso gBase.LoginCurrentUser(True)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
            Return False
        End Try
    End Function

    ''' <summary>Closes the open table objects before the main window closes; never refuses.</summary>
    Friend Function ApplicationClose() As Boolean
        Try
            CloseAllAppObjects(False)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
        Return True
    End Function

    Friend Sub CloseAppObject(ByVal tableName As String)
        Dim obj As objTbl = Nothing
        If Not gBase._appObjects.TryGetValue(tableName, obj) Then Exit Sub
        gBase._appObjects.Remove(tableName)
        Try
            If obj._fPage IsNot Nothing AndAlso Not obj._fPage.IsDisposed Then obj._fPage.Close()
            obj.CloseTableObject()
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, tableName)
        End Try
        obj._fPage = Nothing
        obj._cFlds = Nothing
    End Sub

    Friend Sub CloseAllAppObjects(Optional ByVal promptUser As Boolean = False)
        For Each tableName As String In New List(Of String)(gBase._appObjects.Keys)
            CloseAppObject(tableName)
        Next
    End Sub

    ''' <summary>Length of the trial in days, counted from the first-run date.</summary>
    Private Const TRIAL_DAYS As Integer = 30

    ''' <summary>Address of the licence server (config setting; points at this machine).</summary>
    Friend ReadOnly Property LicenseServerAddress As String
        Get
            Return AppSetting("LicenseServerAddress", "http://localhost/license")
        End Get
    End Property

    ''' <summary>
    ''' The first-run date kept in the user preferences (section "License", key "FirstRunDate"),
    ''' recorded as today the first time it is asked for. A date that cannot be read, or one after
    ''' today, counts as long past, so no edit lengthens the trial.
    ''' </summary>
    Friend Function TrialStartDate() As Date
        Dim s As String = gPrefs.UserPrefRead("License", "FirstRunDate")
        If s.Length = 0 Then
            s = Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            gPrefs.UserPrefSave("License", "FirstRunDate", s)
        End If
        Dim firstRun As Date
        If Not Date.TryParseExact(s, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, firstRun) OrElse firstRun > Today Then Return Date.MinValue
        Return firstRun
    End Function

    ''' <summary>
    ''' Sends the key to the licence server and, with showMessages, tells the user its answer. True
    ''' only when the server accepts the key; the stand-in server refuses every key, so the trial
    ''' stays.
    ''' </summary>
    Friend Function RegisterLicenseKey(ByVal key As String, ByVal showMessages As Boolean) As Boolean
        Dim reply As String = ""
        Dim accepted As Boolean = False
        Try
            accepted = LicenseServer.LicenseClient.ActivateKey(LicenseServerAddress, AppTitleCustom, key, reply)
            If Not accepted AndAlso showMessages Then
                MessageBox.Show(reply & vbCrLf & vbCrLf & "The program stays a trial version.", "Register License", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, showMessages, "")
        End Try
        Return accepted
    End Function

End Module
