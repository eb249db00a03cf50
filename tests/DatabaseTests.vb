Imports System.IO

''' <summary>The database: new and open SQLite files, settings, queries and backups.</summary>
Public Class DatabaseTests

    ''' <summary>A new database file in the test's data folder.</summary>
    Private Function NewDatabase() As String
        ' Every call makes a new folder, so the fixed name never clashes; the backup test relies
        ' on this name in its "Company_*.sdb" pattern.
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "Company.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        Return path
    End Function

    <Fact>
    Public Sub NewDatabaseHoldsEveryTableWithTheDesignColumns()
        Dim path As String = NewDatabase()
        Dim connStr As String = mData.SQLiteConnectionString(path)
        For Each tableName As String In mData.AllDatabaseTableNames()
            ' Each table must open with SELECT *, since ReadDataTable gives Nothing on failure.
            ' When a design is known, its "|"-separated names must match the columns in order.
            Dim tbl As DataTable = gData.ReadDataTable(connStr, "SELECT * FROM [" & tableName & "]")
            Assert.NotNull(tbl)
            Dim fldNames As String = "", fldTypes As String = ""
            If mData.ReadTableDesign(tableName, fldNames, fldTypes) Then
                Assert.Equal(fldNames.Split("|"c), tbl.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray)
            End If
        Next
        ' A second database is never written over an existing file.
        Assert.False(mData.CreateNewDatabase(path))
    End Sub

    <Fact>
    Public Sub SystemSettingIsSavedAndReadBack()
        mData.SetCurrentDatabase(NewDatabase())
        ' No setting exists before the first save. The second save writes a value holding an
        ' apostrophe, which must come back unchanged; with no current database, the read gives
        ' empty again.
        Assert.Equal("", gBase.ReadSystemSetting("NetBIOS"))
        Assert.True(gBase.SaveSystemSetting("NetBIOS", "Yes"))
        Assert.True(gBase.SaveSystemSetting("NetBIOS", "No's", False, "", False))
        Assert.Equal("No's", gBase.ReadSystemSetting("NetBIOS"))
        ' Wrapping both sides in pipes makes the match a whole table name, not part of a longer
        ' name.
        Assert.Contains("|Contacts|", "|" & gBase.AppAllTables(False) & "|")
        mData.SetCurrentDatabase("")
        Assert.Equal("", gBase.ReadSystemSetting("NetBIOS"))
    End Sub

    <Fact>
    Public Sub RestartReopensLastDatabaseAndMainWindowShowsIt()
        Dim path As String = NewDatabase()
        ' OpenDatabase records the file as the last and most recent database, so once the current
        ' database is cleared, ApplicationOpen must reopen it.
        Assert.True(mData.OpenDatabase(path, False))
        mData.SetCurrentDatabase("")
        Assert.True(gApp.ApplicationOpen())
        Assert.Equal(path, mData.CurrentDatabase)
        Assert.Equal(path, mData.RecentDatabases()(0))
        Dim frm As New fMain
        frm.ShowCurrentPath(mData.CurrentDatabase)
        Assert.Equal(path, frm.lblDB.Text)
        Assert.Equal(Cursors.Hand, frm.lblDB.Cursor)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub FileThatIsNotADatabaseIsRefused()
        Dim folder As String = TestDb.NewDataFolder()
        mData.SetCurrentDatabase("")
        Dim textFile As String = IO.Path.Combine(folder, "notes.sdb")
        File.WriteAllText(textFile, "not a database")
        Dim foreignDb As String = IO.Path.Combine(folder, "other.sdb")
        gData.ExecuteUpdateQuery(mData.SQLiteConnectionString(foreignDb), "CREATE TABLE T (a TEXT)")
        ' Refused in turn: a text file, an SQLite file without the program's tables, a missing
        ' file and an Access file. None of them may become current.
        For Each p As String In {textFile, foreignDb, IO.Path.Combine(folder, "missing.sdb"), IO.Path.Combine(folder, "old.mdb")}
            Assert.False(mData.OpenDatabase(p, False))
        Next
        Assert.Equal("", mData.CurrentDatabase)
        ' A last database that cannot open makes start-up fail. The Jet string is recognised as
        ' Access but is still not valid, and neither is an SQLite string pointing at the text
        ' file.
        gPrefs.UserPrefSave("Database", "LastDatabase", textFile)
        Assert.False(gApp.ApplicationOpen())
        Assert.Equal(mData.FileTypeAccess, mData.DatabaseTypeFromConnectionString("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=c:\old.mdb;"))
        Assert.False(mData.ValidateConnectionString("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=c:\old.mdb;", False))
        Assert.False(mData.ValidateConnectionString(mData.SQLiteConnectionString(textFile), False))
    End Sub

    <Fact>
    Public Sub ReadDataTableHonoursFilterSortAndRowCount()
        Dim connStr As String = mData.SQLiteConnectionString(NewDatabase())
        For Each c As String() In {New String() {"Ann", "Customer", "No"}, New String() {"Bob", "Customer", "No"}, New String() {"Cy", "Insurer", "No"}, New String() {"Di", "Customer", "Yes"}}
            ' Four contacts are inserted, one of them (Di) marked deleted; each insert must report
            ' one row written.
            Dim prms As New Dictionary(Of String, Object) From {{"@id", mData.CreateUniqueID()}, {"@n", c(0)}, {"@t", c(1)}, {"@d", c(2)}}
            Assert.Equal(1, gData.ExecuteUpdateQuery(connStr, "INSERT INTO Contacts (KeyID, Last_Name, Contact_Type, IsDeleted) VALUES (@id, @n, @t, @d)", False, False, prms))
        Next
        Dim sql As String = "SELECT Last_Name, IsDeleted FROM Contacts WHERE Contact_Type = @t"
        Dim p As New Dictionary(Of String, Object) From {{"@t", "Customer"}}
        ' FILTER_ACTIVE drops Di, the parameter keeps only customers, and the descending sort
        ' gives Bob, Ann. A row count of 1 with an ascending sort leaves only Ann. A missing table
        ' gives Nothing rather than throwing.
        Dim tbl As DataTable = gData.ReadDataTable(connStr, sql, mData.FILTER_ACTIVE, "Contacts", "Last_Name DESC", "", "", "", "", 0, False, p)
        Assert.Equal({"Bob", "Ann"}, tbl.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray)
        tbl = gData.ReadDataTable(connStr, sql, mData.FILTER_ACTIVE, "Contacts", "Last_Name ASC", "", "", "", "", 1, False, p)
        Assert.Equal(1, tbl.Rows.Count)
        Assert.Equal("Ann", tbl.Rows(0)(0))
        Assert.Null(gData.ReadDataTable(connStr, "SELECT * FROM NoSuchTable"))
    End Sub

    <Fact>
    Public Sub QueryHelpersWorkWithAndWithoutClauses()
        mData.SetCurrentDatabase(NewDatabase())
        Dim plain As String = "SELECT [Contacts].Last_Name, City AS Town FROM [Contacts]"
        Dim full As String = "SELECT Contact_Type, COUNT(*) AS N FROM Contacts c WHERE City = 'A' OR City = 'B' GROUP BY Contact_Type ORDER BY Contact_Type"

        ' With no WHERE, the filter is appended. With an existing WHERE, both conditions are
        ' parenthesised and joined by AND, and the clause goes before GROUP BY and ORDER BY.
        Assert.Equal("SELECT [Contacts].Last_Name, City AS Town FROM [Contacts] WHERE IsDeleted = 'No'", mData.InsertAdditionalQry(plain, mData.FILTER_ACTIVE))
        Assert.Equal("SELECT Contact_Type, COUNT(*) AS N FROM Contacts c WHERE (City = 'A' OR City = 'B') AND (IsDeleted = 'No') GROUP BY Contact_Type ORDER BY Contact_Type",
                     mData.InsertAdditionalQry(full, mData.FILTER_ACTIVE))
        Assert.Equal("SELECT a FROM T WHERE b = 1 ORDER BY a", mData.InsertAdditionalQry("SELECT a FROM T ORDER BY a", "b = 1"))

        ' Calculated fields go at the end of the select list, and the quoted ' FROM ' in the WHERE
        ' is not taken for the FROM keyword. GROUP BY text goes before ORDER BY, and a bare column
        ' is added to an existing GROUP BY after a comma.
        Assert.Equal("SELECT a, SUM(x) AS S FROM T WHERE (b = ' FROM ') GROUP BY a", mData.InsertCalculatedFields("SELECT a FROM T WHERE (b = ' FROM ') GROUP BY a", ", SUM(x) AS S"))
        Assert.Equal("SELECT a, COUNT(*) AS N FROM T GROUP BY a ORDER BY a", mData.InsertGroupByText("SELECT a, COUNT(*) AS N FROM T ORDER BY a", "GROUP BY a"))
        Assert.Equal("SELECT a, b FROM T GROUP BY a, b", mData.InsertGroupByText("SELECT a, b FROM T GROUP BY a", "b"))

        ' Names come back without brackets, table prefixes or aliases: the table alias c is
        ' dropped, AS names replace the columns, a query with no FROM gives empty, and * expands
        ' to the table's columns.
        Assert.Equal("Contacts", mData.ReadTableNameFromQuery(plain))
        Assert.Equal("Contacts", mData.ReadTableNameFromQuery(full))
        Assert.Equal("", mData.ReadTableNameFromQuery("SELECT 1"))
        Assert.Equal({"Last_Name", "Town"}, mData.ReadFieldNamesFromQuery(plain))
        Assert.Equal({"Contact_Type", "N"}, mData.ReadFieldNamesFromQuery(full))
        Assert.Equal({"KeyID", "Setting_Key", "Setting_Value"}, mData.ReadFieldNamesFromQuery("SELECT * FROM System_Settings"))

        ' The built queries run.
        Dim connStr As String = mData.CurrentConnectionString
        Assert.NotNull(gData.ReadDataTable(connStr, mData.InsertAdditionalQry(full, mData.FILTER_ACTIVE)))
        Assert.NotNull(gData.ReadDataTable(connStr, mData.InsertGroupByText(mData.InsertCalculatedFields("SELECT Contact_Type FROM Contacts ORDER BY Contact_Type", "COUNT(*) AS N"), "Contact_Type")))
        ' DateTime maps to "dt", while String maps to an empty string.
        Assert.Equal("dt", mData.TranslateSystemTypeToCustom("System.DateTime", True))
        Assert.Equal("", mData.TranslateSystemTypeToCustom("System.String", True))
        mData.SetCurrentDatabase("")
    End Sub

    <Fact>
    Public Sub BackupCopiesTheDatabaseIntoTheChosenFolder()
        Dim path As String = NewDatabase()
        mData.SetCurrentDatabase(path)
        Dim main As New baseMain
        ' No folder chosen: nothing happens.
        main.BackupDatabase(False, False)
        Dim folder As String = IO.Path.Combine(IO.Path.GetDirectoryName(path), "Backups")
        Assert.False(Directory.Exists(folder))
        ' Once the folder is saved as a preference, a single copy matching "Company_*.sdb" appears
        ' in it.
        gPrefs.UserPrefSave("Backup", "BackupFolder", folder)
        main.BackupDatabase(False, False)
        Dim copies() As String = Directory.GetFiles(folder, "Company_*.sdb")
        Assert.Single(copies)
        ' Opening the copy proves it is a valid database and makes it current, which is why the
        ' original is made current again before the next backup.
        Assert.True(mData.OpenDatabase(copies(0), False))
        ' The cloud stand-in folder.
        mData.SetCurrentDatabase(path)
        ' With True as the first argument, the copy lands in the CloudBackup folder under the app
        ' data folder.
        main.BackupDatabase(True, False)
        Assert.Single(Directory.GetFiles(IO.Path.Combine(gPrefs.AppDataFolder(), "CloudBackup"), "Company_*.sdb"))
        main.Dispose()
        mData.SetCurrentDatabase("")
    End Sub

End Class
