''' <summary>The Setup Wizard (dlgSetup) driven through its own methods and controls.</summary>
Public Class SetupWizardTests
    Implements IDisposable

    ''' <summary>
    ''' Runs after every test in this class. It closes the open pages, logs out and clears the
    ''' current database, so the next test starts with no database and no user.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        gApp.CloseAllAppObjects()
        gBase.LogoutUser()
        mData.SetCurrentDatabase("")
    End Sub

    ''' <summary>A new private data folder with a new database made current.</summary>
    Private Function NewDatabase() As String
        ' NewDataFolder points the data-folder variable at a new temp folder, so each call puts
        ' its database in a fresh directory.
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "wizard.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        mData.SetCurrentDatabase(path)
        Return path
    End Function

    ''' <summary>
    ''' Opens the wizard through ShowSetupWizard; steps run once it shows and end by closing it.
    ''' Should a step fail, the editor's changes are undone and OK closes the wizard.
    ''' </summary>
    Private Sub RunWizard(ByVal steps As Action(Of dlgSetup))
        ' The error from the steps is kept here rather than thrown from the Shown handler, so the
        ' wizard can still be closed; it is rethrown once ShowSetupWizard returns.
        Dim failure As Exception = Nothing
        Using dlg As New dlgSetup
            AddHandler dlg.Shown, Sub()
                                      Try
                                          steps(dlg)
                                      Catch ex As Exception
                                          failure = ex
                                      End Try
                                      ' DialogResult is still None only while the wizard is open,
                                      ' so this runs when a step threw or ended without closing
                                      ' it.
                                      If dlg.DialogResult = DialogResult.None Then
                                          dlg.TabControl1.SelectedTab = dlg.TabPage4
                                          dlg.CtrlCustomOpts1.btnCancel.PerformClick()
                                          dlg.btnOK.PerformClick()
                                      End If
                                  End Sub
            dlg.ShowSetupWizard()
        End Using
        ' The new exception copies the step's message and keeps the original as its inner
        ' exception.
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Answers the next input box with the text, as the user would type it.</summary>
    Private Sub AnswerInputBox(ByVal text As String)
        ' The click that opens the input box does not return until the box closes, so this timer
        ' must be started before that click; its Tick then runs while the box is waiting for
        ' input.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 ' The last open form is taken as the newest one. While that is
                                 ' still the wizard, or a form with no AcceptButton yet, the tick
                                 ' does nothing and waits for the next one.
                                 Dim box As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                 If TypeOf box Is dlgSetup OrElse box.AcceptButton Is Nothing Then Exit Sub
                                 ' The timer is disposed on the first tick that finds a box, so
                                 ' each call answers exactly one box.
                                 tmr.Dispose()
                                 For Each ctrl As Control In box.Controls
                                     ' Only controls placed directly on the form are searched, so
                                     ' a TextBox nested inside a container would not get the text.
                                     If TypeOf ctrl Is TextBox Then ctrl.Text = text
                                 Next
                                 box.AcceptButton.PerformClick()
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>A control of a table's page, opened afresh.</summary>
    Private Function PageControl(ByVal tableName As String, ByVal controlName As String) As Control
        ' Closing every page first makes the page read its lists from the database again, rather
        ' than reusing a page that is already open.
        gApp.CloseAllAppObjects()
        Return gBase.OpenTablePageByName(tableName, "", False, "").cFlds.FindMyControl(controlName)
    End Function

    Private Function PageList(ByVal tableName As String, ByVal fieldName As String) As List(Of String)
        Dim items As New List(Of String)
        ' The cast throws if the named control is not a ComboBox.
        For Each itm As Object In CType(PageControl(tableName, fieldName), ComboBox).Items
            items.Add(itm.ToString)
        Next
        Return items
    End Function

    <Fact>
    Public Sub ListValueAddedAndSavedIsOfferedByThePageUntilDeleted()
        NewDatabase()
        RunWizard(Sub(dlg)
                      dlg.TabControl1.SelectedTab = dlg.TabPage3
                      Assert.False(dlg.btnSaveAppraisals.Enabled)
                      ' The answer is armed before each click because the click blocks until the
                      ' input box is answered.
                      AnswerInputBox("Awaiting Photos")
                      dlg.btnAppraisal_Status.PerformClick()
                      AnswerInputBox("Silverware")
                      dlg.btnItem_Type.PerformClick()
                      Assert.True(dlg.btnSaveAppraisals.Enabled)
                      dlg.btnSaveAppraisals.PerformClick()
                      Assert.False(dlg.btnSaveAppraisals.Enabled)
                      ' Cancel closes the wizard, but the values stay because Save has already
                      ' stored them.
                      dlg.btnCancel.PerformClick()
                  End Sub)
        ' These are read after the wizard has closed, from pages opened afresh.
        Assert.Contains("Awaiting Photos", PageList(gApp._tblAppraisals, "Appraisal_Status"))
        Assert.Contains("Silverware", PageList(gApp._tblAppraisalItems, "Item_Type"))

        RunWizard(Sub(dlg)
                      dlg.TabControl1.SelectedTab = dlg.TabPage3
                      dlg.Appraisal_Status.SelectedItem = "Awaiting Photos"
                      ' OnDoubleClick is protected, so it is called through reflection to act as a
                      ' double-click on the selected item. The count of 0 shows the item is
                      ' removed and that the new database's list held only the value added above.
                      GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg.Appraisal_Status, New Object() {EventArgs.Empty})
                      Assert.Equal(0, dlg.Appraisal_Status.Items.Count)
                      dlg.btnSaveAppraisals.PerformClick()
                      dlg.btnCancel.PerformClick()
                  End Sub)
        Assert.DoesNotContain("Awaiting Photos", PageList(gApp._tblAppraisals, "Appraisal_Status"))
    End Sub

    <Fact>
    Public Sub SecurityBoxesRoundTripThroughTheSettings()
        NewDatabase()
        RunWizard(Sub(dlg)
                      ' Both boxes are set, and OK stores them in the settings that the two checks
                      ' below read.
                      dlg.chkSecurityEnable.Checked = True
                      dlg.chkSecurityWinLogin.Checked = True
                      dlg.btnOK.PerformClick()
                  End Sub)
        Assert.True(gBase.SecurityEnabled())
        Assert.True(gBase.SecurityWindowsLoginEnabled())

        ' With security now on, the current user is logged in before the wizard opens again;
        ' Dispose logs out afterwards.
        Assert.True(gBase.LoginCurrentUser(False))
        RunWizard(Sub(dlg)
                      Assert.True(dlg.chkSecurityEnable.Checked)
                      Assert.True(dlg.chkSecurityWinLogin.Checked)
                      ' Clearing the enable box also clears the Windows-login box, which the next
                      ' assertion checks.
                      dlg.chkSecurityEnable.Checked = False
                      Assert.False(dlg.chkSecurityWinLogin.Checked)
                      dlg.btnOK.PerformClick()
                  End Sub)
        Assert.False(gBase.SecurityEnabled())
        Assert.False(gBase.SecurityWindowsLoginEnabled())
    End Sub

    <Fact>
    Public Sub OkKeepsTheWizardOpenWhileASaveFails()
        ' cs reaches the same database file directly, so the tables can be renamed behind the
        ' wizard's back.
        Dim cs As String = mData.SQLiteConnectionString(NewDatabase())
        ' Each list that fails to save says so in a message box, which is answered.
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    ' Every form except the wizard is closed on each tick. ToList
                                    ' copies the list first, so closing forms does not change the
                                    ' collection while it is being looped over.
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) TypeOf x IsNot dlgSetup).ToList
                                        f.Close()
                                    Next
                                End Sub
        answer.Start()
        Try
            RunWizard(Sub(dlg)
                          For Each tbl As String In {gBase._tblSysSettings, gBase._tblSysLkups}
                              ' Renaming one settings table makes that save fail. OK must then
                              ' leave DialogResult at None, so the wizard stays open. The table is
                              ' renamed back before the next loop, so each click has exactly one
                              ' failing table, and the last OK succeeds and closes the wizard.
                              gData.ExecuteUpdateQuery(cs, "ALTER TABLE " & tbl & " RENAME TO Hidden")
                              dlg.btnOK.PerformClick()
                              Assert.Equal(DialogResult.None, dlg.DialogResult)
                              gData.ExecuteUpdateQuery(cs, "ALTER TABLE Hidden RENAME TO " & tbl)
                          Next
                          dlg.btnOK.PerformClick()
                      End Sub)
        Finally
            ' The timer is disposed even when the wizard run throws.
            answer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub LabelSavedInTheFormEditorShowsOnTheContactsPageUntilCleared()
        NewDatabase()
        Dim previewLabel As String = ""
        RunWizard(Sub(dlg)
                      dlg.TabControl1.SelectedTab = dlg.TabPage4
                      ' Searching all children finds the text box nested inside the editor; the
                      ' (0) throws if it is absent.
                      dlg.CtrlCustomOpts1.Controls.Find("txtCompany_Name", True)(0).Text = "Firm"
                      ' OK is disabled while the editor holds unsaved changes and enabled again
                      ' once Save stores them.
                      Assert.False(dlg.btnOK.Enabled)
                      dlg.CtrlCustomOpts1.btnSave.PerformClick()
                      Assert.True(dlg.btnOK.Enabled)
                      dlg.btnPreview.PerformClick()
                      ' Preview opens the Contacts page, and its label is read while that page is
                      ' still open.
                      previewLabel = gBase.ReferenceToTableObject(False, gApp._tblContacts)._cFlds.FindMyControl("lblCompany_Name").Text
                      ' The previewed page is closed before the custom options are deleted.
                      gApp.CloseAllAppObjects()
                      Assert.True(dlg.DeleteFormCustomOptions())
                      dlg.btnOK.PerformClick()
                  End Sub)
        Assert.Equal("Firm", previewLabel)
        ' With the options deleted, a freshly opened page shows the default label again.
        Assert.Equal("Company Name", PageControl(gApp._tblContacts, "lblCompany_Name").Text)
    End Sub

    <Fact>
    Public Sub ImportFromEarlierVersionAddsRowsByColumnName()
        Dim folder As String = IO.Path.GetDirectoryName(NewDatabase())
        Dim oldDb As String = IO.Path.Combine(folder, "old.sdb")
        Dim cs As String = mData.SQLiteConnectionString(oldDb)
        ' The old tables hold only some of the current columns, so rows can only be matched to the
        ' new tables by column name.
        gData.ExecuteUpdateQuery(cs, "CREATE TABLE Contacts (KeyID TEXT, IsDeleted TEXT, Last_Name TEXT, Fax TEXT)")
        gData.ExecuteUpdateQuery(cs, "INSERT INTO Contacts VALUES ('K1', 'No', 'Lee', '1'), ('K2', 'No', 'Ng', '2')")
        gData.ExecuteUpdateQuery(cs, "CREATE TABLE Contact_Notes (Contacts_KeyID TEXT, Note TEXT)")
        gData.ExecuteUpdateQuery(cs, "INSERT INTO Contact_Notes VALUES ('K1', 'called')")

        Using dlg As New dlgSetup
            Dim counts As Dictionary(Of String, Integer) = dlg.ImportEarlierVersion(oldDb, 7)
            ' Counts are keyed by table name. Contacts gets 2 rows and Contact_Notes gets 1, while
            ' Appraisals, which the old database lacks, reports -1.
            Assert.Equal(2, counts("Contacts"))
            Assert.Equal(1, counts("Contact_Notes"))
            Assert.Equal(-1, counts("Appraisals"))
            ' a second import skips the keys already there
            Assert.Equal(0, dlg.ImportEarlierVersion(oldDb, 7)("Contacts"))
        End Using

        Dim cur As String = mData.CurrentConnectionString
        ' FILTER_ACTIVE limits the query to active rows. Sorted by Last_Name, "Lee" comes first,
        ' so row 1 is "Ng".
        Dim tbl As DataTable = gData.ReadDataTable(cur, "SELECT Last_Name FROM Contacts WHERE " & mData.FILTER_ACTIVE & " ORDER BY Last_Name")
        Assert.Equal(2, tbl.Rows.Count)
        Assert.Equal("Ng", tbl.Rows(1)(0).ToString)
        ' The old Contact_Notes had no KeyID or IsDeleted columns, so the imported note must have
        ' received a new 32-character key and IsDeleted "No".
        tbl = gData.ReadDataTable(cur, "SELECT KeyID, IsDeleted FROM Contact_Notes WHERE Contacts_KeyID = 'K1'")
        Assert.Equal(32, tbl.Rows(0)("KeyID").ToString.Length)
        Assert.Equal("No", tbl.Rows(0)("IsDeleted").ToString)
    End Sub

    <Fact>
    Public Sub FormEditorLocksVisibilityOfFieldsThatMustShow()
        TestDb.NewDataFolder()
        Using opts As New ctrlCustomOpts
            ' Each pipe-separated string has one slot per field, in the order KeyID, Code, Name,
            ' Note. From this input KeyID gets no checkbox, Code's checkbox is disabled, and
            ' Note's stays editable.
            opts.LoadFormEditorControls("KeyID|Code|Name|Note", "Key|Code|Name|Note", "|x|x|x", "", "", "Key|Code|Name|Note", "|x||x", "|x|xnh|", "T", "", "T")
            Assert.Empty(opts.Controls.Find("chkKeyID", True))
            Assert.False(opts.Controls.Find("chkCode", True)(0).Enabled)
            ' a required field the form stores as hidden is shown and locked, or the page could not save
            Dim chkName As CheckBox = CType(opts.Controls.Find("chkName", True)(0), CheckBox)
            Assert.False(chkName.Enabled)
            Assert.True(chkName.Checked)
            Assert.True(opts.Controls.Find("chkNote", True)(0).Enabled)
        End Using
    End Sub

End Class
