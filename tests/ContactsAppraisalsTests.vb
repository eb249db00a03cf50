Imports System.Reflection

''' <summary>Contacts, appraisals and appraisal items through their own pages and table classes.</summary>
Public Class ContactsAppraisalsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts on its own new database,
    ''' made current here. Dispose closes what the test opened and leaves no database current.
    ''' </summary>
    Public Sub New()
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "Appraisals.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        mData.SetCurrentDatabase(path)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        gApp.CloseAllAppObjects()
        mData.SetCurrentDatabase("")
    End Sub

    ''' <summary>A contact typed into the Contacts page and saved; returns its navigator value (Contacts_ID).</summary>
    Private Function SavedContact(ByVal firstName As String, ByVal lastName As String, ByVal company As String, ByVal contactType As String, ByVal city As String) As String
        ' The navigator value it returns joins the names and the company, as "Ann Lee - Lee Ltd".
        ' The street is the same for every contact, so tests tell contacts apart by city.
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblContacts, "", False, "")
        With page.cFlds
            .SetFieldValue(firstName, "First_Name")
            .SetFieldValue(lastName, "Last_Name")
            .SetFieldValue(company, "Company_Name")
            .SetFieldValue(contactType, "Contact_Type")
            .SetFieldValue("1 High St", "Address")
            .SetFieldValue(city, "City")
        End With
        Assert.True(page.SaveRecord(False))
        Return page.SavedNavigatorValue
    End Function

    ''' <summary>Picks a value in a combo of the panel as the user does (SelectionChangeCommitted).</summary>
    Private Sub Choose(ByVal page As fPage, ByVal fieldName As String, ByVal value As String)
        ' DirectCast throws if the field's control is not a ComboBox. Setting SelectedItem from
        ' code does not raise SelectionChangeCommitted, so the protected
        ' OnSelectionChangeCommitted is called through reflection to run the page's handlers as a
        ' user's pick would.
        Dim cbo As ComboBox = DirectCast(page.cFlds.FindMyControl(fieldName), ComboBox)
        cbo.SelectedItem = value
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(cbo, New Object() {EventArgs.Empty})
    End Sub

    Private Function ListOf(ByVal page As fPage, ByVal fieldName As String) As ArrayList
        Dim idx As Integer
        ' idx is passed only to fill the first argument; its value is not read.
        Return page.cFlds.GetListBoxValues(idx, fieldName)
    End Function

    Private Function KeyOf(ByVal contactsID As String) As String
        ' Finds the stored KeyID of the contact whose Contacts_ID navigator value matches; tests
        ' compare it with the key fields the pages fill.
        Return gBase.ReadKeyByNavigatorValue(gApp._tblContacts, "Contacts_ID", contactsID, False)
    End Function

    <Fact>
    Public Sub CustomerAndInsurerListsOfferOnlyTheirContactType()
        Dim customer As String = SavedContact("Ann", "Lee", "Lee Ltd", "Customer", "York")
        Dim insurer As String = SavedContact("Sam", "Cole", "Safe Insure", "Insurer", "Leeds")
        ' With one customer and one insurer saved, each appraisal list must hold only its own
        ' contact type, while the Contacts page's type list holds both types.
        Assert.Equal("Ann Lee - Lee Ltd", customer)
        ' The Contacts page itself offers both types.
        Dim contacts As fPage = gBase.OpenTablePageByName(gApp._tblContacts, "", False, "")
        Assert.Contains("Insurer", ListOf(contacts, "Contact_Type").Cast(Of String))

        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        Assert.Contains(customer, ListOf(page, "Contacts_ID").Cast(Of String))
        Assert.DoesNotContain(insurer, ListOf(page, "Contacts_ID").Cast(Of String))
        Assert.Contains(insurer, ListOf(page, "InsurerID").Cast(Of String))
        Assert.DoesNotContain(customer, ListOf(page, "InsurerID").Cast(Of String))
    End Sub

    <Fact>
    Public Sub ChoosingCustomerAndInsurerFillsEachOnesKeyAndAddress()
        Dim customer As String = SavedContact("Ann", "Lee", "Lee Ltd", "Customer", "York")
        Dim insurer As String = SavedContact("Sam", "Cole", "Safe Insure", "Insurer", "Leeds")
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")

        Choose(page, "Contacts_ID", customer)
        ' Choosing the customer copies the contact's KeyID into Contacts_KeyID and copies its
        ' stored Full_Address, which starts with the street and city, into Customer_Address.
        Assert.Equal(KeyOf(customer), page.cFlds.GetFieldValue("Contacts_KeyID"))
        Dim customerAddress As String = gBase.ReadFieldValueByKey(gApp._tblContacts, "Full_Address", KeyOf(customer), False)
        Assert.StartsWith("1 High St, York", customerAddress)
        Assert.Equal(customerAddress, page.cFlds.GetFieldValue("Customer_Address"))

        ' Choosing the insurer fills the insurer's own key and address and must leave the
        ' customer's two fields as they were.
        Choose(page, "InsurerID", insurer)
        Assert.Equal(KeyOf(insurer), page.cFlds.GetFieldValue("InsurerKeyID"))
        Assert.StartsWith("1 High St, Leeds", page.cFlds.GetFieldValue("Insurer_Address"))
        Assert.Equal(KeyOf(customer), page.cFlds.GetFieldValue("Contacts_KeyID"))
        Assert.Equal(customerAddress, page.cFlds.GetFieldValue("Customer_Address"))
    End Sub

    <Fact>
    Public Sub CustomerPickedByKeyboardIsKeptWhenSavedWithoutLeavingTheList()
        Dim customer As String = SavedContact("Ann", "Lee", "Lee Ltd", "Customer", "York")
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        page.cFlds.SetFieldValue("Silver", "Appraisal_Title")
        page.cFlds.SetFieldValue("Cutlery", "Appraisal_Description")
        ' The arrow keys select an item without SelectionChangeCommitted; Save does not leave the combo.
        DirectCast(page.cFlds.FindMyControl("Contacts_ID"), ComboBox).SelectedItem = customer
        Assert.True(page.SaveRecord(False))
        Dim stored As DataRow = page.TableObject.ReadDataRow(page.CurrentKeyID)
        Assert.Equal(KeyOf(customer), stored("Contacts_KeyID").ToString)
        Assert.StartsWith("1 High St, York", stored("Customer_Address").ToString)
    End Sub

    <Fact>
    Public Sub DefaultInsurerFillsItsKeyAndAddressInTheNextRecord()
        Dim insurer As String = SavedContact("Sam", "Cole", "Safe Insure", "Insurer", "Leeds")
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        Choose(page, "InsurerID", insurer)
        Dim cbo As Control = page.cFlds.FindMyControl("InsurerID")
        ' OnMouseUp is protected, so a right-button release on the combo is raised through
        ' reflection before the menu item is clicked. After NewRecord, the default insurer's name,
        ' key and address must all be filled in.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(cbo, New Object() {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        page.cFlds.miDefaultSet.PerformClick()
        page.NewRecord()
        Assert.Equal(insurer, page.cFlds.GetFieldValue("InsurerID"))
        Assert.Equal(KeyOf(insurer), page.cFlds.GetFieldValue("InsurerKeyID"))
        Assert.StartsWith("1 High St, Leeds", page.cFlds.GetFieldValue("Insurer_Address"))
    End Sub

    <Fact>
    Public Sub AddEditButtonPutsTheNewContactIntoTheField()
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        ' The button opens a blank contact as a dialog; it is filled and saved as the user would.
        ' An existing contact opened for editing is noted and the dialog cancelled.
        Dim newContact() As String = {"Kim", "Insurer"}, shown As String = ""
        ' The timer looks for the modal contact page and stops itself once it finds one, so it
        ' acts once per opened dialog. That is why it is started again before each action that
        ' opens a dialog.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg As fPage = Application.OpenForms.OfType(Of fPage).FirstOrDefault(Function(f) f.Modal)
                                 If dlg Is Nothing Then Exit Sub
                                 tmr.Stop()
                                 shown = dlg.cFlds.GetFieldValue("Contacts_ID")
                                 ' A dialog that already shows a Contacts_ID holds an existing
                                 ' contact, so its value is noted in shown and the dialog is
                                 ' cancelled; setting DialogResult on a modal form closes it.
                                 If shown.Length > 0 Then dlg.DialogResult = DialogResult.Cancel : Exit Sub
                                 ' The lambda reads the newContact variable itself, so reassigning
                                 ' it below makes the next dialog create a customer instead.
                                 dlg.cFlds.SetFieldValue(newContact(0), "First_Name")
                                 dlg.cFlds.SetFieldValue("Ward", "Last_Name")
                                 dlg.cFlds.SetFieldValue("Ward Co", "Company_Name")
                                 dlg.cFlds.SetFieldValue(newContact(1), "Contact_Type")
                                 dlg.cFlds.SetFieldValue("Hull", "City")
                                 dlg.DialogResult = If(dlg.SaveRecord(False), DialogResult.OK, DialogResult.Cancel)
                             End Sub
        tmr.Start()
        DirectCast(page.cFlds.FindMyControl("btnAddInsurerID"), Button).PerformClick()
        ' The saved insurer, "Kim Ward - Ward Co", fills the insurer field, key and Hull address
        ' and joins the insurer list, while the customer key stays empty.
        Assert.Equal("Kim Ward - Ward Co", page.cFlds.GetFieldValue("InsurerID"))
        Assert.Equal(KeyOf("Kim Ward - Ward Co"), page.cFlds.GetFieldValue("InsurerKeyID"))
        Assert.Contains("Hull", page.cFlds.GetFieldValue("Insurer_Address"))
        Assert.Contains("Kim Ward - Ward Co", ListOf(page, "InsurerID").Cast(Of String))
        Assert.Equal("", page.cFlds.GetFieldValue("Contacts_KeyID"))

        ' The page's add action (400) on the empty customer field stores the new contact's key itself.
        newContact = {"Lou", "Customer"}
        tmr.Start()
        page.TableObject.RunToolsOption("Contacts_ID", "", "", CtrlActions.ADD_LOOKUP_VALUE)
        ' The new customer's navigator value and key land in the customer fields.
        Assert.Equal("Lou Ward - Ward Co", page.cFlds.GetFieldValue("Contacts_ID"))
        Assert.Equal(KeyOf("Lou Ward - Ward Co"), page.cFlds.GetFieldValue("Contacts_KeyID"))
        ' With both set, editing the insurer opens the insurer.
        tmr.Start()
        ' The insurer field now holds a value, so the tick meets an existing contact and shown
        ' records which contact opened.
        DirectCast(page.cFlds.FindMyControl("btnAddInsurerID"), Button).PerformClick()
        tmr.Dispose()
        Assert.Equal("Kim Ward - Ward Co", shown)
    End Sub

    <Fact>
    Public Sub ItemsGiveTheAppraisalItsCountAndTotalValue()
        Dim customer As String = SavedContact("Ann", "Lee", "Lee Ltd", "Customer", "York")
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        ' A new appraisal starts as "Not Started", and the first saved appraisal takes reference
        ' number 100000.
        Assert.Equal("Not Started", page.cFlds.GetFieldValue("Appraisal_Status"))
        Choose(page, "Contacts_ID", customer)
        page.cFlds.SetFieldValue("Silver", "Appraisal_Title")
        page.cFlds.SetFieldValue("Cutlery", "Appraisal_Description")
        Assert.True(page.SaveRecord(False))
        Dim keyID As String = page.CurrentKeyID
        Assert.Equal("100000", page.cFlds.GetFieldValue("Reference_No"))
        ' A count and total left blank (a record written elsewhere) are filled by the items.
        gData.ExecuteUpdateQuery(mData.CurrentConnectionString, "UPDATE Appraisals SET Number_of_Items = NULL, Total_Value = NULL")
        Assert.True(page.ShowRecord(keyID))
        Assert.Equal("", page.cFlds.GetFieldValue("Number_of_Items"))

        Dim items As fPage = page.OpenChildPage(gApp._tblAppraisalItems)
        ' Spoon (quantity 2, value 10.00) and Fork (quantity 1, value 5.00). The item count sums
        ' quantities, 2+1=3, and the total sums item values, 10+5=15, rather than quantity times
        ' value, which would give 25. The second item is numbered 2.
        For Each it As String() In {New String() {"Spoon", "2", "10.00"}, New String() {"Fork", "1", "5.00"}}
            items.NewRecord()
            items.cFlds.SetFieldValue(it(0), "Item_Name")
            items.cFlds.SetFieldValue(it(1), "Item_Quantity")
            items.cFlds.SetFieldValue(it(2), "Item_Value")
            Assert.True(items.SaveRecord(False))
        Next
        Assert.Equal("2", items.cFlds.GetFieldValue("Item_No"))
        Assert.Equal("3", page.cFlds.GetFieldValue("Number_of_Items"))
        Assert.Equal(FormatNumber(15, 2), page.cFlds.GetFieldValue("Total_Value"))
        Dim stored As DataRow = page.TableObject.ReadDataRow(keyID)
        ' The stored row holds the same count and total as the screen, as numbers.
        Assert.Equal(3, CInt(stored("Number_of_Items")))
        Assert.Equal(15.0, CDbl(stored("Total_Value")))
        ' Text that is no number is refused with ValidateInput's own message; nothing is written and the totals stay.
        Dim forkKey As String = items.CurrentKeyID
        ' Each bad value is tried on its own, next to a valid name and quantity. The refusal
        ' message is read from the log file; afterwards only Spoon and Fork are active and the
        ' total is still 15.00.
        For Each bad As String() In {New String() {"Item_Value", "abc", "Appraised Value must be a number."},
                                     New String() {"Item_Quantity", "x", "Quantity / Name must be a whole number."}}
            items.NewRecord()
            items.cFlds.SetFieldValue("Knife", "Item_Name")
            items.cFlds.SetFieldValue("1", "Item_Quantity")
            items.cFlds.SetFieldValue(bad(1), bad(0))
            Assert.False(items.SaveRecord(False))
            Assert.Contains(bad(2), IO.File.ReadAllText(gLogs.LogFilePath()))
        Next
        Assert.Equal(2, items.TableObject.ReadTableData(False, 0, mData.FILTER_ACTIVE, "").Rows.Count)
        Assert.Equal(FormatNumber(15, 2), page.cFlds.GetFieldValue("Total_Value"))
        ' Fork is shown again so that the delete below removes it.
        Assert.True(items.ShowRecord(forkKey))

        ' Deleting the second item (quantity 1, value 5.00) updates both, on screen and stored.
        Assert.True(items.DeleteRecord(False))
        ' Removing Fork takes off its quantity and its value: 3-1=2 items and 15-5=10 total.
        Assert.Equal("2", page.cFlds.GetFieldValue("Number_of_Items"))
        Assert.Equal(FormatNumber(10, 2), page.cFlds.GetFieldValue("Total_Value"))
        stored = page.TableObject.ReadDataRow(keyID)
        Assert.Equal(2, CInt(stored("Number_of_Items")))
        Assert.Equal(10.0, CDbl(stored("Total_Value")))
        ' With no active items left both are 0.
        Assert.True(items.ShowRecord(items.CurrentRows.Rows(0)("KeyID").ToString))
        Assert.True(items.DeleteRecord(False))
        Assert.Equal("0", page.cFlds.GetFieldValue("Number_of_Items"))
        Assert.Equal(FormatNumber(0, 2), page.cFlds.GetFieldValue("Total_Value"))
    End Sub

    <Fact>
    Public Sub AppraisalWithoutItsRequiredFieldsIsRefused()
        SavedContact("Ann", "Lee", "Lee Ltd", "Customer", "York")
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        page.cFlds.SetFieldValue("Silver", "Appraisal_Title")
        ' The customer contact exists but is never chosen, and there is no description, so the
        ' save fails without giving the page a key or writing a row.
        Assert.False(page.SaveRecord(False))
        Assert.Equal("", page.CurrentKeyID)
        Assert.Equal(0, page.TableObject.ReadTableData(False, 0, mData.FILTER_ACTIVE, "").Rows.Count)
    End Sub

    <Fact>
    Public Sub WizardListsReachContactsAndTheirNotesPage()
        ' The LKUP_FILLIST settings give the County and Communication_Type combos their lists,
        ' which are read back in the order they were saved.
        gBase.SysSaveCustomSetting(gBase.LKUP_FILLIST, gApp._tblContacts, "County", "", New ArrayList From {"Kent", "Essex"})
        gBase.SysSaveCustomSetting(gBase.LKUP_FILLIST, gApp._tblContactNotes, "Communication_Type", "", New ArrayList From {"Phone"})
        Dim customer As String = SavedContact("Ann", "Lee", "Lee Ltd", "Customer", "York")
        Dim contacts As fPage = gBase.OpenTablePageByName(gApp._tblContacts, "", False, "")
        Assert.Equal({"Kent", "Essex"}, ListOf(contacts, "County").Cast(Of String).ToArray)
        Assert.True(contacts.ShowRecord(KeyOf(customer)))

        ' A notes page opened from the shown contact starts with that contact's navigator value,
        ' and saving the note stores the contact's KeyID in it.
        Dim notes As fPage = contacts.OpenChildPage(gApp._tblContactNotes)
        Assert.Equal({"Phone"}, ListOf(notes, "Communication_Type").Cast(Of String).ToArray)
        Assert.Equal(customer, notes.cFlds.GetFieldValue("Contacts_ID"))
        notes.cFlds.SetFieldValue("Phone", "Communication_Type")
        notes.cFlds.SetFieldValue("Valuation call", "Note_Subject")
        Assert.True(notes.SaveRecord(False))
        Assert.Equal(KeyOf(customer), gBase.ReadFieldValueByKey(gApp._tblContactNotes, "Contacts_KeyID", notes.CurrentKeyID, False))
    End Sub

    <Fact>
    Public Sub StickyNotesButtonKeepsTheAppraisalsNote()
        Dim customer As String = SavedContact("Ann", "Lee", "Lee Ltd", "Customer", "York")
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        Choose(page, "Contacts_ID", customer)
        page.cFlds.SetFieldValue("Silver", "Appraisal_Title")
        page.cFlds.SetFieldValue("Cutlery", "Appraisal_Description")
        Assert.True(page.SaveRecord(False))
        ' The sticky-note window is found by its caption. Typing into its first control and
        ' closing it stores the text under this appraisal's key.
        page.tsButtons.Items("btnStickyNotes").PerformClick()
        Dim note As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Sticky Note")
        note.Controls(0).Text = "Call back Friday"
        note.Close()
        Assert.Equal("Call back Friday", gBase.ReadSystemNote(gApp.StickyNoteTable, gApp._tblAppraisals, page.CurrentKeyID))
    End Sub

    <Fact>
    Public Sub ItemsPageOffersActiveAppraisalsAndTakesTheChosenOnesKey()
        Dim customer As String = SavedContact("Ann", "Lee", "Lee Ltd", "Customer", "York")
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        Dim ids As New List(Of String)
        For Each title As String In {"Silver", "Brass"}
            page.NewRecord()
            Choose(page, "Contacts_ID", customer)
            page.cFlds.SetFieldValue(title, "Appraisal_Title")
            page.cFlds.SetFieldValue("Cutlery", "Appraisal_Description")
            Assert.True(page.SaveRecord(False))
            ids.Add(page.cFlds.GetFieldValue("Appraisals_ID"))
        Next
        ' DeleteRecord removes the current appraisal, Brass, which was saved last, so only Silver
        ' stays active.
        Assert.True(page.DeleteRecord(False))
        Dim keepKey As String = gBase.ReadKeyByNavigatorValue(gApp._tblAppraisals, "Appraisals_ID", ids(0), False)

        Dim items As fPage = gBase.OpenTablePageByName(gApp._tblAppraisalItems, "", False, "")
        ' The items page lists only active appraisals, so Silver is the only choice, and choosing
        ' it copies its KeyID.
        Assert.Equal({ids(0)}, ListOf(items, "Appraisals_ID").Cast(Of String).ToArray)
        Choose(items, "Appraisals_ID", ids(0))
        Assert.Equal(keepKey, items.cFlds.GetFieldValue("Appraisals_KeyID"))
    End Sub

End Class
