''' <summary>The start: the main window with no database.</summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowWithoutDatabaseShowsNoConnection()
        TestDb.NewDataFolder()
        Dim frm As New fMain
        frm.ShowCurrentPath("")
        Assert.Equal(gApp.NO_DB_CONNECTION, frm.lblDB.Text)
        Assert.False(frm.btnSetupWizard.Enabled)
        frm.Dispose()
    End Sub

End Class
