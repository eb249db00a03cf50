''' <summary>
''' The framework's shared services: system tables and settings, security, lookups, table objects
''' and record helpers.
''' </summary>
Friend Module gBase

    Friend _tblSysSecurity As String = "System_Security"
    Friend _tblSysLkups As String = "System_Lookups"
    Friend _tblSysSettings As String = "System_Settings"
    Friend _tblSysReports As String = "System_Reports"
    Friend _tblSysAttachments As String = "System_Attachments"
    Friend Const LKUP_FILLIST As String = "FILLIST"

    Friend UserName As String = Environment.UserName

    ''' <summary>A setting of the open database (System_Settings); "" when it is not set or no database is open.</summary>
    Friend Function ReadSystemSetting(ByVal key As String) As String
        Try
            Dim connStr As String = mData.CurrentConnectionString
            If connStr.Length = 0 OrElse String.IsNullOrEmpty(key) Then Return ""
            Dim prms As New Dictionary(Of String, Object) From {{"@key", key}}
            Dim tbl As DataTable = gData.ReadDataTable(connStr, "SELECT Setting_Value FROM " & _tblSysSettings & " WHERE Setting_Key = @key", "", "", "", "", "", "", "", 0, False, prms)
            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then Return ""
            Return tbl.Rows(0)(0).ToString
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, key)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Stores a setting of the open database in System_Settings (one row per key). The last three
    ''' arguments are accepted for the callers' sake and not used. False when no database is open
    ''' or the write fails.
    ''' </summary>
    Friend Function SaveSystemSetting(ByVal key As String, ByVal value As String, Optional ByVal b1 As Boolean = False, Optional ByVal s As String = "", Optional ByVal b2 As Boolean = False) As Boolean
        Try
            Dim connStr As String = mData.CurrentConnectionString
            If connStr.Length = 0 OrElse String.IsNullOrEmpty(key) Then Return False
            Dim prms As New Dictionary(Of String, Object) From {{"@key", key}, {"@value", If(value, "")}, {"@id", mData.CreateUniqueID()}}
            Dim n As Integer = gData.ExecuteUpdateQuery(connStr, "UPDATE " & _tblSysSettings & " SET Setting_Value = @value WHERE Setting_Key = @key", False, False, prms)
            If n = 0 Then
                n = gData.ExecuteUpdateQuery(connStr, "INSERT INTO " & _tblSysSettings & " (KeyID, Setting_Key, Setting_Value) VALUES (@id, @key, @value)", False, False, prms)
            End If
            Return n > 0
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, key)
            Return False
        End Try
    End Function

    ''' <summary>Pipe list of the open database's tables (and views when asked), by name; "" when none is open.</summary>
    Friend Function AppAllTables(ByVal includeViews As Boolean) As String
        Try
            Dim connStr As String = mData.CurrentConnectionString
            If connStr.Length = 0 Then Return ""
            Return mData.ReadTableList(connStr, includeViews)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
            Return ""
        End Try
    End Function

    ''' <summary>With security off every user is admin; with it on, the logged-in user's admin flag.</summary>
    Friend Function UserIsAdmin() As Boolean
        If Not SecurityEnabled() Then Return True
        Return _loginIsLoggedIn AndAlso _loginIsAdmin
    End Function

    ''' <summary>Security is on: setting "NetBIOS" is "Yes" (the Setup Wizard saves "1").</summary>
    Friend Function SecurityEnabled() As Boolean
        Return SettingIsOn("NetBIOS")
    End Function

    ''' <summary>Windows login is on: setting "WinBIOS" is "Yes" (the Setup Wizard saves "1").</summary>
    Friend Function SecurityWindowsLoginEnabled() As Boolean
        Return SettingIsOn("WinBIOS")
    End Function

    ''' <summary>
    ''' True when the user may open the table: an admin always; otherwise the table is one of the
    ''' names in the Table_Rights of the user's System_Security row.
    ''' </summary>
    Friend Function UserAccessByTable(ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal canView As Boolean, ByVal tableName As String, ByVal s As String) As Boolean
        Try
            If UserIsAdmin() Then Return True
            If Not _loginIsLoggedIn Then Return False
            For Each tbl As String In _loginTableRights.Split(";"c)
                If String.Equals(tbl.Trim, tableName, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, tableName)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The WHERE fragment that limits a table's rows for the current user: "" when the user may
    ''' open the table (admin, security off, or the table is in the user's rights); otherwise a
    ''' condition no row meets, so a report on that table shows nothing.
    ''' </summary>
    Friend Function SecurityFilterByUserKey(ByVal tableName As String) As String
        If UserAccessByTable(False, False, True, tableName, "") Then Return ""
        Return "1 = 0"
    End Function

    ''' <summary>
    ''' The items stored in System_Lookups for the lookup type, table and field (Lookup_Values split at
    ''' line feeds); an empty list when none are stored or no database is open.
    ''' </summary>
    Friend Function SysLookupsCustomSetting(ByVal lookupType As String, ByVal tableName As String, ByVal fieldName As String) As ArrayList
        Dim items As New ArrayList
        Try
            Dim rw As DataRow = LookupRowRead(lookupType, tableName, fieldName)
            If rw Is Nothing Then Return items
            Dim vals As String = rw("Lookup_Values").ToString.Replace(vbCrLf, vbLf)
            If vals.Length > 0 Then items.AddRange(vals.Split(vbLf.ToCharArray))
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
        Return items
    End Function

    ''' <summary>
    ''' Stores the items (joined by line feeds) as the one System_Lookups row of the lookup type, table
    ''' and field. A list holding only "DELETE" removes that row.
    ''' </summary>
    Friend Function SysSaveCustomSetting(ByVal lookupType As String, ByVal tableName As String, ByVal fieldName As String, ByVal dependencyList As String, ByVal values As ArrayList) As Boolean
        Try
            Dim conn As String = mData.CurrentConnectionString
            If conn.Length = 0 Then Return False
            Dim prms As New Dictionary(Of String, Object) From {{"@t", lookupType}, {"@tb", tableName}, {"@f", fieldName}}
            If values Is Nothing OrElse (values.Count = 1 AndAlso values(0).ToString = "DELETE") Then
                Return gData.ExecuteUpdateQuery(conn, "DELETE FROM " & _tblSysLkups & " WHERE Lookup_Type = @t AND Table_Name = @tb AND Field_Name = @f", False, False, prms) >= 0
            End If
            Dim items As New List(Of String)
            For Each itm As Object In values
                items.Add(If(itm, "").ToString)
            Next
            prms.Add("@d", If(dependencyList, ""))
            prms.Add("@v", String.Join(vbLf, items))
            prms.Add("@e", UserName)
            prms.Add("@dt", gCalcs.EditDateNumber())
            Dim rw As DataRow = LookupRowRead(lookupType, tableName, fieldName)
            Dim sql As String
            If rw Is Nothing Then
                prms.Add("@k", mData.CreateUniqueID())
                sql = "INSERT INTO " & _tblSysLkups & " (KeyID, IsActive, IsDeleted, IsEdited, Editor, EditDate, Lookup_Type, Table_Name, Field_Name, Dependency_List, Lookup_Values) " &
                      "VALUES (@k, 'Yes', 'No', 'Yes', @e, @dt, @t, @tb, @f, @d, @v)"
            Else
                prms.Add("@k", rw("KeyID").ToString)
                sql = "UPDATE " & _tblSysLkups & " SET IsActive = 'Yes', IsDeleted = 'No', IsEdited = 'Yes', Editor = @e, EditDate = @dt, Dependency_List = @d, Lookup_Values = @v WHERE KeyID = @k"
            End If
            Return gData.ExecuteUpdateQuery(conn, sql, False, False, prms) > 0
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the labels and visibility (pipe lists by the position of fldNames) with what the form
    ''' editor stored for the table and section (see SaveCustomOptions). Fields the stored options do not
    ''' name keep their design values; nothing changes when nothing is stored.
    ''' </summary>
    Friend Sub ReadCustomOptions(ByRef labels As String, ByRef visible As String, ByVal fldNames As String, ByVal tableName As String, ByVal sectionTag As String)
        Try
            Dim rw As DataRow = LookupRowRead(LKUP_CUSTOMOPTS, tableName, If(sectionTag, ""))
            If rw Is Nothing Then Exit Sub
            Dim vals() As String = rw("Lookup_Values").ToString.Replace(vbCrLf, vbLf).Split(vbLf.ToCharArray)
            Dim storedNames As New List(Of String)(rw("Dependency_List").ToString.Split("|"c))
            Dim storedLabels() As String = vals(0).Split("|"c)
            Dim storedVisible() As String = If(vals.Length > 1, vals(1), "").Split("|"c)
            Dim names() As String = fldNames.Split("|"c)
            Dim lbls As List(Of String) = PadList(labels, names.Length)
            Dim vis As List(Of String) = PadList(visible, names.Length)
            For i As Integer = 0 To names.GetUpperBound(0)
                Dim j As Integer = storedNames.IndexOf(names(i))
                If j < 0 Then Continue For
                If j <= storedLabels.GetUpperBound(0) Then lbls(i) = storedLabels(j)
                If j <= storedVisible.GetUpperBound(0) Then vis(i) = storedVisible(j)
            Next
            labels = String.Join("|", lbls)
            visible = String.Join("|", vis)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
    End Sub

    Friend Function ValidateInput(ByRef dRow As DataRow, ByVal fldNames As String, ByVal fldTypes As String, ByVal fldLabels As String,
                                  ByVal fldFormats As String, ByVal fldLengths As String, ByVal fldRequired As String, ByVal fldCalcs As String,
                                  ByVal fldControls As String, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean) As Boolean
        Try
            Dim names() As String = fldNames.Split("|"c)
            Dim types() As String = PadList(fldTypes.ToUpper, names.Length).ToArray
            Dim labels() As String = PadList(fldLabels, names.Length).ToArray
            Dim lengths() As String = PadList(fldLengths, names.Length).ToArray
            Dim required() As String = PadList(fldRequired, names.Length).ToArray
            ' The design's auto-number and duplicate fields come from a new object of the row's table.
            Dim design As objTbl = CreateTableObject(dRow.Table.TableName)
            If design IsNot Nothing Then design.InitializeDesign()

            ' Dates go in the stored form first, so the calculations and the database see one form.
            For i As Integer = 0 To names.GetUpperBound(0)
                If types(i) <> "DATETIME" OrElse Not dRow.Table.Columns.Contains(names(i)) Then Continue For
                Dim v As String = dRow(names(i)).ToString.Trim
                If v.Length > 0 AndAlso IsDate(v) AndAlso dRow.Table.Columns(names(i)).DataType Is GetType(String) Then
                    dRow(names(i)) = CDate(v).ToString(gCalcs.DATE_STORE_FORMAT, Globalization.CultureInfo.InvariantCulture)
                End If
            Next
            ' The auto-number comes before the calculations, whose templates may use it.
            If isNewRecord AndAlso design IsNot Nothing Then RulesAssignAutoNumber(dRow, design)
            gCalcs.ApplyCalculations(dRow, names, types, PadList(fldCalcs, names.Length).ToArray, isNewRecord)

            For i As Integer = 0 To names.GetUpperBound(0)
                If names(i).Length = 0 OrElse Not dRow.Table.Columns.Contains(names(i)) Then Continue For
                ' A number column holds NULL for text it could not take; that text is its column error (objTbl.SetColumnValue).
                Dim v As String = If(dRow(names(i)) Is DBNull.Value, dRow.GetColumnError(names(i)), dRow(names(i)).ToString)
                Dim label As String = If(labels(i).Trim.Length > 0, labels(i).Trim, names(i).Replace("_", " "))
                Dim maxLen As Integer = 0
                If required(i).Contains("x") AndAlso v.Trim.Length = 0 Then
                    Return RulesRefuseInput("Please enter a value for " & label & ".", promptUser)
                End If
                If Integer.TryParse(lengths(i), maxLen) AndAlso maxLen > 0 AndAlso v.Length > maxLen Then
                    Return RulesRefuseInput(label & " can hold at most " & maxLen.ToString & " characters.", promptUser)
                End If
                If v.Trim.Length = 0 Then Continue For
                Select Case types(i)
                    Case "INT"
                        If Not IsNumeric(v) OrElse CDbl(v) <> Math.Truncate(CDbl(v)) Then Return RulesRefuseInput(label & " must be a whole number.", promptUser)
                    Case "NUMERIC"
                        If Not IsNumeric(v) Then Return RulesRefuseInput(label & " must be a number.", promptUser)
                    Case "DATETIME"
                        If Not IsDate(v) Then Return RulesRefuseInput(label & " must be a date.", promptUser)
                End Select
            Next

            If isNewRecord AndAlso design IsNot Nothing AndAlso design._dupCheckFld.Length > 0 AndAlso dRow.Table.Columns.Contains(design._dupCheckFld) Then
                Dim v As String = dRow(design._dupCheckFld).ToString
                If v.Length > 0 AndAlso RulesValueTaken(dRow, design, design._dupCheckFld, v) Then
                    Dim idx As Integer = Array.IndexOf(names, design._dupCheckFld)
                    Dim label As String = If(idx >= 0 AndAlso labels(idx).Trim.Length > 0, labels(idx).Trim, design._dupCheckFld.Replace("_", " "))
                    Return RulesRefuseInput("A record with " & label & " """ & v & """ already exists.", promptUser)
                End If
            End If
            Return True
        Catch ex As Exception
            gLogs.WriteToLog(ex, promptUser, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The table's object, created once (CreateTableObject) and kept until gApp.CloseAppObject;
    ''' added is True when it was created by this call.
    ''' </summary>
    Friend Function ReferenceToTableObject(ByRef added As Boolean, ByVal tableName As String) As objTbl
        added = False
        Try
            Dim obj As objTbl = Nothing
            If _appObjects.TryGetValue(tableName, obj) Then Return obj
            obj = CreateTableObject(tableName)
            If obj IsNot Nothing Then
                _appObjects(tableName) = obj
                added = True
            End If
            Return obj
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>KeyID of the active record whose navigator field holds the value; "" if none.</summary>
    Friend Function ReadKeyByNavigatorValue(ByVal tableName As String, ByVal navField As String, ByVal navValue As String, ByVal showMessages As Boolean) As String
        Dim prms As New Dictionary(Of String, Object) From {{"@v", If(navValue, "")}}
        Dim tbl As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, "SELECT KeyID FROM " & tableName & " WHERE [" & navField & "] = @v AND " & mData.FILTER_ACTIVE,
                                                   "", "", "", "", "", "", "", 1, showMessages, prms)
        If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then Return ""
        Return tbl.Rows(0)(0).ToString
    End Function

    ''' <summary>The field's value in the record with this KeyID, as text; "" if none.</summary>
    Friend Function ReadFieldValueByKey(ByVal tableName As String, ByVal fieldName As String, ByVal keyID As String, ByVal showMessages As Boolean) As String
        Dim prms As New Dictionary(Of String, Object) From {{"@k", If(keyID, "")}}
        Dim tbl As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, "SELECT [" & fieldName & "] FROM " & tableName & " WHERE KeyID = @k",
                                                   "", "", "", "", "", "", "", 0, showMessages, prms)
        If tbl Is Nothing OrElse tbl.Rows.Count = 0 OrElse tbl.Rows(0)(0) Is DBNull.Value Then Return ""
        Return tbl.Rows(0)(0).ToString
    End Function

    ''' <summary>The field's distinct non-empty values in the rows matching the filter (sorted by the value unless a sort is given).</summary>
    Friend Function ReadFieldList(ByVal tableName As String, ByVal fieldName As String, ByVal filter As String, ByVal sort As String, ByVal b1 As Boolean, ByVal b2 As Boolean) As ArrayList
        Dim items As New ArrayList
        Dim sql As String = "SELECT DISTINCT [" & fieldName & "] FROM " & tableName & " WHERE [" & fieldName & "] IS NOT NULL AND [" & fieldName & "] <> ''" &
                            If(String.IsNullOrEmpty(filter), "", " AND (" & filter & ")") &
                            " ORDER BY " & If(String.IsNullOrEmpty(sort), "[" & fieldName & "] COLLATE NOCASE", sort)
        Dim tbl As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, sql, "", "", "", "", "", "", "", 0, False)
        If tbl IsNot Nothing Then
            For Each rw As DataRow In tbl.Rows
                items.Add(rw(0).ToString)
            Next
        End If
        Return items
    End Function

    ''' <summary>
    ''' Opens a record of another table (a new one when isNew or keyID is "") in a page dialog;
    ''' returns its navigator value once saved, "" when cancelled.
    ''' </summary>
    Friend Function AddEditRecord(ByVal keyID As String, ByVal isNew As Boolean, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal tableName As String, ByVal s1 As String, ByVal s2 As String) As String
        Try
            Dim obj As objTbl = CreateTableObject(tableName)
            If obj Is Nothing Then Return ""
            obj.InitializeDesign()
            Using page As New fPage(obj, True)
                If isNew OrElse String.IsNullOrEmpty(keyID) OrElse Not page.ShowRecord(keyID) Then page.NewRecord()
                If page.ShowDialog() = DialogResult.OK Then Return page.SavedNavigatorValue
            End Using
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
        Return ""
    End Function

    ''' <summary>Lets the user pick a colour for the field (held as ARGB text) and shows the field in it.</summary>
    Friend Sub ShowColorDialog(ByRef cFlds As ctrlFlds, ByVal fieldName As String, ByVal fieldValue As String)
        Try
            Dim start As Color = Color.Black
            Dim argb As Integer
            If Integer.TryParse(If(fieldValue, ""), argb) Then start = Color.FromArgb(argb)
            Dim chosen As Color = gDialogs.ShowColorDialog(start, True)
            If chosen.ToArgb = start.ToArgb AndAlso String.IsNullOrEmpty(fieldValue) Then Exit Sub
            cFlds.SetFieldValue(chosen.ToArgb.ToString, fieldName)
            cFlds.SetFieldTextColor(chosen, fieldName, False)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the sticky note of a record (kept in the note table by the page's table name and the
    ''' record's key); the note is saved when its window closes.
    ''' </summary>
    Friend Sub ShowSystemNote(ByVal page As Form, ByVal keyID As String, ByVal noteTable As String, ByVal b1 As Boolean, ByVal b2 As Boolean)
        Try
            Dim pg As fPage = TryCast(page, fPage)
            Dim tableName As String = If(pg IsNot Nothing, pg.TableObject._tableName, "")
            Dim frm As New Form With {.Text = "Sticky Note", .Size = New Size(380, 300), .StartPosition = FormStartPosition.CenterParent,
                                      .FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False}
            Dim txt As New TextBox With {.Multiline = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical,
                                         .BackColor = Color.LightYellow, .Text = ReadSystemNote(noteTable, tableName, keyID)}
            txt.Select(txt.TextLength, 0)
            frm.Controls.Add(txt)
            AddHandler frm.FormClosing, Sub(s As Object, e As FormClosingEventArgs) SaveSystemNote(noteTable, tableName, keyID, txt.Text)
            If page IsNot Nothing Then frm.Show(page) Else frm.Show()
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    Friend Function ReadImageByKey(ByVal key As String) As String
        ' Images (company logos) are kept in System_Attachments under Table_Name System_Settings,
        ' keyed by Record_KeyID; the stored bytes are written to a temp file whose path is returned.
        Try
            Dim prms As New Dictionary(Of String, Object) From {{"@key", key}}
            Dim tbl As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, "SELECT File_Name, File_Data FROM System_Attachments WHERE Table_Name = 'System_Settings' AND Record_KeyID = @key AND IsDeleted = 'No'", "", "", "", "", "", "", "", 0, False, prms)
            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 AndAlso TypeOf tbl.Rows(0)("File_Data") Is Byte() Then
                Dim imgFile As String = gFiles.CreateTempDirTempFile(System.IO.Path.GetExtension(tbl.Rows(0)("File_Name").ToString), key)
                System.IO.File.WriteAllBytes(imgFile, tbl.Rows(0)("File_Data"))
                Return imgFile
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, key)
        End Try
        Return ""
    End Function

    Friend Sub SaveImageByKey(ByVal key As String, ByVal filePath As String)
        ' An empty path removes the stored image.
        Dim prms As New Dictionary(Of String, Object) From {{"@key", key}}
        gData.ExecuteUpdateQuery(mData.CurrentConnectionString, "DELETE FROM System_Attachments WHERE Table_Name = 'System_Settings' AND Record_KeyID = @key", False, False, prms)
        If filePath.Length > 0 Then
            prms.Add("@id", mData.CreateUniqueID())
            prms.Add("@name", System.IO.Path.GetFileName(filePath))
            prms.Add("@data", System.IO.File.ReadAllBytes(filePath))
            prms.Add("@date", gCalcs.EditDateNumber())
            gData.ExecuteUpdateQuery(mData.CurrentConnectionString, "INSERT INTO System_Attachments (KeyID, IsDeleted, Table_Name, Record_KeyID, File_Name, File_Data, EditDate) VALUES (@id, 'No', 'System_Settings', @key, @name, @data, @date)", False, False, prms)
        End If
    End Sub

    Friend Function CompanyUseDate() As String
        Return New objSysReports().CompanyUseDate()
    End Function


    Friend Function ActiveReports(ByRef singleReports As ArrayList, ByRef reports As ArrayList, ByVal tableName As String, Optional ByVal chartReportsOnly As Boolean = False) As Boolean
        Return NewSysReports().ActiveReports(singleReports, reports, tableName, chartReportsOnly)
    End Function

    Friend Sub ShowCustomReportSettings()
        NewSysReports().ShowCustomReportSettings()
    End Sub

    ''' <summary>Lookup_Type of the form editor's custom labels and visibility in System_Lookups.</summary>
    Friend Const LKUP_CUSTOMOPTS As String = "CUSTOMOPTS"

    ''' <summary>
    ''' Stores the form editor's labels and visibility for a table and section: one System_Lookups row
    ''' with Lookup_Type "CUSTOMOPTS", Field_Name = the section tag, Dependency_List = the field names
    ''' and Lookup_Values = labels & line feed & visible (both pipe lists by field position).
    ''' </summary>
    Friend Function SaveCustomOptions(tableName As String, sectionTag As String, fldNames As String, labels As String, visible As String) As Boolean
        Return SysSaveCustomSetting(LKUP_CUSTOMOPTS, tableName, If(sectionTag, ""), fldNames, New ArrayList From {If(labels, ""), If(visible, "")})
    End Function

    ''' <summary>Removes the stored custom labels and visibility, so the design's apply again.</summary>
    Friend Function DeleteCustomOptions(tableName As String, sectionTag As String) As Boolean
        Return SysSaveCustomSetting(LKUP_CUSTOMOPTS, tableName, If(sectionTag, ""), "", New ArrayList From {"DELETE"})
    End Function

    ''' <summary>The System_Lookups row of the type, table and field; Nothing when none (or no database).</summary>
    Private Function LookupRowRead(ByVal lookupType As String, ByVal tableName As String, ByVal fieldName As String) As DataRow
        Dim conn As String = mData.CurrentConnectionString
        If conn.Length = 0 Then Return Nothing
        Dim prms As New Dictionary(Of String, Object) From {{"@t", lookupType}, {"@tb", tableName}, {"@f", fieldName}}
        Dim tbl As DataTable = gData.ReadDataTable(conn, "SELECT KeyID, Dependency_List, Lookup_Values FROM " & _tblSysLkups &
                                                   " WHERE Lookup_Type = @t AND Table_Name = @tb AND Field_Name = @f AND " & mData.FILTER_ACTIVE,
                                                   "", "", "", "", "", "", "", 0, False, prms)
        If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then Return Nothing
        Return tbl.Rows(0)
    End Function

    ''' <summary>The pipe list's entries, padded with "" to the given count.</summary>
    Private Function PadList(ByVal pipeList As String, ByVal count As Integer) As List(Of String)
        Dim items As New List(Of String)(If(pipeList, "").Split("|"c))
        Do While items.Count < count
            items.Add("")
        Loop
        Return items
    End Function

    ' The login state: set by LoginUser/LoginCurrentUser, cleared by LogoutUser.
    Private _loginIsLoggedIn As Boolean = False
    Private _loginIsAdmin As Boolean = False
    Private _loginTableRights As String = ""

    ''' <summary>A per-database on/off setting: "Yes" or "1" is on; off when no database is open (ReadSystemSetting gives "").</summary>
    Private Function SettingIsOn(ByVal key As String) As Boolean
        Dim value As String = ReadSystemSetting(key)
        Return value = "Yes" OrElse value = "1"
    End Function

    ''' <summary>A user is logged in to the open database.</summary>
    Friend Function UserIsLoggedIn() As Boolean
        Return _loginIsLoggedIn
    End Function

    ''' <summary>Forgets the logged-in user.</summary>
    Friend Sub LogoutUser()
        _loginIsLoggedIn = False
        _loginIsAdmin = False
        _loginTableRights = ""
    End Sub

    ''' <summary>
    ''' Checks a user against System_Security (an active row with that user name, not case-sensitive,
    ''' and that password, case-sensitive; no password check for a Windows login) and, when found,
    ''' logs that user in with the row's admin flag and table rights. False logs nobody in.
    ''' </summary>
    Friend Function LoginUser(ByVal loginName As String, ByVal password As String, ByVal windowsLogin As Boolean) As Boolean
        LogoutUser()
        Try
            If mData.CurrentDatabase.Length = 0 OrElse loginName.Trim.Length = 0 Then Return False
            Dim sql As String = "SELECT User_Name, Is_Admin, Table_Rights FROM " & _tblSysSecurity &
                " WHERE User_Name = @user COLLATE NOCASE AND " & mData.FILTER_ACTIVE & " AND IFNULL(IsActive, 'Yes') <> 'No'"
            Dim params As New Dictionary(Of String, Object) From {{"@user", loginName.Trim}}
            If Not windowsLogin Then
                sql &= " AND IFNULL(User_Password, '') = @pwd"
                params.Add("@pwd", If(password, ""))
            End If
            Dim dt As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, sql, "", _tblSysSecurity, "", "", "", "", "", 0, False, params)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return False
            UserName = dt.Rows(0)("User_Name").ToString
            _loginIsAdmin = (dt.Rows(0)("Is_Admin").ToString = "Yes")
            _loginTableRights = dt.Rows(0)("Table_Rights").ToString
            _loginIsLoggedIn = True
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, loginName)
        End Try
        Return _loginIsLoggedIn
    End Function

    ''' <summary>
    ''' The login step after a database opens. Security off (or on, but with no user yet): the OS
    ''' user is logged in as admin. Windows login on: the OS user logs in without a password if
    ''' System_Security holds that user. Otherwise, with showDialog, the login dialog asks for a
    ''' user name and password. True when a user is logged in.
    ''' </summary>
    Friend Function LoginCurrentUser(ByVal showDialog As Boolean) As Boolean
        LogoutUser()
        Try
            If mData.CurrentDatabase.Length = 0 Then Return False
            If Not SecurityEnabled() OrElse Not SecurityHasUsers() Then
                UserName = Environment.UserName
                _loginIsAdmin = True
                _loginIsLoggedIn = True
                Return True
            End If
            If SecurityWindowsLoginEnabled() AndAlso LoginUser(Environment.UserName, "", True) Then Return True
            If showDialog Then
                Using dlg As New dlgLogin
                    dlg.ShowLogin()
                End Using
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
        Return _loginIsLoggedIn
    End Function

    ''' <summary>
    ''' System_Security holds at least one active user (else nobody could log in to add one). A table
    ''' that cannot be read counts as holding users, so the login is still asked for.
    ''' </summary>
    Private Function SecurityHasUsers() As Boolean
        Dim dt As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, "SELECT KeyID FROM " & _tblSysSecurity &
                                                  " WHERE " & mData.FILTER_ACTIVE & " AND IFNULL(IsActive, 'Yes') <> 'No'", "", _tblSysSecurity, "", "", "", "", "", 1, False)
        Return dt Is Nothing OrElse dt.Rows.Count > 0
    End Function

    ''' <summary>Logs why a row was refused and, when asked, tells the user.</summary>
    Private Function RulesRefuseInput(ByVal message As String, ByVal promptUser As Boolean) As Boolean
        gLogs.WriteErrorLog("Record not saved: " & message)
        If promptUser Then MessageBox.Show(message, "Please Check", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

    ''' <summary>
    ''' WHERE text limiting a table's rows to the row's own parent record (child tables such as
    ''' Appraisal_Items number and check their rows per parent); "" for other tables.
    ''' </summary>
    Private Function RulesParentScope(ByVal dRow As DataRow, ByVal design As objTbl, ByVal prms As Dictionary(Of String, Object)) As String
        If design._parentTable.Length = 0 OrElse design._parentKeyFld.Length = 0 OrElse Not dRow.Table.Columns.Contains(design._parentKeyFld) Then Return ""
        Dim parentKey As String = dRow(design._parentKeyFld).ToString
        If parentKey.Length = 0 Then Return ""
        prms("@parent") = parentKey
        Return " AND " & design._parentKeyFld & " = @parent"
    End Function

    ''' <summary>True when another active row (of the same parent) holds the value in the field.</summary>
    Private Function RulesValueTaken(ByVal dRow As DataRow, ByVal design As objTbl, ByVal fieldName As String, ByVal value As String) As Boolean
        Dim prms As New Dictionary(Of String, Object) From {{"@v", value}, {"@k", If(dRow.Table.Columns.Contains("KeyID"), dRow("KeyID").ToString, "")}}
        Dim sql As String = "SELECT COUNT(*) AS Cnt FROM " & design._tableName & " WHERE " & fieldName & " = @v AND " & mData.FILTER_ACTIVE &
                            " AND KeyID <> @k" & RulesParentScope(dRow, design, prms)
        Dim tbl As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, sql, "", "", "", "", "", "", "", 0, False, prms)
        Return tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 AndAlso CLng(tbl.Rows(0)("Cnt")) > 0
    End Function

    ''' <summary>
    ''' Gives a new row with an empty auto-number field the last number + 1, or _autoNumStart (1 when
    ''' the start is 0) for the first row.
    ''' </summary>
    Private Sub RulesAssignAutoNumber(ByRef dRow As DataRow, ByVal design As objTbl)
        Dim fld As String = design._autoNumField
        If fld.Length = 0 OrElse Not dRow.Table.Columns.Contains(fld) Then Exit Sub
        If dRow(fld).ToString.Trim.Length > 0 Then Exit Sub
        Dim prms As New Dictionary(Of String, Object)
        Dim sql As String = "SELECT MAX(CAST(" & fld & " AS INTEGER)) AS LastNo FROM " & design._tableName & " WHERE 1 = 1" & RulesParentScope(dRow, design, prms)
        Dim tbl As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, sql, "", "", "", "", "", "", "", 0, False, prms)
        If tbl Is Nothing Then Exit Sub
        Dim first As Long = If(design._autoNumStart > 0, design._autoNumStart, 1)
        Dim nextNo As Long = first
        If tbl.Rows.Count > 0 AndAlso tbl.Rows(0)("LastNo") IsNot DBNull.Value Then nextNo = Math.Max(CLng(tbl.Rows(0)("LastNo")) + 1, first)
        dRow(fld) = nextNo.ToString
    End Sub

    ''' <summary>
    ''' A new object of the table's class, or Nothing for a table without one. The design is not
    ''' read yet: call InitializeDesign. ReferenceToTableObject keeps one of these per table.
    ''' </summary>
    Friend Function CreateTableObject(ByVal tableName As String) As objTbl
        Select Case tableName
            Case gApp._tblContacts
                Return New objContacts
            Case gApp._tblContactNotes
                Return New objContactNotes
            Case gApp._tblAppraisals
                Return New objAppraisal
            Case gApp._tblAppraisalItems
                Return New objAppraisalItems
            Case _tblSysReports
                Return New objSysReports
            Case _tblSysLkups
                Return New objSysLookups
            Case _tblSysSecurity
                Return New objSysSecurity
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>The tables that have a table class (CreateTableObject), application tables first.</summary>
    Friend Function AppTableNames() As List(Of String)
        Return New List(Of String) From {gApp._tblContacts, gApp._tblContactNotes, gApp._tblAppraisals, gApp._tblAppraisalItems,
                                         _tblSysReports, _tblSysLkups, _tblSysSecurity}
    End Function

    ''' <summary>The table objects in use, by table name (ReferenceToTableObject; gApp.CloseAppObject drops them).</summary>
    Friend _appObjects As New Dictionary(Of String, objTbl)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Opens the table's page (OpenTablePage and OpenNextPage): on the record keyID ("" = a new
    ''' record), its list limited by filter; with parentKeyID, as the child page of that parent
    ''' record (its rows only, new rows get the parent's key).
    ''' </summary>
    Friend Function OpenTablePageByName(ByVal tableName As String, ByVal keyID As String, ByVal showModal As Boolean, ByVal filter As String, Optional ByVal parentKeyID As String = "") As fPage
        Try
            If mData.CurrentDatabase.Length = 0 Then
                MessageBox.Show("Open a database first.", tableName.Replace("_", " "), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return Nothing
            End If
            Dim added As Boolean = False
            Dim obj As objTbl = ReferenceToTableObject(added, tableName)
            If obj Is Nothing Then Return Nothing
            obj.InitializeDesign()
            obj._parentRecordKeyID = If(parentKeyID, "")
            obj._userFilter = If(filter, "")
            If obj._parentRecordKeyID.Length > 0 Then obj._userFilter = obj._parentKeyFld & " = '" & parentKeyID.Replace("'", "''") & "'"
            Return OpenPageForObject(obj, If(keyID, ""), showModal)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>Shows the object's page (made when it has none) on the record keyID ("" = a new record).</summary>
    Friend Function OpenPageForObject(ByVal obj As objTbl, ByVal keyID As String, ByVal showModal As Boolean) As fPage
        Dim page As fPage = TryCast(obj._fPage, fPage)
        If page Is Nothing OrElse page.IsDisposed Then
            page = New fPage(obj)
        Else
            page.ReloadGrid()
        End If
        If keyID.Length = 0 OrElse Not page.ShowRecord(keyID) Then page.NewRecord()
        If page.Visible Then
            page.Activate()
        ElseIf showModal Then
            page.ShowDialog()
        Else
            page.Show()
        End If
        Return page
    End Function

    ''' <summary>The text of a record's sticky note ("" when it has none).</summary>
    Friend Function ReadSystemNote(ByVal noteTable As String, ByVal tableName As String, ByVal recordKeyID As String) As String
        Dim prms As New Dictionary(Of String, Object) From {{"@t", tableName}, {"@k", If(recordKeyID, "")}}
        Dim tbl As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, "SELECT Note_Text FROM " & noteTable &
                                                   " WHERE Table_Name = @t AND Record_KeyID = @k AND " & mData.FILTER_ACTIVE, "", "", "", "", "", "", "", 1, False, prms)
        If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then Return ""
        Return tbl.Rows(0)(0).ToString
    End Function

    ''' <summary>Stores the text of a record's sticky note (updates its note or adds one).</summary>
    Friend Function SaveSystemNote(ByVal noteTable As String, ByVal tableName As String, ByVal recordKeyID As String, ByVal noteText As String) As Boolean
        Dim conn As String = mData.CurrentConnectionString
        Dim prms As New Dictionary(Of String, Object) From {{"@t", tableName}, {"@k", If(recordKeyID, "")}, {"@n", If(noteText, "")},
                                                            {"@d", Now.ToString(gCalcs.DATE_STORE_FORMAT, Globalization.CultureInfo.InvariantCulture)},
                                                            {"@id", mData.CreateUniqueID()}}
        Dim n As Integer = gData.ExecuteUpdateQuery(conn, "UPDATE " & noteTable & " SET Note_Text = @n, EditDate = @d WHERE Table_Name = @t AND Record_KeyID = @k AND " & mData.FILTER_ACTIVE, False, False, prms)
        If n = 0 Then n = gData.ExecuteUpdateQuery(conn, "INSERT INTO " & noteTable & " (KeyID, IsDeleted, Table_Name, Record_KeyID, Note_Text, EditDate) VALUES (@id, 'No', @t, @k, @n, @d)", False, False, prms)
        Return n > 0
    End Function

    ''' <summary>A new report catalogue object (System_Reports) with its design loaded.</summary>
    Friend Function NewSysReports() As objSysReports
        Dim sysRpts As New objSysReports
        sysRpts.InitializeDesign()
        Return sysRpts
    End Function

End Module
