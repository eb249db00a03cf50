Imports System.IO
Imports System.Reflection

''' <summary>Reports: PDF output, who may run a report, query building, layout utilities, default reports, batch print.</summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' The test's own data folder, holding the database, output folders and log files.
    ''' </summary>
    Private _folder As String = ""

    ''' <summary>A new database (seeded with the default reports) holding three contacts.</summary>
    Public Sub New()
        _folder = TestDb.NewDataFolder()
        Assert.True(mData.CreateNewDatabase(Path.Combine(_folder, "Reports.sdb")))
        mData.SetCurrentDatabase(Path.Combine(_folder, "Reports.sdb"))
        ' EditDate is a yyyyMMddHHmmss number. K2 (March) is newest, then K3 (February), then K1
        ' (January); K1 and K3 share a country.
        AddContact("K1", "Alice Smith", "Ireland", 20240101000000.0)
        AddContact("K2", "Bob Jones", "France", 20240301000000.0)
        AddContact("K3", "Carla Diaz", "Ireland", 20240201000000.0)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        gApp.CloseAllAppObjects()
        mData.SetCurrentDatabase("")
    End Sub

    Private Sub AddContact(ByVal key As String, ByVal contactID As String, ByVal country As String, ByVal editDate As Double)
        Dim prms As New Dictionary(Of String, Object) From {{"@k", key}, {"@id", contactID}, {"@c", country}, {"@d", editDate}}
        ' The rows are written directly as active and not deleted, so the report queries list
        ' them.
        gData.ExecuteUpdateQuery(mData.CurrentConnectionString, "INSERT INTO Contacts (KeyID, IsActive, IsDeleted, Contacts_ID, Country, EditDate) VALUES (@k, 'Yes', 'No', @id, @c, @d)", False, False, prms)
    End Sub

    Private Function ReportRow(ByVal rpts As objSysReports, ByVal title As String) As DataRow
        ' The title goes straight into the filter, and Rows(0) throws when no report has that
        ' title.
        Return rpts.ReadTableData(False, 0, "Report_Title = '" & title & "'", "").Rows(0)
    End Function

    Private Function PdfText(ByVal pdfFile As String) As String
        Using doc As UglyToad.PdfPig.PdfDocument = UglyToad.PdfPig.PdfDocument.Open(pdfFile)
            ' The pages are joined with line feeds, so one Contains check covers the whole
            ' document.
            Return String.Join(vbLf, doc.GetPages().Select(Function(p) p.Text))
        End Using
    End Function

    ''' <summary>While the test waits in a modal window (message box, batch dialog), answers it with Yes/OK.</summary>
    Private Function AutoAnswer() As Timer
        ' A Windows Forms timer ticks on the UI thread while a modal window runs its message loop.
        ' That lets it answer dialogs that the test's own call is blocked on.
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                     ' Setting DialogResult closes a modal form; the batch dialog
                                     ' gets OK, and every other modal form gets Yes.
                                     If f.Modal Then f.DialogResult = If(TypeOf f Is dlgReportBatch, DialogResult.OK, DialogResult.Yes)
                                 Next
                             End Sub
        tmr.Start()
        ' The caller disposes the timer with Using, which stops it once the answered call has
        ' returned.
        Return tmr
    End Function

    Private Sub WritePdf(ByVal word As String, ByVal pdfFile As String)
        Dim tbl As New DataTable
        tbl.Columns.Add("Word")
        tbl.Rows.Add(word)
        ' A one-row, one-column table with no layout loaded; the combine and batch tests later
        ' find the word in the exported text.
        Dim rpt As New DataReports.SectionReport With {.DataSource = tbl}
        rpt.ExportPdf(pdfFile)
    End Sub

    <Fact>
    Public Sub ContactsListExportedToPdfHoldsTheRowsValues()
        Dim outDir As String = Path.Combine(_folder, "out")
        Dim rpts As objSysReports = gBase.NewSysReports()
        ' Exports the single report to outDir without a preview, so exactly one PDF is expected
        ' there.
        rpts.RunReports(Nothing, New ArrayList From {"Contacts List"}, "", "Contacts", False, True, outDir, False, False)
        Dim pdfFiles() As String = Directory.GetFiles(outDir, "*.pdf")
        Assert.Single(pdfFiles)
        Dim text As String = PdfText(pdfFiles(0))
        ' Every contact's name and the record-count line must appear in the PDF text.
        For Each contact As String In {"Alice Smith", "Bob Jones", "Carla Diaz", "3 records"}
            Assert.Contains(contact, text)
        Next
    End Sub

    <Fact>
    Public Sub PreviewEmailFillsTitleInSubjectAndAttachmentName()
        Dim openLog As String = Path.Combine(_folder, "mail.log")
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", openLog)
        ' In both templates @TITLE takes the report title and [Contacts_ID] a contact's value, as
        ' the assertions below show.
        gPrefs.UserPrefSave("Contacts", "EmailSubjectTemplate", "@TITLE for [Contacts_ID]")
        gPrefs.UserPrefSave("Contacts", "FileTemplate", "@TITLE of [Contacts_ID]")
        ' The user clicks E-mail in the preview, then closes it.
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each f As dlgRptPreview In Application.OpenForms.OfType(Of dlgRptPreview).ToList
                                     ' The timer stops on the first preview it finds, so E-mail is
                                     ' clicked only once.
                                     tmr.Stop()
                                     f.Controls.OfType(Of ToolStrip).First.Items("E-mail").PerformClick()
                                     f.Close()
                                 Next
                             End Sub
        tmr.Start()
        ' True asks for a preview; RunReports returns only after the timer has closed it.
        gBase.NewSysReports().RunReports(Nothing, New ArrayList From {"Contacts List"}, "", "Contacts", True, False, "", False, False)
        tmr.Dispose()
        ' The opener writes its log apart from the test, so the test polls for up to 10 seconds.
        Dim waitUntil As Date = Now.AddSeconds(10)
        Do Until File.Exists(openLog) OrElse Now > waitUntil
            Threading.Thread.Sleep(100)
        Loop
        ' The mail link is URL-encoded. Unescaping lets subject and attachment be matched as plain
        ' text, and the "&" shows where the subject ends.
        Dim mail As String = Uri.UnescapeDataString(File.ReadAllText(openLog))
        Assert.Contains("subject=Contacts List for Alice Smith&", mail)
        Assert.Contains(Path.DirectorySeparatorChar & "Contacts List of Alice Smith.pdf", mail)
    End Sub

    <Fact>
    Public Sub ActiveReportsHonoursSecurityList()
        ' Security_List holds user names separated by "; ".
        gData.ExecuteUpdateQuery(mData.CurrentConnectionString, "UPDATE System_Reports SET Security_List = 'alice; bob' WHERE Report_Title = 'Contacts List'")
        Dim keepUser As String = gBase.UserName
        Dim sng As ArrayList = Nothing, rpt As ArrayList = Nothing
        Try
            gBase.UserName = "carol"
            ' A user missing from the list is refused, and so is "Bob", so a name must match the
            ' list's case exactly.
            Assert.False(gBase.ActiveReports(sng, rpt, "Contacts"))
            gBase.UserName = "Bob"
            Assert.False(gBase.ActiveReports(sng, rpt, "Contacts"))
            gBase.UserName = "bob"
            Assert.True(gBase.ActiveReports(sng, rpt, "Contacts"))
            Assert.Equal(New Object() {"Contacts List"}, rpt.ToArray)
            ' Single-record reports and full reports come back apart; chart mode lists the chart reports.
            Assert.True(gBase.ActiveReports(sng, rpt, "Appraisals"))
            Assert.Equal(New Object() {"Appraisal"}, sng.ToArray)
            Assert.Equal(New Object() {"Appraisals List"}, rpt.ToArray)
            ' The extra True switches the lookup to chart reports.
            Assert.True(gBase.ActiveReports(sng, rpt, "Contacts", True))
            Assert.Equal(New Object() {"Chart Report"}, rpt.ToArray)
        Finally
            ' UserName is shared state, so it is restored even when an assertion fails.
            gBase.UserName = keepUser
        End Try
    End Sub

    <Fact>
    Public Sub RecordPageOffersTheReportsFiledUnderItsTable()
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        Dim mnu As ToolStripDropDownButton = page.tsButtons.Items("btnReports")
        ' The single-record report comes first, marked "(this record)", followed by the list
        ' report.
        Assert.Equal({"Appraisal (this record)", "Appraisals List"}, mnu.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).Take(2).ToArray)
        page.Close()
    End Sub

    <Fact>
    Public Sub ReadDataByReportFilterAddsFilterKeyAndNewestFirst()
        Dim rpts As objSysReports = gBase.NewSysReports()
        Dim row As DataRow = ReportRow(rpts, "Contacts List")
        ' The method is private, so it is reached through reflection; the two False arguments are
        ' passed as they are.
        Dim reader As MethodInfo = GetType(objSysReports).GetMethod("ReadDataByReportFilter", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim read = Function(rowsToRead As Integer, key As String, extra As String) As String()
                       Dim tbl As DataTable = reader.Invoke(rpts, New Object() {row, rowsToRead, key, extra, False, False})
                       Return tbl.Rows.Cast(Of DataRow).Select(Function(r) r("Contacts_ID").ToString).ToArray
                   End Function
        ' An extra filter narrows the report's rows to the two contacts of that country.
        Assert.Equal({"Alice Smith", "Carla Diaz"}, read(0, "", "[Contacts].Country = 'Ireland'"))
        ' A key selects just that one record.
        Assert.Equal({"Bob Jones"}, read(0, "K2", ""))
        ' One row without a key is the last edited one, whatever the query's own sort.
        Assert.Equal({"Bob Jones"}, read(1, "", ""))
        Assert.Equal({"Carla Diaz"}, read(1, "", "[Contacts].Country = 'Ireland'"))
    End Sub

    <Fact>
    Public Sub ReadFieldNamesListsLayoutAndScriptFieldsAndClearScriptEmptiesTheScript()
        Dim rpts As objSysReports = gBase.NewSysReports()
        Dim layout As New DataReports.SectionReport
        Dim layoutFile As String = Path.Combine(_folder, "layout.xml")
        ' Report_Template holds a default report's layout bytes; they are written to a file so the
        ' layout class can load them.
        File.WriteAllBytes(layoutFile, ReportRow(rpts, "Sample - List Report")("Report_Template"))
        layout.LoadLayout(layoutFile)
        ' The two layout fields are given out of alphabetical order, while the list below expects
        ' them sorted.
        layout.SetFields(New List(Of DataReports.ReportField) From {New DataReports.ReportField With {.DataField = "Country"}, New DataReports.ReportField With {.DataField = "City"}})
        ' The script names Amount, Status and MyTextFld, yet only Amount and Status are expected
        ' under Script Fields.
        layout.Script = "If _Report.Fields(""Amount"").Value > 0 Then" & vbCrLf & vbTab & "_Report.Fields(""Status"").Value = _Report.Fields(""MyTextFld"").Value"
        layout.SaveLayout(layoutFile)
        Dim openLog As String = Path.Combine(_folder, "xdg-open.log")
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", openLog)
        ' The field list is written to a text file and handed to the opener; the first line of the
        ' opener's log is that file's path.
        rpts.ReadFieldsFromTemplate(File.ReadAllBytes(layoutFile), "Sample")
        Dim waitUntil As Date = Now.AddSeconds(10)
        Do Until File.Exists(openLog) OrElse Now > waitUntil
            Threading.Thread.Sleep(100)
        Loop
        Assert.Equal({"Layout Fields", "---------------", "City", "Country", "", "Script Fields", "---------------", "Amount", "Status"},
                     File.ReadAllLines(File.ReadAllLines(openLog)(0).Trim))

        Dim tbl As New DataTable
        tbl.Columns.Add("Report_Template", GetType(Byte()))
        Dim row As DataRow = tbl.Rows.Add(File.ReadAllBytes(layoutFile))
        ' ClearScriptFromXML asks for confirmation, which the timer answers with Yes.
        Using AutoAnswer()
            Assert.True(rpts.ClearScriptFromXML(row))
        End Using
        ' The changed bytes are written back and reloaded, to check that the script is empty and
        ' both fields remain.
        File.WriteAllBytes(layoutFile, row("Report_Template"))
        layout.LoadLayout(layoutFile)
        Assert.Equal("", layout.Script)
        Assert.Equal(2, layout.Fields.Count)
    End Sub

    <Fact>
    Public Sub SecurityListDeleteRemovesTheChosenUser()
        ' Saved before the page opens, so the page is built with this setting in place.
        gBase.SaveSystemSetting("NetBIOS", "Yes")
        Dim page As fPage = gBase.OpenTablePageByName("System_Reports", "", False, "")
        Dim rpts As objSysReports = page.TableObject
        Assert.True(page.ShowRecord(ReportRow(rpts, "Contacts List")("KeyID").ToString))
        page.cFlds.SetFieldValue("alice; bob; carol", "Security_List")
        ' Index 1 is the second user in "alice; bob; carol".
        DirectCast(page.cFlds.FindMyControl("Security_List"), ListBox).SelectedIndex = 1
        ' The field's own button removes the selected entry, and the value keeps the rest in their
        ' order.
        DirectCast(page.cFlds.FindMyControl("btnCustomSecurity_List_c1"), Button).PerformClick()
        Assert.Equal("alice; carol", page.cFlds.GetFieldValue("Security_List"))
        page.Close()
    End Sub

    <Fact>
    Public Sub RestoreDefaultReportsBringsBackADeletedDefaultAndKeepsOwnReports()
        Dim conn As String = mData.CurrentConnectionString
        ' A default report is flagged deleted and its description changed, and a report of the
        ' user's own is then added.
        gData.ExecuteUpdateQuery(conn, "UPDATE System_Reports SET IsDeleted = 'Yes', Report_Description = 'changed' WHERE Report_Title = 'Contacts List'")
        gData.ExecuteUpdateQuery(conn, "INSERT INTO System_Reports (KeyID, IsActive, IsDeleted, Item_No, Report_Title, Menu_Table) VALUES ('MINE', 'Yes', 'No', '5', 'My Report', 'Contacts')")
        ' The restore is expected to return 6, and afterwards the table holds 7 reports: the
        ' defaults plus the own one.
        Assert.Equal(6, gResource.RestoreTableData("System_Reports"))
        Dim tbl As DataTable = gData.ReadDataTable(conn, "SELECT Report_Title, IsDeleted, Report_Description FROM System_Reports WHERE Menu_Table = 'Contacts' ORDER BY Report_Title")
        ' The deleted default is back as active with its default description, and the own report
        ' is kept with no description.
        Assert.Equal({"Contacts List|No|All active contacts.", "My Report|No|"}, tbl.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray)
        Assert.Equal(7, gData.ReadDataTable(conn, "SELECT KeyID FROM System_Reports").Rows.Count)
    End Sub

    <Fact>
    Public Sub BatchPrintWritesOnePdfPerRowAndSkipsRowsAlreadyPrinted()
        Dim rpts As objSysReports = gBase.NewSysReports()
        Dim reportKey As String = ReportRow(rpts, "Contacts List")("KeyID").ToString
        Dim outDir As String = Path.Combine(_folder, "batch")
        Dim history As String = Path.Combine(_folder, "history.txt")
        ' One row only: every printed row pauses WaitASec(5) twice.
        gPrefs.UserPrefSave("BatchPrint_" & reportKey, "OutputFolder", outDir)
        gPrefs.UserPrefSave("BatchPrint_" & reportKey, "FileName", "[Contacts_ID]")
        gPrefs.UserPrefSave("BatchPrint_" & reportKey, "DupCheckQuery", "SELECT [Contacts].KeyID, [Contacts].Contacts_ID FROM [Contacts] WHERE [Contacts].Country = 'France'")
        gPrefs.UserPrefSave("BatchPrint_" & reportKey, "HistoryFile", history)
        ' Of the earlier PDFs in the duplicate folder only the one of the same name is combined.
        Dim dupDir As String = Directory.CreateDirectory(Path.Combine(_folder, "dup")).FullName
        WritePdf("Alice Smith", Path.Combine(dupDir, "Alice Smith.pdf"))
        WritePdf("Earlier Bob", Path.Combine(dupDir, "Bob Jones.pdf"))
        gPrefs.UserPrefSave("BatchPrint_" & reportKey, "DupFolder", dupDir)
        ' After two runs there is one PDF and one duplicate line in the history, so the second run
        ' does not print the same row again.
        For run As Integer = 1 To 2
            Using AutoAnswer()
                rpts.BatchPrintReport(reportKey, False)
            End Using
        Next
        Dim pdfFiles() As String = Directory.GetFiles(outDir, "*.pdf").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray
        ' Only the France contact was printed.
        Assert.Equal({"Bob Jones.pdf"}, pdfFiles)
        Dim text As String = PdfText(Path.Combine(outDir, "Bob Jones.pdf"))
        Assert.Contains("Bob Jones", text)
        Assert.DoesNotContain("Alice Smith", text)
        ' The earlier PDF of the same name was combined into the new one.
        Assert.Contains("Earlier Bob", text)
        Assert.Equal(1, File.ReadAllLines(history).Count(Function(l) l.StartsWith("***DUPLICATE: ")))
    End Sub

    <Fact>
    Public Sub CombineFilesMergesTwoPdfsIntoOne()
        Dim parts As New ArrayList
        For Each word As String In {"First", "Second"}
            parts.Add(Path.Combine(_folder, word & ".pdf"))
            ' Each path is added to the list before its PDF is written, so parts(parts.Count - 1)
            ' is the path just added.
            WritePdf(word, parts(parts.Count - 1))
        Next
        Dim combined As String = Path.Combine(_folder, "combined.pdf")
        Assert.True(gPDFUtils.CombineFiles(parts, combined))
        Using doc As UglyToad.PdfPig.PdfDocument = UglyToad.PdfPig.PdfDocument.Open(combined)
            ' One page comes out per input, in list order.
            Assert.Equal(2, doc.NumberOfPages)
            Assert.Contains("First", doc.GetPage(1).Text)
            Assert.Contains("Second", doc.GetPage(2).Text)
        End Using
        ' A missing input makes CombineFiles return False.
        Assert.False(gPDFUtils.CombineFiles(New ArrayList From {Path.Combine(_folder, "missing.pdf")}, combined))
    End Sub

End Class
