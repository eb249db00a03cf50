''' <summary>The Setup Wizard (dlgSetup) driven through its own methods and controls.</summary>
Public Class SetupWizardTests

    ''' <summary>A new private data folder with a new database made current.</summary>
    Private Function NewDatabase() As String
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "wizard.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        mData.SetCurrentDatabase(path)
        Return path
    End Function

    <Fact>
    Public Sub ImportFromEarlierVersionAddsRowsByColumnName()
        Dim folder As String = IO.Path.GetDirectoryName(NewDatabase())
        Dim oldDb As String = IO.Path.Combine(folder, "old.sdb")
        Dim cs As String = mData.SQLiteConnectionString(oldDb)
        gData.ExecuteUpdateQuery(cs, "CREATE TABLE Contacts (KeyID TEXT, IsDeleted TEXT, Last_Name TEXT, Fax TEXT)")
        gData.ExecuteUpdateQuery(cs, "INSERT INTO Contacts VALUES ('K1', 'No', 'Lee', '1'), ('K2', 'No', 'Ng', '2')")
        gData.ExecuteUpdateQuery(cs, "CREATE TABLE Contact_Notes (Contacts_KeyID TEXT, Note TEXT)")
        gData.ExecuteUpdateQuery(cs, "INSERT INTO Contact_Notes VALUES ('K1', 'called')")

        Using dlg As New dlgSetup
            Dim counts As Dictionary(Of String, Integer) = dlg.ImportEarlierVersion(oldDb, 7)
            Assert.Equal(2, counts("Contacts"))
            Assert.Equal(1, counts("Contact_Notes"))
            Assert.Equal(-1, counts("Appraisals"))
            ' a second import skips the keys already there
            Assert.Equal(0, dlg.ImportEarlierVersion(oldDb, 7)("Contacts"))
        End Using

        Dim cur As String = mData.CurrentConnectionString
        Dim tbl As DataTable = gData.ReadDataTable(cur, "SELECT Last_Name FROM Contacts WHERE " & mData.FILTER_ACTIVE & " ORDER BY Last_Name")
        Assert.Equal(2, tbl.Rows.Count)
        Assert.Equal("Ng", tbl.Rows(1)(0).ToString)
        tbl = gData.ReadDataTable(cur, "SELECT KeyID, IsDeleted FROM Contact_Notes WHERE Contacts_KeyID = 'K1'")
        Assert.Equal(32, tbl.Rows(0)("KeyID").ToString.Length)
        Assert.Equal("No", tbl.Rows(0)("IsDeleted").ToString)
    End Sub

    <Fact>
    Public Sub FormEditorLocksVisibilityOfFieldsThatMustShow()
        TestDb.NewDataFolder()
        Using opts As New ctrlCustomOpts
            opts.LoadFormEditorControls("KeyID|Code|Note", "Key|Code|Note", "|x|x", "", "", "Key|Code|Note", "|x|x", "|x|xnh", "T", "", "T")
            Assert.Empty(opts.Controls.Find("chkKeyID", True))
            Assert.False(opts.Controls.Find("chkCode", True)(0).Enabled)
            Assert.True(opts.Controls.Find("chkNote", True)(0).Enabled)
        End Using
    End Sub

End Class
