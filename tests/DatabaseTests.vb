Imports System.IO

''' <summary>The database: new and open SQLite files, settings, queries and backups.</summary>
Public Class DatabaseTests

    ''' <summary>A new database file in the test's data folder.</summary>
    Private Function NewDatabase() As String
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "Company.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        Return path
    End Function

    <Fact>
    Public Sub NewDatabaseHoldsEveryTableWithTheDesignColumns()
        Dim path As String = NewDatabase()
        Dim connStr As String = mData.SQLiteConnectionString(path)
        For Each tableName As String In mData.AllDatabaseTableNames()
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
        Assert.Equal("", gBase.ReadSystemSetting("NetBIOS"))
        Assert.True(gBase.SaveSystemSetting("NetBIOS", "Yes"))
        Assert.True(gBase.SaveSystemSetting("NetBIOS", "No's", False, "", False))
        Assert.Equal("No's", gBase.ReadSystemSetting("NetBIOS"))
        Assert.Contains("|Contacts|", "|" & gBase.AppAllTables(False) & "|")
        mData.SetCurrentDatabase("")
        Assert.Equal("", gBase.ReadSystemSetting("NetBIOS"))
    End Sub

End Class
