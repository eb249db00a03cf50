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
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
        End Get
    End Property

    Friend ReadOnly Property TrialDaysRemaining As Integer
        Get
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
        End Get
    End Property

    Friend ReadOnly Property IsExpiredVersion As Boolean
        Get
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
        End Get
    End Property

    Friend Sub RegisterLicense()
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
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
            Return mData.OpenDatabase(lastDb, False)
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

End Module
