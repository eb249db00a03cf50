''' <summary>Field rules: calculations, validation, auto-numbers, duplicates, drop-down lists, custom labels.</summary>
Public Class FieldRuleTests

    ''' <summary>A new current database with every table.</summary>
    Private Shared Function NewDb() As String
        ' Each test gets its own folder from TestDb.NewDataFolder, so the file name can stay
        ' fixed. The new file is also made current, which later calls through
        ' mData.CurrentConnectionString rely on.
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "rules.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        mData.SetCurrentDatabase(path)
        Return path
    End Function

    ''' <summary>Writes the row into its table (test stand-in for the page's save).</summary>
    Private Shared Sub InsertRow(ByVal row As DataRow)
        ' One column name and one "@name" parameter are added per column, in column order, so the
        ' VALUES list lines up with the column list. The table name and column names go into the
        ' SQL text as they are, so the row's table must carry the real table name.
        Dim names As New List(Of String)
        Dim prms As New Dictionary(Of String, Object)
        For Each c As DataColumn In row.Table.Columns
            names.Add(c.ColumnName)
            prms("@" & c.ColumnName) = row(c)
        Next
        ' Exactly one affected row is expected, so a failed insert stops the test here instead of
        ' surfacing later as missing data.
        Assert.Equal(1, gData.ExecuteUpdateQuery(mData.CurrentConnectionString, "INSERT INTO " & row.Table.TableName & " (" & String.Join(", ", names) &
                                                 ") VALUES (@" & String.Join(", @", names) & ")", False, False, prms))
    End Sub

    ''' <summary>A new appraisal row: customer Ann Lee, a gold ring appraised on 5 March 2026.</summary>
    Private Shared Function NewAppraisal(ByVal tbl As objTbl) As DataRow
        ' NewRow gives a row with the table's columns that is never added to the DataTable; only
        ' InsertRow puts it into the database.
        Dim row As DataRow = tbl._newTbl.NewRow
        row("KeyID") = mData.CreateUniqueID()
        ' The customer text holds a name, " - " and a company; the first test expects
        ' Customer_Name to be the part before the dash.
        row("Contacts_ID") = "Ann Lee - Lee Ltd"
        row("Appraisal_Title") = "Ring"
        row("Appraisal_Description") = "Gold ring"
        ' Dates are stored as text in yyyy-MM-dd HH:mm:ss form; this one is expected to yield
        ' "March" and "2026" in the date-part fields.
        row("Appraisal_Date") = "2026-03-05 00:00:00"
        Return row
    End Function

    Private Shared Function NewItem(ByVal tbl As objTbl, ByVal parentKey As String, ByVal name As String) As DataRow
        Dim row As DataRow = tbl._newTbl.NewRow
        row("KeyID") = mData.CreateUniqueID()
        ' Appraisals_KeyID ties the item to its parent appraisal; the item-number and SQL-total
        ' tests both work per value of this key.
        row("Appraisals_KeyID") = parentKey
        row("Appraisals_ID") = "A"
        row("Item_Name") = name
        Return row
    End Function

    Private Shared Function Design(ByVal tbl As objTbl) As objTbl
        ' The design must be loaded before ValidateDataRow or the field lists are used. Returning
        ' the same object lets a test create and design it in one expression.
        tbl.InitializeDesign()
        Return tbl
    End Function

    <Fact>
    Public Sub NewAppraisalGetsItsReferenceDatePartsCustomerAndTitles()
        NewDb()
        Dim app As objTbl = Design(New objAppraisal)
        Dim row As DataRow = NewAppraisal(app)
        ' True marks the row as new, so defaults and the first reference number are applied; in an
        ' empty database that first reference is 100000.
        Assert.True(app.ValidateDataRow(row, True, False))
        Assert.Equal("100000", row("Reference_No"))
        Assert.Equal("March", row("Appraisal_Month"))
        Assert.Equal("2026", row("Appraisal_Year"))
        Assert.Equal("Ann Lee", row("Customer_Name"))
        ' ToShortDateString follows the current culture, so the expected text is built the same
        ' way instead of being written out.
        Dim shortDate As String = New Date(2026, 3, 5).ToShortDateString
        Assert.Equal(shortDate & " - Ann Lee: Ring (100000)", row("Appraisals_ID"))
        Assert.Equal("100000 - " & shortDate, row("Ref_No_Date"))
    End Sub

    <Fact>
    Public Sub DefaultsEditorAndTodayOnNewRowsOnly()
        NewDb()
        gBase.UserName = "tester"
        Dim app As objTbl = Design(New objAppraisal)
        Dim row As DataRow = NewAppraisal(app)
        row("Appraisal_Date") = DBNull.Value
        Assert.True(app.ValidateDataRow(row, True, False))
        Assert.Equal("Yes", row("IsActive"))
        Assert.Equal("No", row("IsDeleted"))
        Assert.Equal("Not Started", row("Appraisal_Status"))
        Assert.Equal("tester", row("Editor"))
        ' EditDate is a number whose first eight digits are yyyyMMdd. Formatting it with "0" keeps
        ' it out of exponent notation before those digits are taken.
        Assert.Equal(Now.ToString("yyyyMMdd"), CDbl(row("EditDate")).ToString("0").Substring(0, 8))
        ' An empty date on a new row is filled with today at midnight, in the stored text form.
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd 00:00:00"), row("Appraisal_Date"))
        ' An edited record keeps an emptied status: @DEFAULT is for new records.
        row("Appraisal_Status") = ""
        Assert.True(app.ValidateDataRow(row, False, False))
        Assert.Equal("", row("Appraisal_Status"))
    End Sub

    <Fact>
    Public Sub IfTakesThenOrElse()
        NewDb()
        Dim app As objTbl = Design(New objAppraisal)
        Dim row As DataRow = NewAppraisal(app)
        Assert.True(app.ValidateDataRow(row, True, False))
        Assert.Equal("Gold ring", row("Invoice_Description"))
        row("Invoice_Description") = "Valuation"
        ' On the new row the empty Invoice_Description took the description; once it holds its own
        ' value, an edit (False) keeps it.
        Assert.True(app.ValidateDataRow(row, False, False))
        Assert.Equal("Valuation", row("Invoice_Description"))
    End Sub

    <Fact>
    Public Sub TextDropsTheSeparatorsOfEmptyParts()
        NewDb()
        Dim con As objTbl = Design(New objContacts)
        Dim row As DataRow = con._newTbl.NewRow
        row("KeyID") = mData.CreateUniqueID()
        row("First_Name") = "Kim"
        row("Last_Name") = "Ward"
        row("City") = "Hull"
        ' Only first name, last name and city are given. The composed texts are expected without
        ' the separators that would sit between the missing parts.
        Assert.True(con.ValidateDataRow(row, True, False))
        Assert.Equal("Kim Ward", row("Contacts_ID"))
        Assert.Equal("Hull", row("Full_Address"))
        Dim app As objTbl = Design(New objAppraisal)
        Dim appRow As DataRow = NewAppraisal(app)
        ' A contact ID with no " - " part gives the whole ID as the customer name.
        appRow("Contacts_ID") = row("Contacts_ID")
        Assert.True(app.ValidateDataRow(appRow, True, False))
        Assert.Equal("Kim Ward", appRow("Customer_Name"))
    End Sub

    <Fact>
    Public Sub Number2SubtractsAndRounds()
        NewDb()
        Dim app As objTbl = Design(New objAppraisal)
        Dim row As DataRow = NewAppraisal(app)
        row("Invoice_Amount") = 100
        row("Payment_Received_Amount") = 33.335
        Assert.True(app.ValidateDataRow(row, True, False))
        ' 100 − 33.335 = 66.665, which is expected back rounded to two places as 66.67.
        Assert.Equal(66.67, CDbl(row("Balance_Due_Amount")))
    End Sub

    <Fact>
    Public Sub SqlSumsActiveItemsOfThisRecord()
        NewDb()
        Dim app As objTbl = Design(New objAppraisal)
        Dim items As objTbl = Design(New objAppraisalItems)
        Dim row As DataRow = NewAppraisal(app)
        ' The quote in the key checks that the key reaches the totals query intact.
        row("KeyID") = "K'1"
        For Each v As Double In New Double() {10.5, 20, 99}
            Dim itm As DataRow = NewItem(items, "K'1", "Item " & v.ToString)
            itm("Item_Quantity") = 2
            itm("Item_Value") = v
            Assert.True(items.ValidateDataRow(itm, True, False))
            ' The deleted flag is set after validation but before the insert, so the stored row
            ' counts as deleted although it was validated as active.
            If v = 99 Then itm("IsDeleted") = "Yes"
            InsertRow(itm)
        Next
        Assert.True(app.ValidateDataRow(row, False, False))
        ' Only the two active items count. Their quantities 2 + 2 give 4 items, and their values
        ' 10.5 + 20 give 30.5. So Item_Value is summed without multiplying by quantity, and the 99
        ' row is left out.
        Assert.Equal(4, CInt(row("Number_of_Items")))
        Assert.Equal(30.5, CDbl(row("Total_Value")))
    End Sub

    <Fact>
    Public Sub PlainTemplateAndItemNumbersPerParent()
        NewDb()
        Dim items As objTbl = Design(New objAppraisalItems)
        For Each name As String In New String() {"Chair", "Table"}
            Dim itm As DataRow = NewItem(items, "P1", name)
            Assert.True(items.ValidateDataRow(itm, True, False))
            InsertRow(itm)
        Next
        ' Parent P2 has no stored items yet, so its first item is numbered 1 even though P1
        ' already holds two.
        Dim other As DataRow = NewItem(items, "P2", "Lamp")
        Assert.True(items.ValidateDataRow(other, True, False))
        Assert.Equal("1 - Lamp", other("Appraisal_Items_ID"))
        Dim third As DataRow = NewItem(items, "P1", "Desk")
        Assert.True(items.ValidateDataRow(third, True, False))
        ' P1 holds items 1 and 2, so its next item is 3, and the ID joins number and name with " -
        ' ".
        Assert.Equal("3", third("Item_No"))
        Assert.Equal("3 - Desk", third("Appraisal_Items_ID"))
    End Sub

    <Fact>
    Public Sub ReferenceNumberIncrements()
        NewDb()
        Dim app As objTbl = Design(New objAppraisal)
        Dim first As DataRow = NewAppraisal(app)
        Assert.True(app.ValidateDataRow(first, True, False))
        InsertRow(first)
        Dim second As DataRow = NewAppraisal(app)
        Assert.True(app.ValidateDataRow(second, True, False))
        ' The next reference is one above the stored 100000.
        Assert.Equal("100001", second("Reference_No"))
    End Sub

    <Fact>
    Public Sub DuplicateIsRefused()
        NewDb()
        Dim items As objTbl = Design(New objAppraisalItems)
        Dim itm As DataRow = NewItem(items, "P1", "Chair")
        Assert.True(items.ValidateDataRow(itm, True, False))
        InsertRow(itm)
        Dim again As DataRow = NewItem(items, "P1", "Chair")
        ' Forcing Item_No to 1 gives the same ID as the stored row. Validation then fails, and the
        ' reason is read back from the log file.
        again("Item_No") = "1"
        Assert.False(items.ValidateDataRow(again, True, False))
        Assert.Contains("Appraisal Items_ID ""1 - Chair"" already exists", IO.File.ReadAllText(gLogs.LogFilePath()))
    End Sub

    <Fact>
    Public Sub RequiredFieldIsRefusedByLabel()
        NewDb()
        Dim app As objTbl = Design(New objAppraisal)
        Dim row As DataRow = NewAppraisal(app)
        row("Contacts_ID") = ""
        Assert.False(app.ValidateDataRow(row, True, False))
        ' The message names the field by its label, not by its column name Contacts_ID.
        Assert.Contains("Please enter a value for Customer ID.", IO.File.ReadAllText(gLogs.LogFilePath()))
    End Sub

    <Fact>
    Public Sub TooLongValueIsRefused()
        NewDb()
        Dim app As objTbl = Design(New objAppraisal)
        Dim row As DataRow = NewAppraisal(app)
        ' 51 characters is one over this field's 50-character limit.
        row("Appraisal_Title") = New String("r"c, 51)
        Assert.False(app.ValidateDataRow(row, True, False))
        Assert.Contains("Appraisal Title can hold at most 50 characters.", IO.File.ReadAllText(gLogs.LogFilePath()))
    End Sub

    <Fact>
    Public Sub WrongTypesAreRefused()
        NewDb()
        ' All three columns are VARCHAR, so the raw text reaches ValidateInput. The types checked
        ' come from its own pipe-separated list, matched by position to the names.
        Dim tbl As DataTable = mData.CreateEmptyTable("Qty|Price|Due", "VARCHAR|VARCHAR|VARCHAR", "Scratch")
        ' Each case breaks exactly one field; the fourth element is the message expected for it.
        Dim cases As String()() = {New String() {"2.5", "1", "2026-01-01", "Qty must be a whole number."},
                                   New String() {"2", "x1", "2026-01-01", "Price must be a number."},
                                   New String() {"2", "1", "31st", "Due must be a date."}}
        For Each c As String() In cases
            Dim row As DataRow = tbl.NewRow
            row.ItemArray = New Object() {c(0), c(1), c(2)}
            ' The log accumulates across cases, so each check only needs its own message somewhere
            ' in the file.
            Assert.False(gBase.ValidateInput(row, "Qty|Price|Due", "INT|NUMERIC|DATETIME", "", "", "", "", "", "", True, False))
            Assert.Contains(c(3), IO.File.ReadAllText(gLogs.LogFilePath()))
        Next
    End Sub

    <Fact>
    Public Sub ReplaceFieldNamesFormatsStoredDates()
        Dim tbl As DataTable = mData.CreateEmptyTable("Title|Due", "VARCHAR|DATETIME", "Scratch")
        Dim row As DataRow = tbl.Rows.Add("Ring", "2026-03-05 00:00:00")
        ' No database is opened here. Tokens match their columns without regard to case ("[title]"
        ' fills Title), and a stored date text is shown as a short date.
        Assert.Equal("Ring due " & New Date(2026, 3, 5).ToShortDateString, gCalcs.ReplaceFieldNamesWithValues(row, New String() {"Title", "Due"}, Nothing, "[title] due [Due]"))
    End Sub

    <Fact>
    Public Sub ListRoundTripAndDelete()
        NewDb()
        Dim values As New ArrayList From {"Open", "Closed, paid", "On hold"}
        ' A value holding a comma checks that the list keeps it as one item through save and
        ' lookup.
        Assert.True(gBase.SysSaveCustomSetting(gBase.LKUP_FILLIST, "Appraisals", "Appraisal_Status", "", values))
        Assert.Equal(values, gBase.SysLookupsCustomSetting(gBase.LKUP_FILLIST, "Appraisals", "Appraisal_Status"))
        ' Saving again replaces the whole list instead of adding to it.
        Assert.True(gBase.SysSaveCustomSetting(gBase.LKUP_FILLIST, "Appraisals", "Appraisal_Status", "", New ArrayList From {"Open"}))
        Assert.Equal(New ArrayList From {"Open"}, gBase.SysLookupsCustomSetting(gBase.LKUP_FILLIST, "Appraisals", "Appraisal_Status"))
        ' A list holding only "DELETE" removes the setting, and System_Lookups is left with no
        ' rows at all.
        Assert.True(gBase.SysSaveCustomSetting(gBase.LKUP_FILLIST, "Appraisals", "Appraisal_Status", "", New ArrayList From {"DELETE"}))
        Assert.Empty(gBase.SysLookupsCustomSetting(gBase.LKUP_FILLIST, "Appraisals", "Appraisal_Status"))
        Assert.Equal(0L, CLng(gData.ReadDataTable(mData.CurrentConnectionString, "SELECT COUNT(*) AS n FROM System_Lookups").Rows(0)("n")))
    End Sub

    <Fact>
    Public Sub CustomLabelsReplaceTheDesigns()
        NewDb()
        Dim app As objTbl = Design(New objAppraisal)
        ' Before any custom options are saved, the live labels equal the design's defaults.
        Assert.Equal(app._fldLabelsDef, app._fldLabels)
        Dim labels() As String = app._fldLabels.Split("|"c)
        Dim visible() As String = app._fldVisible.Split("|"c)
        ' Index 10 is the label that defaults to "Appraisal Title", as checked below; emptying
        ' index 11's visibility mark hides that field.
        labels(10) = "Item Appraised"
        visible(11) = ""
        Assert.True(gBase.SaveCustomOptions("Appraisals", "", app._fldNames, String.Join("|", labels), String.Join("|", visible)))
        ' A fresh design object is needed to pick up the saved options; _fldLabelsDef still keeps
        ' the default.
        app = Design(New objAppraisal)
        Assert.Equal("Item Appraised", app._fldLabels.Split("|"c)(10))
        Assert.Equal("", app._fldVisible.Split("|"c)(11))
        Assert.Equal("Appraisal Title", app._fldLabelsDef.Split("|"c)(10))
        ' Once the custom options are deleted, the next design falls back to the default labels.
        Assert.True(gBase.DeleteCustomOptions("Appraisals", ""))
        Assert.Equal(app._fldLabelsDef, Design(New objAppraisal)._fldLabels)
    End Sub

End Class
