''' <summary>The chart controls and the chart window, read back from the groups the controls computed.</summary>
Public Class ChartTests

    ''' <summary>Status|Amount rows: Open 10, 20, 0; Closed 5 and one without an amount; Pending 4; one without a status, 7.</summary>
    Private Function SampleRows() As DataTable
        ' Columns added without a type hold strings, so every amount arrives as text. "Closed|"
        ' splits into a status with an empty amount, and "|7" into an empty status, which the
        ' charts label <Empty Value>.
        Dim tbl As New DataTable("Sample")
        tbl.Columns.Add("Status")
        tbl.Columns.Add("Amount")
        For Each pair As String In {"Open|10", "Open|20", "Open|0", "Closed|5", "Closed|", "Pending|4", "|7"}
            tbl.Rows.Add(pair.Split("|"c))
        Next
        Return tbl
    End Function

    Private Function LoadChart(ByVal calcType As String, ByVal chartType As String, ByVal excludeEmpty As Boolean, Optional ByVal sortByValue As String = "") As ctrlCharts
        ' The chart is put on its own form so each test can dispose the whole window through
        ' ParentForm, and TempDirectory gets a fresh folder for each chart.
        Dim chart As New ctrlCharts With {.TempDirectory = TestDb.NewDataFolder()}
        Dim frm As New Form
        frm.Controls.Add(chart)
        ' Only the calculation, the empty-value switch, the sort and the chart type vary between
        ' tests; "Amounts" is the title that the print test reads back as ChartTitle.
        chart.LoadChart(SampleRows(), "Status", "Amount", BARCHART_COLORS_DEFAULT, True, 2, "Amounts", calcType,
                        excludeEmpty, True, True, True, sortByValue, chartType, "", True)
        Return chart
    End Function

    Private Function Groups(ByVal chart As ctrlCharts) As String
        ' Single throws unless the chart holds exactly one ctrlChartBase, so a chart type that
        ' built no drawing control fails here. Values are formatted with "0.##", so 15 reads "15"
        ' and 2.5 would read "2.5".
        Dim ctl As ctrlChartBase = chart.Controls.OfType(Of ctrlChartBase).Single
        Return String.Join(";", ctl.Groups.Select(Function(g) g.Label & "=" & g.Value.ToString("0.##")))
    End Function

    ''' <summary>
    ''' Worked from the sample rows: Open has three rows, sums to 10+20+0=30 and averages 30/3=15.
    ''' Closed counts two rows but sums and averages to 5, so its row without an amount is counted
    ''' yet left out of the average. The empty status holds the single 7.
    ''' </summary>
    <Theory>
    <InlineData("COUNT", "<Empty Value>=1;Closed=2;Open=3;Pending=1")>
    <InlineData("SUM", "<Empty Value>=7;Closed=5;Open=30;Pending=4")>
    <InlineData("AVERAGE", "<Empty Value>=7;Closed=5;Open=15;Pending=4")>
    Public Sub BarChartGroupsRowsWithTheCalculation(ByVal calcType As String, ByVal expected As String)
        Dim chart As ctrlCharts = LoadChart(calcType, "Bar Chart", False)
        Assert.Equal(expected, Groups(chart))
        chart.ParentForm.Dispose()
    End Sub

    <Fact>
    Public Sub PieChartExcludesOrShowsEmptyValues()
        ' Excluding empties drops the row without a status. The DESC sort orders groups by value
        ' (30, 5, 4), and when the empty group is kept its 7 falls between Open and Closed.
        Dim chart As ctrlCharts = LoadChart("SUM", "Pie Chart", True, "DESC")
        Assert.Equal("Open=30;Closed=5;Pending=4", Groups(chart))
        chart.ParentForm.Dispose()
        chart = LoadChart("SUM", "Pie Chart", False, "DESC")
        Assert.Equal("Open=30;<Empty Value>=7;Closed=5;Pending=4", Groups(chart))
        chart.ParentForm.Dispose()
    End Sub

    <Fact>
    Public Sub FilterChartToTwoValuesShowsOnlyThoseGroups()
        Dim chart As ctrlCharts = LoadChart("COUNT", "Bar Chart", False)
        ' The picker is modal: a timer on the same thread ticks in its message loop and answers it.
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    ' The open forms are copied with ToList because clicking OK
                                    ' closes the dialog while the loop runs. The timer is stopped
                                    ' first so a later tick does nothing. IndexOf gives -1 for an
                                    ' item not in the list, and SetItemChecked refuses that index.
                                    For Each dlg As dlgCheckList In Application.OpenForms.OfType(Of dlgCheckList).ToList
                                        answer.Stop()
                                        dlg.lstItems.SetItemChecked(dlg.lstItems.Items.IndexOf("Open"), True)
                                        dlg.lstItems.SetItemChecked(dlg.lstItems.Items.IndexOf("Pending"), True)
                                        dlg.btnOK.PerformClick()
                                    Next
                                End Sub
        answer.Start()
        ' PerformClick returns only after the modal picker closes, so the groups and filter text
        ' read below already reflect the two ticked values.
        chart.miFilterChart.PerformClick()
        answer.Dispose()
        Assert.Equal("Open=3;Pending=1", Groups(chart))
        Assert.Equal("Status = Open OR Pending", chart.txtFilter.Text)
        chart.ParentForm.Dispose()
    End Sub

    <Fact>
    Public Sub SaveChartAsBitmapWritesTheChartPanelUnderItsTitle()
        Dim chart As ctrlCharts = LoadChart("COUNT", "Pie Chart", False)
        Dim panel As Panel = chart.Controls.OfType(Of ctrlChartBase).Single.Panel1
        Dim file As String = IO.Path.Combine(TestDb.NewDataFolder(), "chart.bmp")
        ' The saved image is the chart panel with room for the title: its width is the panel's
        ' width, and its height is the panel's height plus two title-label heights.
        Assert.True(chart.SaveChartAsBitmap(file))
        ' Image.FromFile keeps the file open until the image is disposed; the Using block releases
        ' it.
        Using img As Image = Image.FromFile(file)
            Assert.Equal(panel.Width, img.Width)
            Assert.Equal(panel.Height + chart.lblTitle.Height * 2, img.Height)
        End Using
        chart.ParentForm.Dispose()
        ' The line chart is drawn by the bar control.
        chart = LoadChart("COUNT", "Line Chart", False)
        Assert.True(chart.SaveChartAsBitmap(file & "2"))
        chart.ParentForm.Dispose()
    End Sub

    <Fact>
    Public Sub CopyChartLeavesAReadableImageOnTheClipboard()
        Dim chart As ctrlCharts = LoadChart("COUNT", "Bar Chart", False)
        chart.miCopyChart.PerformClick()
        ' Under Mono the clipboard keeps the bitmap and serialises it whenever the clipboard is read (here, or by
        ' another program pasting); a disposed bitmap makes that throw and ends the program.
        Assert.NotNull(Clipboard.GetDataObject())
        chart.ParentForm.Dispose()
    End Sub

    <Fact>
    Public Sub PrintMenuHandsTheChartImageToThePrintPath()
        ' The print path needs a current database, so a fresh one is created and made current
        ' here, and it is cleared again once both chart types have printed.
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "Charts.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        mData.SetCurrentDatabase(path)
        For Each chartType As String In {"Pie Chart", "Line Chart"}
            Dim chart As ctrlCharts = LoadChart("COUNT", chartType, False)
            Dim printed As DataTable = Nothing, report As String = ""
            ' The handler keeps the table and report name that the print menu item raises, so the
            ' asserts below can read them; ChartImage must hold bytes that an Image can be read
            ' from.
            AddHandler chart._RequestPrintData, Sub(ByRef tbl As DataTable, title As String, reportName As String)
                                                    printed = tbl
                                                    report = reportName
                                                End Sub
            ' Single throws unless exactly one drop-down item is named "Chart Report".
            chart.miPrintChart.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Chart Report").PerformClick()
            Assert.Equal("Chart Report", report)
            Assert.Equal("Amounts", printed.Rows.Cast(Of DataRow).Single()("ChartTitle"))
            Using img As Image = Image.FromStream(New IO.MemoryStream(CType(printed.Rows(0)("ChartImage"), Byte())))
                Assert.True(img.Width > 0)
            End Using
            chart.ParentForm.Dispose()
        Next
        gApp.CloseAllAppObjects()
        mData.SetCurrentDatabase("")
    End Sub

    <Fact>
    Public Sub PageChartButtonChartsThePageRowsAndRemembersTheChartType()
        Dim path As String = IO.Path.Combine(TestDb.NewDataFolder(), "Charts.sdb")
        Assert.True(mData.CreateNewDatabase(path))
        mData.SetCurrentDatabase(path)
        Dim page As fPage = gBase.OpenTablePageByName(gApp._tblAppraisals, "", False, "")
        ' Three appraisals give Open 100+50=150 and Closed 25. The chart, grouped by status and
        ' summing the invoice amount, shows these in label order.
        For Each pair As String In {"Open|100", "Open|50", "Closed|25"}
            page.NewRecord()
            page.cFlds.SetFieldValue("Smith - Ann Smith", "Contacts_ID")
            page.cFlds.SetFieldValue("Ring " & pair.Replace("|"c, " "c), "Appraisal_Title")
            page.cFlds.SetFieldValue("Jewellery", "Appraisal_Description")
            page.cFlds.SetFieldValue(New Date(2024, 3, 15).ToShortDateString, "Appraisal_Date")
            page.cFlds.SetFieldValue(pair.Split("|"c)(0), "Appraisal_Status")
            page.cFlds.SetFieldValue(pair.Split("|"c)(1), "Invoice_Amount")
            Assert.True(page.SaveRecord(False))
        Next
        ' The first chart opened from a page is a bar chart; choosing the group and value combos
        ' regroups it with no further click.
        page.tsButtons.Items("btnChart").PerformClick()
        Dim frm As fChart = Application.OpenForms.OfType(Of fChart).Single
        frm.cboGroup.SelectedIndex = frm.cboGroup.Items.IndexOf("Appraisal Status")
        frm.cboValue.SelectedIndex = frm.cboValue.Items.IndexOf("Sum of Invoice Amount")
        Assert.Equal("Closed=25;Open=150", Groups(frm.ctlChart))
        Assert.Equal("Bar Chart", frm.ctlChart.ChartType)
        ' Switching to a pie chart before closing is what the reopened window must show, so the
        ' chart type outlives the window.
        frm.ctlChart.btnPieChart.PerformClick()
        frm.Close()
        page.tsButtons.Items("btnChart").PerformClick()
        frm = Application.OpenForms.OfType(Of fChart).Single
        Assert.Equal("Pie Chart", frm.ctlChart.ChartType)
        frm.Close()
        page.Close()
        gApp.CloseAllAppObjects()
        mData.SetCurrentDatabase("")
    End Sub

End Class
