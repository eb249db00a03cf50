''' <summary>The start: the main window with no database.</summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowStartedWithoutDatabaseShowsNoConnection()
        TestDb.NewDataFolder()
        mData.SetCurrentDatabase("")
        ' With no last database the start asks for one; the user cancels that list.
        Dim asked As Boolean = False
        ' With no current database, fMain asks for one while it is being shown. The timer finds
        ' that dialog, stops so that it answers only once, and cancels it by setting DialogResult.
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If TypeOf f Is dlgOpenDatabase Then
                                            asked = True
                                            answer.Stop()
                                            f.DialogResult = DialogResult.Cancel
                                            Exit For
                                        End If
                                    Next
                                End Sub
        answer.Start()
        Dim frm As New fMain
        frm.Show()
        ' By the time Show returns, the question has already been answered.
        answer.Dispose()
        Assert.True(asked)
        Assert.True(frm._isLoaded)
        ' With the request cancelled, the window still finishes loading, shows the no-connection
        ' text and keeps the wizard button disabled.
        Assert.Equal(gApp.NO_DB_CONNECTION, frm.lblDB.Text)
        Assert.False(frm.btnSetupWizard.Enabled)
        frm.Dispose()
    End Sub

End Class
