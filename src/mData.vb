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

End Module
