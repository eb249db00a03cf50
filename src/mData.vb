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

    ''' <summary>Makes the file the current database (no checks; see the database issue for opening).</summary>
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

    Friend Function ValidateConnectionString(ByVal connStr As String, ByVal showMessages As Boolean) As Boolean
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function DatabaseTypeFromConnectionString(ByVal connStr As String) As String
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function CreateConnectionString(ByVal source As String, ByVal login As String, ByVal pwd As String, ByVal trusted As Boolean,
                                           ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean, ByVal b5 As Boolean) As String
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function SelectDatabaseByType(ByRef connStr As String, ByVal dbType As String, ByVal b1 As Boolean, ByVal b2 As Boolean,
                                         ByVal b3 As Boolean, ByVal b4 As Boolean) As String
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function ReadTableNameFromQuery(ByVal query As String) As String
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function ReadFieldNamesFromQuery(ByVal query As String) As String()
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function InsertAdditionalQry(ByVal query As String, ByVal whereText As String) As String
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function InsertCalculatedFields(ByVal query As String, ByVal calcText As String) As String
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function InsertGroupByText(ByVal query As String, ByVal groupText As String) As String
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function TranslateSystemTypeToCustom(ByVal systemTypeName As String, ByVal reserved As Boolean) As String
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Function

    Friend Function ShowQueryBuilder(ByRef query As String, ByRef calcQuery As String, ByRef groupQuery As String, ByVal dbType As String,
                                     ByRef keyField As String, ByVal connStr As String) As Boolean
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print, utilities and report settings")
    End Function

    Friend Function ShowQueryPrompt(ByRef query As String, ByVal connStr As String, ByVal keyID As String) As Boolean
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print, utilities and report settings")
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

End Module
