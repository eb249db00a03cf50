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

    Friend Sub PromptUserToUpdateServerInfo(ByVal showMessages As Boolean)
        Throw New NotImplementedException("Setup Wizard: every tab of dlgSetup works")
    End Sub

End Module
