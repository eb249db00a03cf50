''' <summary>
''' Per-user preferences, kept in one XML file under the user's application-data folder.
''' </summary>
Friend Module gPrefs

    ''' <summary>
    ''' Cached preference table, kept in memory and reloaded only when the preference file path
    ''' changes.
    ''' </summary>
    Private _prefs As DataTable = Nothing

    ''' <summary>The program's folder under the user's application data (made if missing).</summary>
    Friend Function AppDataFolder() As String
        ' A non-empty BASECODE8_DATA environment variable replaces the application-data folder.
        Dim folder As String = Environment.GetEnvironmentVariable("BASECODE8_DATA")
        If String.IsNullOrEmpty(folder) Then
            folder = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "baseCode8")
        End If
        If Not System.IO.Directory.Exists(folder) Then System.IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    Private Function PrefFile() As String
        Return System.IO.Path.Combine(AppDataFolder(), "UserPrefs.xml")
    End Function

    Private Function Prefs() As DataTable
        ' The table is reloaded when nothing is cached or when PrefFile now points elsewhere, for
        ' example after BASECODE8_DATA changes. The path it was loaded from is kept in
        ' ExtendedProperties("file").
        If _prefs Is Nothing OrElse _prefs.ExtendedProperties("file") <> PrefFile() Then
            _prefs = New DataTable("Pref")
            _prefs.Columns.Add("Section")
            _prefs.Columns.Add("PrefKey")
            _prefs.Columns.Add("PrefValue")
            ' When the file is missing, the table starts empty with its three text columns.
            If System.IO.File.Exists(PrefFile()) Then _prefs.ReadXml(PrefFile())
            _prefs.ExtendedProperties("file") = PrefFile()
        End If
        Return _prefs
    End Function

    Friend Function UserPrefRead(ByVal section As String, ByVal key As String, Optional ByVal isGlobal As Boolean = False) As String
        For Each rw As DataRow In Prefs.Rows
            ' Section and key must match exactly and with case. The first matching row is
            ' returned, or "" when there is none.
            If rw("Section").ToString = section AndAlso rw("PrefKey").ToString = key Then Return rw("PrefValue").ToString
        Next
        Return ""
    End Function

    Friend Sub UserPrefSave(ByVal section As String, ByVal key As String, ByVal value As String, Optional ByVal isGlobal As Boolean = False)
        Dim tbl As DataTable = Prefs()
        Dim found As DataRow = Nothing
        For Each rw As DataRow In tbl.Rows
            If rw("Section").ToString = section AndAlso rw("PrefKey").ToString = key Then found = rw
        Next
        If found Is Nothing Then
            found = tbl.NewRow
            found("Section") = section
            found("PrefKey") = key
            tbl.Rows.Add(found)
        End If
        found("PrefValue") = If(value, "")
        ' The whole table is rewritten on every save. WriteSchema is used so that ReadXml can
        ' rebuild the columns on the next load.
        tbl.WriteXml(PrefFile(), XmlWriteMode.WriteSchema)
    End Sub

    Friend ReadOnly Property PrefFormBackColor As Color
        Get
            Return ColorPref("FormBackColor", SystemColors.Control)
        End Get
    End Property

    Friend ReadOnly Property PrefGridSelectionColor As Color
        Get
            Return ColorPref("GridSelectionColor", SystemColors.Highlight)
        End Get
    End Property

    Private Function ColorPref(ByVal key As String, ByVal defaultColor As Color) As Color
        Dim s As String = UserPrefRead("Preferences", key)
        ' Colours are stored as ARGB integers in text; for example, "-1" is opaque white, ARGB
        ' FFFFFFFF. Any non-numeric or missing value gives the default colour.
        If IsNumeric(s) Then Return Color.FromArgb(CInt(s))
        Return defaultColor
    End Function

    ''' <summary>Shows the preferences dialog (modal); OK saves them. showBackup opens the backup tab.</summary>
    Friend Sub ShowPreferences(ByVal showBackup As Boolean)
        Try
            Using dlg As New dlgPrefs
                dlg.LoadPreferences(showBackup)
                dlg.ShowDialog()
            End Using
        Catch ex As Exception
            ' Errors from building or showing the dialog are logged and shown in a message box
            ' instead of being raised to the caller.
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

End Module
