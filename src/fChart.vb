''' <summary>
''' The chart window: a record page's current rows as a bar or pie chart (ctrlCharts), grouped
''' by one of the table's filter fields and showing the count of records or the sum of a numeric
''' field. It prints through the chart reports, saves the image where the user chooses and
''' remembers the chart type the user last chose.
''' </summary>
Friend Class fChart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The user-preference section that keeps the last chart type, read by LoadChart and written
    ''' when the user changes the type.
    ''' </summary>
    Private Const PREF_SECTION As String = "Charts"
    Friend WithEvents ctlChart As New ctrlCharts With {.Dock = DockStyle.Fill}
    Friend WithEvents cboGroup As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
    Friend WithEvents cboValue As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
    Private _tblObj As objTbl = Nothing
    Private _rows As DataTable = Nothing
    ''' <summary>
    ''' Parallel to cboGroup: item i of the combo charts _groupFields(i).
    ''' </summary>
    Private _groupFields As New List(Of String)
    ''' <summary>Parallel to cboValue: "" = count of records, else the numeric field to sum.</summary>
    Private _valueFields As New List(Of String)
    ''' <summary>
    ''' Each SelectedIndex assignment during LoadTableChart raises SelectedIndexChanged; this flag
    ''' makes LoadChart ignore those, so the chart is drawn once at the end.
    ''' </summary>
    Private _isLoading As Boolean = False

    Friend Sub New()
        Dim pnlTop As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32, .BackColor = Color.White}
        pnlTop.Controls.Add(New Label With {.Text = "Group by:", .AutoSize = True, .Margin = New Padding(6, 8, 3, 0)})
        pnlTop.Controls.Add(cboGroup)
        pnlTop.Controls.Add(New Label With {.Text = "Show:", .AutoSize = True, .Margin = New Padding(12, 8, 3, 0)})
        pnlTop.Controls.Add(cboValue)
        Me.Text = "Chart"
        Me.Size = New Size(760, 560)
        Me.Controls.Add(ctlChart)
        ' pnlTop is added last, so it docks to the top first and the chart fills the rest.
        Me.Controls.Add(pnlTop)
        ctlChart.ShowCloseButton = True
        ' Temp images go to the program's temp folder, not ctrlCharts' default Documents\Charts (the home folder under Mono).
        ctlChart.TempDirectory = gFiles.GetTempDirectory()
    End Sub

    ''' <summary>Charts the rows (a page's current rows) of the table, grouped by groupField ("" = the first filter field).</summary>
    Friend Sub LoadTableChart(ByVal tblObj As objTbl, ByVal rows As DataTable, Optional ByVal groupField As String = "")
        Try
            _tblObj = tblObj
            _rows = rows
            _isLoading = True
            Dim names() As String = tblObj._fldNames.Split("|"c)
            Dim types() As String = tblObj._fldTypes.Split("|"c)
            Dim formats() As String = tblObj._fldFormats.Split("|"c)
            For Each fld As String In tblObj._filterFields.Split("|"c)
                ' Filter fields missing from the rows' columns are skipped. With none left,
                ' setting SelectedIndex to 0 below throws, the catch logs it, and LoadChart exits
                ' because no group is selected.
                If fld.Length > 0 AndAlso rows.Columns.Contains(fld) Then
                    _groupFields.Add(fld)
                    cboGroup.Items.Add(FieldLabel(fld))
                End If
            Next
            ' Index 0 of the value list always means a count of records.
            _valueFields.Add("")
            cboValue.Items.Add("Count of Records")
            ' Only positions present in both names and types are checked; formats may be shorter,
            ' which the isSystem test allows for.
            For i As Integer = 0 To Math.Min(names.Length, types.Length) - 1
                Dim isSystem As Boolean = i < formats.Length AndAlso formats(i) = "sys"
                If (types(i) = "INT" OrElse types(i) = "NUMERIC") AndAlso Not isSystem AndAlso rows.Columns.Contains(names(i)) Then
                    _valueFields.Add(names(i))
                    cboValue.Items.Add("Sum of " & FieldLabel(names(i)))
                End If
            Next
            ' IndexOf gives -1 for "" or an unknown field, which Math.Max turns into 0, the first
            ' filter field; a field at position 2 gives 2.
            cboGroup.SelectedIndex = Math.Max(_groupFields.IndexOf(groupField), 0)
            cboValue.SelectedIndex = 0
            Me.Text = tblObj._formTitle & " Chart"
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            ' Cleared in Finally so later combo changes still redraw after an error.
            _isLoading = False
        End Try
        LoadChart()
    End Sub

    ''' <summary>The field's label on the page, or its name without underscores.</summary>
    Private Function FieldLabel(ByVal fieldName As String) As String
        ' Labels are found by the field's position in _fldNames; a blank or missing label gives
        ' the name with spaces, e.g. Item_Type becomes Item Type.
        Dim idx As Integer = Array.IndexOf(_tblObj._fldNames.Split("|"c), fieldName)
        Dim labels() As String = _tblObj._fldLabels.Split("|"c)
        If idx >= 0 AndAlso idx < labels.Length AndAlso labels(idx).Trim.Length > 0 Then Return labels(idx).Trim
        Return fieldName.Replace("_", " ")
    End Function

    Private Sub LoadChart()
        Try
            If _isLoading OrElse _rows Is Nothing OrElse cboGroup.SelectedIndex < 0 OrElse cboValue.SelectedIndex < 0 Then Exit Sub
            Dim groupField As String = _groupFields(cboGroup.SelectedIndex)
            Dim valueField As String = _valueFields(cboValue.SelectedIndex)
            Dim isCount As Boolean = valueField.Length = 0
            Dim chartType As String = gPrefs.UserPrefRead(PREF_SECTION, "ChartType")
            ' With no saved preference the chart starts as a bar chart.
            If chartType.Length = 0 Then chartType = "Bar Chart"
            ' A count reads like "<form title> by Country"; a sum reads like "Sum of Amount by
            ' Country".
            Dim title As String = If(isCount, _tblObj._formTitle, cboValue.Text) & " by " & cboGroup.Text
            ' For a count the group field is also passed as the value column with 0 decimals; a
            ' sum passes the numeric field with 2 decimals.
            ctlChart.LoadChart(_rows, groupField, If(isCount, groupField, valueField), BARCHART_COLORS_DEFAULT, True, If(isCount, 0, 2), title,
                               If(isCount, "COUNT", "SUM"), False, True, False, True, "", chartType, _tblObj._userFilter, True)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both combos, so changing either the grouping or the value redraws the
    ''' chart.
    ''' </summary>
    Private Sub cboGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboGroup.SelectedIndexChanged, cboValue.SelectedIndexChanged
        LoadChart()
    End Sub

    Private Sub ctlChart__RequestPrintData(ByRef chartTable As DataTable, ByVal printTitle As String, ByVal reportName As String) Handles ctlChart._RequestPrintData
        Try
            gBase.NewSysReports().RunChartReport(chartTable, reportName, printTitle, True)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub ctlChart__RequestSaveChartBitmap(ByVal filePath As String) Handles ctlChart._RequestSaveChartBitmap
        Try
            ' The default name is the window title made safe as a file name; an empty result means
            ' the user cancelled.
            Dim target As String = gDialogs.ShowSaveDialog("Save Chart As Image", ".bmp", "", gText.CleanupFileName(Me.Text) & ".bmp")
            If target.Length > 0 Then IO.File.Copy(filePath, target, True)
            ' The temporary bitmap is deleted whether or not it was copied, and an existing target
            ' file is overwritten.
            IO.File.Delete(filePath)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub ctlChart__RequestUserChangedChartType(ByVal newChartType As String) Handles ctlChart._RequestUserChangedChartType
        ' The next LoadChart, in this or a later chart window, opens with this type.
        gPrefs.UserPrefSave(PREF_SECTION, "ChartType", newChartType)
    End Sub

    Private Sub ctlChart__RequestLogError(ByVal sourceAction As String, ByVal errorMessage As String) Handles ctlChart._RequestLogError
        gLogs.WriteErrorLog(sourceAction, errorMessage, False)
    End Sub

End Class
