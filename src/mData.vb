Imports System.Data.SQLite

''' <summary>
''' Knows the database types and connection strings, and builds and reads queries.
''' </summary>
Friend Module mData

    Friend Const FileTypeSQLite As String = "SQLite"
    Friend Const FileTypeAccess As String = "Access"
    Friend Const FileTypeSQL As String = "SQL Server"
    Friend Const FileTypeSQLEXP As String = "SQL Server Express"
    Friend Const ImportTypesAll As String = FileTypeSQLite & "|" & FileTypeAccess & "|" & FileTypeSQL & "|" & FileTypeSQLEXP
    Friend Const FILTER_ACTIVE As String = "IsDeleted = 'No'"
    Friend Const FLDTYPE_VARCHAR As String = "VARCHAR"
    Friend Const DatabaseFileExtension As String = ".sdb"

    Private _currentDatabase As String = ""

    ''' <summary>Path of the open database file; "" when none is open.</summary>
    Friend ReadOnly Property CurrentDatabase As String
        Get
            Return _currentDatabase
        End Get
    End Property

    Friend ReadOnly Property CurrentDatabaseType As String
        Get
            Return If(_currentDatabase.Length > 0, FileTypeSQLite, "")
        End Get
    End Property

    Friend Function CurrentConnectionString() As String
        If _currentDatabase.Length = 0 Then Return ""
        Return SQLiteConnectionString(_currentDatabase)
    End Function

    Friend Function SQLiteConnectionString(ByVal path As String) As String
        Return "Data Source=" & path & ";Version=3;"
    End Function

    ''' <summary>Makes the file the current database, with no checks (OpenDatabase checks the file first).</summary>
    Friend Sub SetCurrentDatabase(ByVal path As String)
        _currentDatabase = If(path, "")
    End Sub

    ''' <summary>Empty DataTable whose columns follow the pipe-delimited names and SQL types.</summary>
    Friend Function CreateEmptyTable(ByVal fldNames As String, ByVal fldTypes As String, ByVal tableName As String, Optional ByVal reserved As Boolean = False) As DataTable
        Dim tbl As New DataTable(tableName)
        Dim names() As String = fldNames.Split("|"c)
        Dim types() As String = fldTypes.Split("|"c)
        For i As Integer = 0 To names.GetUpperBound(0)
            If names(i).Length = 0 OrElse tbl.Columns.Contains(names(i)) Then Continue For
            Dim t As String = If(i <= types.GetUpperBound(0), types(i).ToUpper, "VARCHAR")
            Dim colType As Type = GetType(String)
            Select Case t
                Case "INT", "INTEGER" : colType = GetType(Long)
                Case "NUMERIC", "REAL", "FLOAT", "MONEY" : colType = GetType(Double)
                Case "IMAGE", "BLOB" : colType = GetType(Byte())
            End Select
            tbl.Columns.Add(names(i), colType)
        Next
        Return tbl
    End Function

    ''' <summary>SQLite column type for a design type.</summary>
    Friend Function SQLiteColumnType(ByVal fldType As String) As String
        Select Case fldType.ToUpper
            Case "INT", "INTEGER" : Return "INTEGER"
            Case "NUMERIC", "REAL", "FLOAT", "MONEY" : Return "REAL"
            Case "IMAGE", "BLOB" : Return "BLOB"
            Case Else : Return "TEXT"
        End Select
    End Function

    ''' <summary>A new unique key (32 hex characters).</summary>
    Friend Function CreateUniqueID() As String
        Return Guid.NewGuid.ToString("N").ToUpper
    End Function

    ''' <summary>
    ''' True when the connection string reaches a database. Only SQLite files can be checked here:
    ''' Access and SQL Server have no engine on this computer, so they are refused (with the reason
    ''' when showMessages).
    ''' </summary>
    Friend Function ValidateConnectionString(ByVal connStr As String, ByVal showMessages As Boolean) As Boolean
        Dim problem As String = ""
        Try
            Dim dbType As String = DatabaseTypeFromConnectionString(connStr)
            Select Case dbType
                Case FileTypeSQLite
                    Dim path As String = New SQLiteConnectionStringBuilder(connStr).DataSource
                    If Not IsSQLiteFile(path) OrElse gData.ReadDataTable(connStr, "SELECT name FROM sqlite_master", "", "", "", "", "", "", "", 1, False) Is Nothing Then
                        problem = "The database file cannot be opened: " & path
                    End If
                Case FileTypeAccess, FileTypeSQL, FileTypeSQLEXP
                    problem = NoEngineMessage(dbType)
                Case Else
                    problem = "The connection string is not recognised."
            End Select
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
            problem = "The connection string is not valid."
        End Try
        If problem.Length > 0 AndAlso showMessages Then
            MessageBox.Show(problem, "Cannot Connect", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return problem.Length = 0
    End Function

    ''' <summary>The FileType* constant a connection string is for; "" when it is empty or unknown.</summary>
    Friend Function DatabaseTypeFromConnectionString(ByVal connStr As String) As String
        Dim s As String = If(connStr, "").ToLower
        If s.Trim.Length = 0 Then Return ""
        If s.Contains("version=3") Then Return FileTypeSQLite
        If s.Contains("microsoft.jet") OrElse s.Contains("microsoft.ace") OrElse s.Contains(".mdb") OrElse s.Contains(".accdb") Then Return FileTypeAccess
        If s.Contains("sqlexpress") Then Return FileTypeSQLEXP
        If s.Contains("initial catalog=") OrElse s.Contains("server=") OrElse s.Contains("integrated security") OrElse s.Contains("trusted_connection") Then Return FileTypeSQL
        If s.Contains("data source=") Then Return FileTypeSQLite
        Return ""
    End Function

    ''' <summary>
    ''' Connection string for a source: an SQLite file (.sdb or any existing file), an Access file
    ''' (.mdb/.accdb, kept in Jet's form though no engine reads it here), else an SQL Server name
    ''' (trusted, or with the login and password). The last four flags are not used.
    ''' </summary>
    Friend Function CreateConnectionString(ByVal source As String, ByVal login As String, ByVal pwd As String, ByVal trusted As Boolean,
                                           ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean, ByVal b5 As Boolean) As String
        If String.IsNullOrEmpty(source) Then Return ""
        Dim ext As String = ""
        Try
            ext = System.IO.Path.GetExtension(source).ToLower
        Catch
        End Try
        If ext = ".mdb" OrElse ext = ".accdb" Then
            Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & source & ";" & If(pwd.Length > 0, "Jet OLEDB:Database Password=" & pwd & ";", "")
        End If
        If ext = DatabaseFileExtension OrElse System.IO.File.Exists(source) Then Return SQLiteConnectionString(source)
        If trusted OrElse login.Length = 0 Then Return "Server=" & source & ";Trusted_Connection=Yes;"
        Return "Server=" & source & ";User ID=" & login & ";Password=" & pwd & ";"
    End Function

    ''' <summary>
    ''' Lets the user pick a data source of the type. For SQLite an .sdb file is chosen: its path is
    ''' returned and connStr set to its connection string. Access and SQL Server have no engine
    ''' here: the user is told so and "" is returned. The four flags are not used.
    ''' </summary>
    Friend Function SelectDatabaseByType(ByRef connStr As String, ByVal dbType As String, ByVal b1 As Boolean, ByVal b2 As Boolean,
                                         ByVal b3 As Boolean, ByVal b4 As Boolean) As String
        Try
            Select Case dbType
                Case FileTypeSQLite
                    Dim path As String = gDialogs.ShowOpenDialog("Choose an SQLite Database", "SQLite Database (*.sdb)|*.sdb|All Files (*.*)|*.*")
                    If path.Length = 0 Then Return ""
                    If Not ValidateConnectionString(SQLiteConnectionString(path), True) Then Return ""
                    connStr = SQLiteConnectionString(path)
                    Return path
                Case FileTypeAccess, FileTypeSQL, FileTypeSQLEXP
                    MessageBox.Show(NoEngineMessage(dbType), dbType, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
        Return ""
    End Function

    ''' <summary>The first table after the query's FROM, without brackets or quotes; "" when there is none.</summary>
    Friend Function ReadTableNameFromQuery(ByVal query As String) As String
        Dim pos As Integer = FindKeyword(query, "FROM", 0)
        If pos < 0 Then Return ""
        Dim rest As String = query.Substring(pos + 4).TrimStart
        If rest.StartsWith("(") Then
            ' A subquery: its own first table.
            Return ReadTableNameFromQuery(rest.Substring(1))
        End If
        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(rest, "^((\[[^\]]*\]|""[^""]*""|`[^`]*`|[\w$]+)\.?)+")
        Dim parts() As String = m.Value.TrimEnd("."c).Split("."c)
        Return UnquoteName(parts(parts.GetUpperBound(0)))
    End Function

    ''' <summary>
    ''' The column names a SELECT returns: the alias after AS, else the column's own name, else the
    ''' expression's text. "*" and "table.*" are read from the table in the current database.
    ''' </summary>
    Friend Function ReadFieldNamesFromQuery(ByVal query As String) As String()
        Dim names As New List(Of String)
        Try
            Dim selPos As Integer = FindKeyword(query, "SELECT", 0)
            If selPos < 0 Then Return names.ToArray
            Dim startPos As Integer = selPos + 6
            Dim fromPos As Integer = FindKeyword(query, "FROM", startPos)
            Dim selList As String = If(fromPos < 0, query.Substring(startPos), query.Substring(startPos, fromPos - startPos)).Trim
            selList = System.Text.RegularExpressions.Regex.Replace(selList, "^(DISTINCT|ALL)\s+", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            For Each item As String In SplitTopLevel(selList, ","c)
                item = item.Trim
                If item.Length = 0 Then Continue For
                Dim asPos As Integer = FindKeyword(item, "AS", 0)
                If asPos >= 0 Then
                    names.Add(UnquoteName(item.Substring(asPos + 2).Trim))
                ElseIf item.EndsWith("*") Then
                    Dim tbl As String = If(item.Length > 1, UnquoteName(item.Substring(0, item.Length - 2)), ReadTableNameFromQuery(query))
                    Dim cols As DataTable = gData.ReadDataTable(CurrentConnectionString(), "SELECT * FROM [" & tbl & "]", "", "", "", "", "", "", "", 1, False)
                    If cols IsNot Nothing Then
                        For Each c As DataColumn In cols.Columns
                            names.Add(c.ColumnName)
                        Next
                    End If
                ElseIf System.Text.RegularExpressions.Regex.IsMatch(item, "^((\[[^\]]*\]|""[^""]*""|`[^`]*`|[\w$]+)\.?)+$") Then
                    Dim parts() As String = item.Split("."c)
                    names.Add(UnquoteName(parts(parts.GetUpperBound(0))))
                Else
                    names.Add(item)
                End If
            Next
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, query)
        End Try
        Return names.ToArray
    End Function

    ''' <summary>
    ''' ANDs the condition into the query's WHERE clause, e.g. "SELECT * FROM T WHERE a = 1 ORDER
    ''' BY b" and "c = 2" give "SELECT * FROM T WHERE (a = 1) AND (c = 2) ORDER BY b". A query
    ''' without WHERE gets one before its GROUP BY, HAVING, ORDER BY or LIMIT.
    ''' </summary>
    Friend Function InsertAdditionalQry(ByVal query As String, ByVal whereText As String) As String
        If String.IsNullOrEmpty(whereText) OrElse whereText.Trim.Length = 0 Then Return query
        query = query.Trim.TrimEnd(";"c)
        Dim wherePos As Integer = FindKeyword(query, "WHERE", 0)
        Dim endPos As Integer = ClauseEnd(query, Math.Max(wherePos, 0), "GROUP\s+BY", "HAVING", "ORDER\s+BY", "LIMIT")
        Dim rest As String = query.Substring(endPos).Trim
        If wherePos >= 0 Then
            Dim cond As String = query.Substring(wherePos + 5, endPos - wherePos - 5).Trim
            Return (query.Substring(0, wherePos) & "WHERE (" & cond & ") AND (" & whereText.Trim & ") " & rest).Trim
        End If
        Return (query.Substring(0, endPos).TrimEnd & " WHERE " & whereText.Trim & " " & rest).Trim
    End Function

    ''' <summary>
    ''' Adds calculated columns ("SUM(x) AS Total, ...") to the end of the query's SELECT list,
    ''' before its FROM.
    ''' </summary>
    Friend Function InsertCalculatedFields(ByVal query As String, ByVal calcText As String) As String
        Dim calc As String = If(calcText, "").Trim.TrimStart(","c).Trim
        If calc.Length = 0 Then Return query
        Dim fromPos As Integer = FindKeyword(query, "FROM", 0)
        If fromPos < 0 Then Return query.TrimEnd & ", " & calc
        Return query.Substring(0, fromPos).TrimEnd & ", " & calc & " " & query.Substring(fromPos)
    End Function

    ''' <summary>
    ''' Adds grouping ("GROUP BY a, b" or just "a, b", optionally with HAVING) before the query's
    ''' ORDER BY or LIMIT. A query already grouped gets the new columns after its own.
    ''' </summary>
    Friend Function InsertGroupByText(ByVal query As String, ByVal groupText As String) As String
        Dim grp As String = If(groupText, "").Trim
        If grp.Length = 0 Then Return query
        query = query.Trim.TrimEnd(";"c)
        grp = System.Text.RegularExpressions.Regex.Replace(grp, "^GROUP\s+BY\s+", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim groupPos As Integer = FindKeyword(query, "GROUP\s+BY", 0)
        If groupPos >= 0 Then
            Dim endPos As Integer = ClauseEnd(query, groupPos, "HAVING", "ORDER\s+BY", "LIMIT")
            Return (query.Substring(0, endPos).TrimEnd & ", " & grp & " " & query.Substring(endPos).Trim).Trim
        End If
        Dim insPos As Integer = ClauseEnd(query, 0, "HAVING", "ORDER\s+BY", "LIMIT")
        Return (query.Substring(0, insPos).TrimEnd & " GROUP BY " & grp & " " & query.Substring(insPos).Trim).Trim
    End Function

    ''' <summary>
    ''' The display/format code for a .NET type name, as gText.FormatDisplayText and the report
    ''' filters take it: "dt" for System.DateTime, "n" for numbers (written as they are, unquoted),
    ''' "" for text and everything else (quoted). The flag is not used.
    ''' </summary>
    Friend Function TranslateSystemTypeToCustom(ByVal systemTypeName As String, ByVal reserved As Boolean) As String
        Select Case If(systemTypeName, "")
            Case "System.DateTime"
                Return "dt"
            Case "System.Int16", "System.Int32", "System.Int64", "System.Byte", "System.Double", "System.Single", "System.Decimal"
                Return "n"
            Case Else
                Return ""
        End Select
    End Function

    Friend Function ShowQueryBuilder(ByRef query As String, ByRef calcQuery As String, ByRef groupQuery As String, ByVal dbType As String,
                                     ByRef keyField As String, ByVal connStr As String) As Boolean
        Dim frm As New dlgQueryBuilder
        Return frm.ShowQueryBuilder(query, calcQuery, groupQuery, dbType, keyField, connStr)
    End Function

    ''' <summary>
    ''' Asks for the value of each @PROMPT(question) in the query and puts the answer in its place
    ''' (single quotes doubled). An empty answer cancels: the query becomes "CANCELLED" and False is
    ''' returned. A query without prompts passes unchanged.
    ''' </summary>
    Friend Function ShowQueryPrompt(ByRef query As String, ByVal connStr As String, ByVal keyID As String) As Boolean
        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(query, "@PROMPT\(([^)]*)\)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Do While m.Success
            Dim answer As String = InputBox(m.Groups(1).Value, "Report Query")
            If answer.Length = 0 Then
                query = "CANCELLED"
                Return False
            End If
            query = query.Replace(m.Value, answer.Replace("'", "''"))
            m = System.Text.RegularExpressions.Regex.Match(query, "@PROMPT\(([^)]*)\)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Shows the SQL Server settings (server, database, login) kept in System_Settings and saves
    ''' them when the user clicks Save.
    ''' </summary>
    Friend Sub PromptUserToUpdateServerInfo(ByVal showMessages As Boolean)
        Dim keys() As String = {"SQLServer_Server", "SQLServer_Database", "SQLServer_Login"}
        Dim captions() As String = {"Server:", "Database:", "Login Name:"}
        Try
            Using frm As New Form With {.Text = "SQL Server", .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False,
                                        .MaximizeBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent,
                                        .ClientSize = New Size(380, 160)}
                Dim boxes As New List(Of TextBox)
                For i As Integer = 0 To keys.GetUpperBound(0)
                    frm.Controls.Add(New Label With {.Text = captions(i), .AutoSize = True, .Location = New Point(12, 15 + i * 32)})
                    Dim txt As New TextBox With {.Text = gBase.ReadSystemSetting(keys(i)), .Width = 255, .Location = New Point(110, 12 + i * 32)}
                    boxes.Add(txt)
                    frm.Controls.Add(txt)
                Next
                Dim btnSave As New Button With {.Text = "Save", .DialogResult = DialogResult.OK, .Location = New Point(204, 122)}
                Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(290, 122)}
                frm.Controls.Add(btnSave)
                frm.Controls.Add(btnCancel)
                frm.AcceptButton = btnSave
                frm.CancelButton = btnCancel
                If frm.ShowDialog() = DialogResult.OK Then
                    Dim saved As Boolean = True
                    For i As Integer = 0 To keys.GetUpperBound(0)
                        saved = gBase.SaveSystemSetting(keys(i), boxes(i).Text.Trim) And saved
                    Next
                    If showMessages OrElse Not saved Then
                        MessageBox.Show(If(saved, "The server settings were saved.", "The server settings were not saved."), "SQL Server",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End Using
        Catch ex As Exception
            gLogs.WriteToLog(ex, showMessages, "")
        End Try
    End Sub

    ''' <summary>The system tables without a table class: name, pipe-delimited columns and their types.</summary>
    Private Function FixedSystemTables() As String()()
        Return New String()() {
            New String() {gBase._tblSysSettings, "KeyID|Setting_Key|Setting_Value", "VARCHAR|VARCHAR|TEXT"},
            New String() {gApp.StickyNoteTable, "KeyID|IsDeleted|Table_Name|Record_KeyID|Note_Text|EditDate", "VARCHAR|VARCHAR|VARCHAR|VARCHAR|TEXT|NUMERIC"},
            New String() {gBase._tblSysAttachments, "KeyID|IsDeleted|Table_Name|Record_KeyID|File_Name|File_Data|EditDate", "VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|IMAGE|NUMERIC"}}
    End Function

    ''' <summary>
    ''' Every table a database of this program holds: the tables with a table class, then the
    ''' fixed system tables.
    ''' </summary>
    Friend Function AllDatabaseTableNames() As List(Of String)
        Dim names As List(Of String) = gBase.AppTableNames()
        For Each t As String() In FixedSystemTables()
            names.Add(t(0))
        Next
        Return names
    End Function

    ''' <summary>
    ''' The column names and types of a table class's design, as InitializeDesign sets them. Custom
    ''' options are switched off first: they change labels only, and belong to an open database.
    ''' Should InitializeDesign stop early (it logs the error), the class's own design strings are
    ''' read instead. False for a table without a class.
    ''' </summary>
    Friend Function ReadTableDesign(ByVal tableName As String, ByRef fldNames As String, ByRef fldTypes As String) As Boolean
        Const flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        fldNames = "" : fldTypes = ""
        Dim obj As objTbl = gBase.CreateTableObject(tableName)
        If obj Is Nothing Then Return False
        Dim fi As Reflection.FieldInfo = obj.GetType.GetField("_usingCustomOptions", flags)
        If fi IsNot Nothing Then fi.SetValue(obj, False)
        obj.InitializeDesign()
        fldNames = obj._fldNames
        fldTypes = obj._fldTypes
        If fldNames.Length = 0 Then
            fldNames = CStr(obj.GetType.GetField("_fldNamesEx", flags).GetValue(obj))
            fldTypes = CStr(obj.GetType.GetField("_fldTypesEx", flags).GetValue(obj))
        End If
        obj.CloseTableObject()
        Return fldNames.Length > 0
    End Function

    ''' <summary>CREATE TABLE for the pipe-delimited design; KeyID is the primary key.</summary>
    Private Function CreateTableSql(ByVal tableName As String, ByVal fldNames As String, ByVal fldTypes As String) As String
        Dim names() As String = fldNames.Split("|"c)
        Dim types() As String = fldTypes.Split("|"c)
        Dim cols As New List(Of String)
        Dim seen As New List(Of String)
        For i As Integer = 0 To names.GetUpperBound(0)
            If names(i).Length = 0 OrElse seen.Contains(names(i)) Then Continue For
            seen.Add(names(i))
            Dim t As String = If(i <= types.GetUpperBound(0), types(i), FLDTYPE_VARCHAR)
            cols.Add("[" & names(i) & "] " & SQLiteColumnType(t) & If(names(i) = "KeyID", " PRIMARY KEY", ""))
        Next
        Return "CREATE TABLE [" & tableName & "] (" & String.Join(", ", cols) & ")"
    End Function

    ''' <summary>
    ''' Creates a new SQLite database file (.sdb) holding every table of the program: one per table
    ''' class, built from its design (_fldNames/_fldTypes), and the fixed system tables. Then the
    ''' shipped default reports are restored into System_Reports. The current database stays as it
    ''' was; open the new one with OpenDatabase. An existing file is never overwritten.
    ''' Column types: VARCHAR and TEXT become TEXT, INT INTEGER, NUMERIC REAL, IMAGE BLOB, and
    ''' DATETIME becomes TEXT holding the ISO form "yyyy-MM-dd HH:mm:ss" (or "yyyy-MM-dd"), so that
    ''' SQLite's text comparison and ORDER BY order dates correctly: dates are written in that form.
    ''' </summary>
    Friend Function CreateNewDatabase(ByVal path As String) As Boolean
        Dim created As Boolean = False
        Try
            If String.IsNullOrEmpty(path) OrElse System.IO.File.Exists(path) Then
                gLogs.WriteErrorLog("CreateNewDatabase: no file name, or the file exists already (" & path & ")", "", False)
                Return False
            End If
            Dim folder As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(path))
            If Not System.IO.Directory.Exists(folder) Then System.IO.Directory.CreateDirectory(folder)

            Dim statements As New List(Of String)
            For Each tableName As String In gBase.AppTableNames()
                Dim fldNames As String = "", fldTypes As String = ""
                If Not ReadTableDesign(tableName, fldNames, fldTypes) Then Throw New InvalidOperationException("No design for table " & tableName)
                statements.Add(CreateTableSql(tableName, fldNames, fldTypes))
            Next
            For Each t As String() In FixedSystemTables()
                statements.Add(CreateTableSql(t(0), t(1), t(2)))
            Next

            SQLiteConnection.CreateFile(path)
            Using cn As New SQLiteConnection(SQLiteConnectionString(path))
                cn.Open()
                Using tr As SQLiteTransaction = cn.BeginTransaction()
                    For Each sql As String In statements
                        Using cmd As New SQLiteCommand(sql, cn, tr)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tr.Commit()
                End Using
            End Using
            created = True
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, path)
            Try
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
            Catch
            End Try
        End Try

        If created Then
            ' The default reports go into the new file, which is made current only for this step.
            ' A failure here leaves a working database without reports, so it is only logged.
            Dim previous As String = _currentDatabase
            Try
                _currentDatabase = path
                gResource.RestoreTableData(gBase._tblSysReports)
            Catch ex As Exception
                gLogs.WriteToLog(ex, False, "Default reports were not restored into " & path)
            Finally
                _currentDatabase = previous
            End Try
        End If
        Return created
    End Function

    ''' <summary>
    ''' Position of a keyword (a regex such as "ORDER\s+BY") standing as a whole word at the top
    ''' level of the query, from startAt on: not inside brackets, quotes or parentheses. -1 if none.
    ''' </summary>
    Private Function FindKeyword(ByVal query As String, ByVal pattern As String, ByVal startAt As Integer) As Integer
        Dim rx As New System.Text.RegularExpressions.Regex("\G" & pattern & "(?![\w$])", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim depth As Integer = 0
        Dim closer As Char = Nothing
        For i As Integer = Math.Max(startAt, 0) To query.Length - 1
            Dim c As Char = query(i)
            If closer <> Nothing Then
                If c = closer Then closer = Nothing
                Continue For
            End If
            Select Case c
                Case "'"c, """"c, "`"c : closer = c
                Case "["c : closer = "]"c
                Case "("c : depth += 1
                Case ")"c : depth -= 1
                Case Else
                    If depth = 0 AndAlso (i = 0 OrElse Not (Char.IsLetterOrDigit(query(i - 1)) OrElse query(i - 1) = "_"c OrElse query(i - 1) = "$"c)) Then
                        If rx.IsMatch(query, i) Then Return i
                    End If
            End Select
        Next
        Return -1
    End Function

    ''' <summary>Where the clause that starts at startAt ends: the first of the following keywords, else the query's end.</summary>
    Private Function ClauseEnd(ByVal query As String, ByVal startAt As Integer, ByVal ParamArray keywords() As String) As Integer
        Dim endPos As Integer = query.Length
        For Each k As String In keywords
            Dim p As Integer = FindKeyword(query, k, startAt + 1)
            If p >= 0 AndAlso p < endPos Then endPos = p
        Next
        Return endPos
    End Function

    ''' <summary>Splits at the separator where it stands outside parentheses, brackets and quotes.</summary>
    Private Function SplitTopLevel(ByVal text As String, ByVal separator As Char) As List(Of String)
        Dim items As New List(Of String)
        Dim depth As Integer = 0
        Dim closer As Char = Nothing
        Dim start As Integer = 0
        For i As Integer = 0 To text.Length - 1
            Dim c As Char = text(i)
            If closer <> Nothing Then
                If c = closer Then closer = Nothing
            ElseIf c = "'"c OrElse c = """"c OrElse c = "`"c Then
                closer = c
            ElseIf c = "["c Then
                closer = "]"c
            ElseIf c = "("c Then
                depth += 1
            ElseIf c = ")"c Then
                depth -= 1
            ElseIf c = separator AndAlso depth = 0 Then
                items.Add(text.Substring(start, i - start))
                start = i + 1
            End If
        Next
        items.Add(text.Substring(start))
        Return items
    End Function

    ''' <summary>A table or column name without its [brackets], "quotes" or `backticks`.</summary>
    Private Function UnquoteName(ByVal name As String) As String
        name = name.Trim
        If name.Length >= 2 AndAlso ((name.StartsWith("[") AndAlso name.EndsWith("]")) OrElse (name.StartsWith("""") AndAlso name.EndsWith("""")) OrElse (name.StartsWith("`") AndAlso name.EndsWith("`"))) Then
            Return name.Substring(1, name.Length - 2)
        End If
        Return name
    End Function

    ''' <summary>What the user is told when choosing a database type this computer has no engine for.</summary>
    Friend Function NoEngineMessage(ByVal dbType As String) As String
        Return "There is no " & dbType & " database engine on this computer. Only SQLite databases (" & DatabaseFileExtension & " files) can be opened here."
    End Function

    ''' <summary>True when the file exists and starts with the SQLite file header.</summary>
    Friend Function IsSQLiteFile(ByVal path As String) As Boolean
        Try
            If String.IsNullOrEmpty(path) OrElse Not System.IO.File.Exists(path) Then Return False
            Dim header(15) As Byte
            Using fs As New System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                If fs.Read(header, 0, 16) < 16 Then Return False
            End Using
            Return System.Text.Encoding.ASCII.GetString(header) = "SQLite format 3" & Chr(0)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, path)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens a database file: it must be an SQLite file holding every table of this program
    ''' (AllDatabaseTableNames). It then becomes the current database, the last database and the
    ''' first of the recent list. Otherwise False, and the reason is shown when showMessages.
    ''' </summary>
    Friend Function OpenDatabase(ByVal path As String, ByVal showMessages As Boolean) As Boolean
        Dim problem As String = ""
        Try
            Dim ext As String = If(String.IsNullOrEmpty(path), "", System.IO.Path.GetExtension(path).ToLower)
            If String.IsNullOrEmpty(path) OrElse Not System.IO.File.Exists(path) Then
                problem = "The database file was not found."
            ElseIf ext = ".mdb" OrElse ext = ".accdb" Then
                problem = NoEngineMessage(FileTypeAccess)
            ElseIf Not IsSQLiteFile(path) Then
                problem = "This file is not a database."
            Else
                path = System.IO.Path.GetFullPath(path)
                Dim tbls As String = "|" & ReadTableList(SQLiteConnectionString(path)).ToLower & "|"
                Dim missing As New List(Of String)
                For Each t As String In AllDatabaseTableNames()
                    If Not tbls.Contains("|" & t.ToLower & "|") Then missing.Add(t)
                Next
                If missing.Count > 0 Then problem = "This database was not made by this program; it has no " & String.Join(", ", missing) & " table."
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, path)
            problem = "The database cannot be opened: " & ex.Message
        End Try

        If problem.Length > 0 Then
            gLogs.WriteErrorLog("OpenDatabase " & path & ": " & problem, "", False)
            If showMessages Then MessageBox.Show(problem & vbCrLf & vbCrLf & path, "Cannot Open Database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        SetCurrentDatabase(path)
        gPrefs.UserPrefSave("Database", "LastDatabase", path)
        Dim recent As List(Of String) = RecentDatabases()
        recent.Remove(path)
        recent.Insert(0, path)
        If recent.Count > 10 Then recent.RemoveRange(10, recent.Count - 10)
        gPrefs.UserPrefSave("Database", "RecentDatabases", String.Join("|", recent))
        Return True
    End Function

    ''' <summary>Pipe list of the tables (and views when asked) in a database, by name; "" when it cannot be read.</summary>
    Friend Function ReadTableList(ByVal connStr As String, Optional ByVal includeViews As Boolean = False) As String
        Dim sql As String = "SELECT name FROM sqlite_master WHERE type IN ('table'" & If(includeViews, ", 'view'", "") & ") AND name NOT LIKE 'sqlite_%' ORDER BY name"
        Dim tbl As DataTable = gData.ReadDataTable(connStr, sql)
        If tbl Is Nothing Then Return ""
        Dim names As New List(Of String)
        For Each rw As DataRow In tbl.Rows
            names.Add(rw(0).ToString)
        Next
        Return String.Join("|", names)
    End Function

    ''' <summary>The recently opened databases, newest first (preferences "Database", "RecentDatabases").</summary>
    Friend Function RecentDatabases() As List(Of String)
        Dim recent As New List(Of String)
        For Each p As String In gPrefs.UserPrefRead("Database", "RecentDatabases").Split("|"c)
            If p.Length > 0 AndAlso Not recent.Contains(p) Then recent.Add(p)
        Next
        Return recent
    End Function

    ''' <summary>
    ''' The folder a backup goes to: the folder chosen in the preferences ("Backup",
    ''' "BackupFolder"), or for the cloud the cloud stand-in folder ("Backup", "CloudFolder",
    ''' default "CloudBackup" in the application-data folder). "" when no folder is chosen.
    ''' </summary>
    Friend Function BackupFolder(ByVal toCloud As Boolean) As String
        If toCloud Then
            Dim cloud As String = gPrefs.UserPrefRead("Backup", "CloudFolder")
            If cloud.Length = 0 Then cloud = System.IO.Path.Combine(gPrefs.AppDataFolder(), "CloudBackup")
            Return cloud
        End If
        Return gPrefs.UserPrefRead("Backup", "BackupFolder")
    End Function

End Module
