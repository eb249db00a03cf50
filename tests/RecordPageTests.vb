Imports System.Reflection

''' <summary>Record pages: the field panel, saving, deleting, child pages and field defaults.</summary>
Public Class RecordPageTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test starts on its own new database,
    ''' made current here.
    ''' </summary>
    Public Sub New()
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "Pages.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        mData.SetCurrentDatabase(path)
    End Sub

    ''' <summary>
    ''' Closes whatever pages and objects the test opened, and leaves no current database for the
    ''' next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        gApp.CloseAllAppObjects()
        mData.SetCurrentDatabase("")
    End Sub

    ''' <summary>The Appraisals page with a new appraisal typed in and saved; returns its KeyID.</summary>
    Private Function SavedAppraisal(ByRef page As fPage, ByVal title As String) As String
        ' Values are set as text, the way a user would type them, with the date in the current
        ' culture's short form. The page goes back through ByRef so the caller keeps working on
        ' it.
        page = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        With page.cFlds
            .SetFieldValue("Smith - Ann Smith", "Contacts_ID")
            .SetFieldValue(title, "Appraisal_Title")
            .SetFieldValue("Jewellery", "Appraisal_Description")
            .SetFieldValue(New Date(2024, 3, 15).ToShortDateString, "Appraisal_Date")
            .SetFieldValue("Bob", "Appraised_By")
            .SetFieldValue("1250.5", "Invoice_Amount")
        End With
        Assert.True(page.SaveRecord(False))
        Return page.CurrentKeyID
    End Function

    <Fact>
    Public Sub PanelFromItemsDesignHasOneControlOfItsKindPerVisibleField()
        Dim obj As New objAppraisalItems
        obj.InitializeDesign()
        Using cf As New ctrlFlds
            cf.LoadFieldControls(obj)
            Dim names() As String = obj._fldNames.Split("|"c)
            Dim visible() As String = obj._fldVisible.Split("|"c)
            Dim codes() As String = obj._fldControls.Split("|"c)
            ' Fields are walked by position across the pipe-separated name, visibility and
            ' control-code lists, which must line up.
            For i As Integer = 0 To names.GetUpperBound(0)
                Dim found() As Control = cf.Panel1.Controls.Find(names(i), True)
                ' Only "x" means visible; any other mark must produce no control at all.
                If visible(i) <> "x" Then
                    Assert.Empty(found)
                    Continue For
                End If
                Dim ctrl As Control = Assert.Single(found)
                ' "chktxt" gives a check box and any "cbo" code a combo box. The rest are text
                ' boxes, multi-line exactly when the code starts with "txt-m".
                If codes(i) = "chktxt" Then
                    Assert.IsType(Of CheckBox)(ctrl)
                ElseIf codes(i).StartsWith("cbo") Then
                    Assert.IsType(Of ComboBox)(ctrl)
                Else
                    Assert.Equal(codes(i).StartsWith("txt-m"), Assert.IsType(Of TextBox)(ctrl).Multiline)
                End If
            Next
            ' "1+" and "+1" put grouped fields on one row; column 2 starts at Image_1.
            Assert.Equal(cf.FindMyControl("IsActive").Top, cf.FindMyControl("IsDeleted").Top)
            Assert.Equal(cf.FindMyControl("Item_Quantity").Top, cf.FindMyControl("Item_Name").Top)
            Assert.True(cf.FindMyControl("Image_1").Left > cf.FindMyControl("Item_Name").Left)
            ' Hidden fields are held as values.
            cf.SetFieldValue("K1", "Appraisals_KeyID")
            Assert.Equal("K1", cf.GetFieldValue("Appraisals_KeyID"))
        End Using
    End Sub

    <Fact>
    Public Sub TypedRecordIsSavedAndReadBackTheSame()
        Dim page As fPage = Nothing
        Dim keyID As String = SavedAppraisal(page, "Ring")
        Assert.NotEqual("", keyID)
        ' NewRecord clears the key, so ShowRecord has to load the saved row again.
        page.NewRecord()
        Assert.Equal("", page.CurrentKeyID)
        Assert.True(page.ShowRecord(keyID))
        With page.cFlds
            Assert.Equal("Ring", .GetFieldValue("Appraisal_Title"))
            Assert.Equal("Jewellery", .GetFieldValue("Appraisal_Description"))
            Assert.Equal(New Date(2024, 3, 15).ToShortDateString, .GetFieldValue("Appraisal_Date"))
            Assert.Equal("Bob", .GetFieldValue("Appraised_By"))
            ' The amount comes back formatted to two decimals, and IsActive holds its default.
            Assert.Equal(FormatNumber(1250.5, 2), .GetFieldValue("Invoice_Amount"))
            Assert.Equal("Yes", .GetFieldValue("IsActive"))
        End With
        Assert.Equal(1, page.CurrentRows.Select("KeyID = '" & keyID & "'").Length)
    End Sub

    <Fact>
    Public Sub DeleteHidesTheRowFromTheList()
        Dim page As fPage = Nothing
        Dim keyID As String = SavedAppraisal(page, "Vase")
        ' Deleting only flags the row. It leaves the page's list, stays in the table with
        ' IsDeleted "Yes", and the page is left on no record.
        Assert.True(page.DeleteRecord(False))
        Assert.Equal(0, page.CurrentRows.Select("KeyID = '" & keyID & "'").Length)
        Assert.Equal("Yes", gBase.ReadFieldValueByKey(gApp._tblAppraisals, "IsDeleted", keyID, False))
        Assert.Equal("", page.CurrentKeyID)
    End Sub

    <Fact>
    Public Sub ChildPageStartsNewRowsWithTheParentKey()
        Dim page As fPage = Nothing
        Dim keyID As String = SavedAppraisal(page, "Clock")
        ' A child page opened from a saved record starts with the parent's key and display ID
        ' already filled.
        Dim child As fPage = page.OpenChildPage(gApp._tblAppraisalItems)
        Assert.Equal(keyID, child.cFlds.GetFieldValue("Appraisals_KeyID"))
        Assert.Equal(page.cFlds.GetFieldValue("Appraisals_ID"), child.cFlds.GetFieldValue("Appraisals_ID"))
        child.cFlds.SetFieldValue("1", "Item_No")
        child.cFlds.SetFieldValue("Carriage clock", "Item_Name")
        child.cFlds.SetFieldValue("2", "Item_Quantity")
        child.cFlds.SetFieldValue("300", "Item_Value")
        Assert.True(child.SaveRecord(False))
        Assert.Equal(1, child.CurrentRows.Rows.Count)
        ' The parent's page recomputed its totals (ParentChildRecordSaved).
        Assert.Equal("2", page.cFlds.GetFieldValue("Number_of_Items"))
        ' A further new child row keeps the parent key.
        child.NewRecord()
        Assert.Equal(keyID, child.cFlds.GetFieldValue("Appraisals_KeyID"))
    End Sub

    <Fact>
    Public Sub DefaultValueSetByRightClickFillsTheNextNewRecord()
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        Dim fld As Control = page.cFlds.FindMyControl("Appraised_By")
        ' An empty menu of its own: Mono's text menu would otherwise hide the defaults menu.
        Assert.Empty(fld.ContextMenu.MenuItems)
        fld.Text = "Jane"
        ' The right-click goes through the protected OnMouseUp because the page is not shown; it
        ' is what lets miDefaultSet act on this field.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(fld, New Object() {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        page.cFlds.miDefaultSet.PerformClick()
        ' The field is emptied, so the value seen after NewRecord can only come from the stored
        ' default; a field with no default stays empty.
        fld.Text = ""
        page.NewRecord()
        Assert.Equal("Jane", page.cFlds.GetFieldValue("Appraised_By"))
        Assert.Equal("", page.cFlds.GetFieldValue("Comments"))
        ' Refresh List on a combo names the list to reload.
        Dim refreshed As String = Nothing
        ' The handler records whichever field name the event hands out.
        AddHandler page.cFlds._RequestRefreshList, Sub(fieldName As String) refreshed = fieldName
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(page.cFlds.FindMyControl("Appraisal_Status"), New Object() {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        page.cFlds.miRefreshList.PerformClick()
        Assert.Equal("Appraisal_Status", refreshed)
    End Sub

End Class
