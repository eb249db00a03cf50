''' <summary>
''' A user control that shows one pie or bar chart at a time, drawn from a copy of a DataTable, with
''' a toolbar for chart type, font size, filtering, copying, saving and printing. LoadChart stores
''' every setting in fields and then rebuilds the child chart through CreatePieChart or
''' CreateBarChart. ReloadChart, the chart-type switches, the font list and the filter actions all
''' call LoadChart again with those stored fields. The first table loaded is kept as the unfiltered
''' source, so each filter is applied to it and clearing the filter restores it. Copy, save and
''' print all take their image from the child's CreateBitmapFromPanel; printing puts the image in a
''' one-row table and hands it to the host through _RequestPrintData. Most failures, including those
''' the child controls report, are caught and passed on through _RequestLogError rather than thrown.
''' </summary>
Friend Class ctrlCharts
#Region "local variables/properties"
    ''' <summary>
    ''' The chart currently shown lives in one of these two fields. ClearInterface and the Create
    ''' methods close, remove and clear the old one before another is made, and WithEvents lets its
    ''' error and temp-file requests be forwarded.
    ''' </summary>
    Private WithEvents _ctrlBar As ctrlChartBar = Nothing
    Private WithEvents _ctrlPie As ctrlChartPie = Nothing
    ''' <summary>
    ''' Set True once LoadChart has run with a table; after that the table's Filter extended
    ''' property is left alone and font changes trigger a reload.
    ''' </summary>
    Private _isLoaded As Boolean = False
    ''' <summary>
    ''' Working table the chart is drawn from; each filter replaces it, and clearing the filter
    ''' restores it from _origTbl.
    ''' </summary>
    Private _thisTbl As DataTable = Nothing
    ''' <summary>
    ''' Unfiltered copy, taken only on the first LoadChart call; refiltering always starts from it,
    ''' so a new filter replaces the old one instead of narrowing it.
    ''' </summary>
    Private _origTbl As DataTable = Nothing
    Private _displayTextField As String = ""
    Private _valueField As String = ""
    Private _chartTitle As String = ""
    Private _numDecimals As Integer = 0
    Private _sortByDisplayField As Boolean = True
    Private _calculationType As String = ""
    Private _loadedDefaultStyle As Boolean = False
    Private _includePercentsAndTotal As Boolean = True
    Private _showCountWithSumOrAvg As Boolean = True
    Private _barChartColor As String = BARCHART_COLORS_DEFAULT
    Private _excludeEmptyValues As Boolean = False
    Private _includeCountsOnLegend As Boolean = True
    Private _countsExcludeZeros As Boolean = True
    Private _calculateByFullTotal As Boolean = True
    Private _sortByValueTotal As String = ""
    Private _tempDirectory As String = ""
    ''' <summary>
    ''' Only the pie chart receives this flag, in CreatePieChart.
    ''' </summary>
    Friend WriteOnly Property IsRunningInvisible() As Boolean
        Set(ByVal value As Boolean)
            _isRunningInvisible = value
        End Set
    End Property
    ''' <summary>
    ''' Display names that double as chart-type keys: ChartType, LoadChart and ChangeIcon compare
    ''' against them, and any value other than the pie name is drawn as a bar chart.
    ''' </summary>
    Private _chartType_Line As String = "Line Chart"
    Private _chartType_Bar As String = "Bar Chart"
    Private _chartType_Pie As String = "Pie Chart"
    Private _chartType As String = ""
    Private _emptyValue As String = "<Empty Value>"
    ''' <summary>
    ''' Display filter text of the last load, replayed by ReloadChart so type and font changes keep
    ''' the filter caption.
    ''' </summary>
    Private _loadedFilter As String = ""
    ''' <summary>
    ''' Names for the print table and its columns; when left empty, CreateEmptyTable fills in
    ''' ChartTable, ChartTitle, ChartSubTitle and ChartImage and keeps them.
    ''' </summary>
    Private _chartTableName As String = ""
    Private _chartTitleField As String = ""
    Private _chartSubTitleField As String = ""
    Private _chartImageField As String = ""
    ''' <summary>
    ''' Printable area in inches for a portrait page; PrintChart swaps width and height for
    ''' landscape reports and uses the legal height for legal reports.
    ''' </summary>
    Private _chartPrintMaxWidth As Single = 7.5
    Private _chartPrintMaxHeight As Single = 10.0
    Private _chartPrintMaxHeightLegal As Single = 12.0
    ''' <summary>
    ''' Y position where the chart control starts, set by ShowFilterText to just below either the
    ''' title label or the filter box.
    ''' </summary>
    Private _controlTop As Integer = 0
    Private _isRunningInvisible As Boolean = False

    Friend Property ChartType() As String
        Get
            Return _chartType
        End Get
        Set(ByVal value As String)
            ' Setting the current type again does nothing; otherwise the pie name loads a pie
            ' chart and every other value, including the line name, loads a bar chart.
            If value = _chartType Then Exit Property
            Select Case value
                Case Is = _chartType_Pie : LoadPieChartType(True)
                Case Else : LoadBarChartType(True)
            End Select
        End Set
    End Property
    Friend WriteOnly Property ChartTableName() As String
        Set(ByVal value As String)
            _chartTableName = value
        End Set
    End Property
    Friend WriteOnly Property CalculationType() As String
        Set(ByVal value As String)
            _calculationType = value
        End Set
    End Property
    Friend WriteOnly Property ChartTitleField() As String
        Set(ByVal value As String)
            _chartTitleField = value
        End Set
    End Property
    Friend Property ChartSubTitleField() As String
        Get
            Return _chartSubTitleField
        End Get
        Set(ByVal value As String)
            _chartSubTitleField = value
        End Set
    End Property
    Friend WriteOnly Property ChartImageField() As String
        Set(ByVal value As String)
            _chartImageField = value
        End Set
    End Property
    Friend WriteOnly Property ChartPrintMaxWidth() As Single
        Set(ByVal value As Single)
            _chartPrintMaxWidth = value
        End Set
    End Property
    Friend WriteOnly Property ChartPrintMaxHeight() As Single
        Set(ByVal value As Single)
            _chartPrintMaxHeight = value
        End Set
    End Property
    Friend Property TempDirectory() As String
        Get
            ' The default folder is Documents\Charts\, created on first use. A folder set from
            ' outside is not created here; it only gets a trailing separator.
            If _tempDirectory.Length = 0 Then
                _tempDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                _tempDirectory = CheckSeparator(_tempDirectory)
                _tempDirectory = _tempDirectory & "Charts\"
                If Not IO.Directory.Exists(_tempDirectory) Then IO.Directory.CreateDirectory(_tempDirectory)
            End If
            _tempDirectory = CheckSeparator(_tempDirectory)
            Return _tempDirectory
        End Get
        Set(ByVal value As String)
            _tempDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Shows or hides the close button with its separator. The first LoadChart reads btnOK.Visible
    ''' to choose the default font size, and ChangeIcon sets the form icon only while it is visible.
    ''' </summary>
    Friend WriteOnly Property ShowCloseButton() As Boolean
        Set(ByVal value As Boolean)
            Me.btnOK.Visible = value
            Me.sepClose.Visible = value
        End Set
    End Property
    Friend WriteOnly Property ShowFontDropDownList() As Boolean
        Set(ByVal value As Boolean)
            Me.cboFontSize.Visible = value
            Me.sepFont.Visible = value
        End Set
    End Property
#End Region

#Region "events"
    Friend Event _RequestLogError(ByVal sourceAction As String, ByVal errorMessage As String)
    ''' <summary>
    ''' The handler gets a one-row table holding the title, the filter subtitle and the image bytes,
    ''' plus the chart title and the chosen report name; the table is passed ByRef.
    ''' </summary>
    Friend Event _RequestPrintData(ByRef chartTable As DataTable, ByVal printTitle As String, ByVal reportName As String)
    ''' <summary>
    ''' Raised with the path of a bitmap already written into TempDirectory; the handler decides
    ''' where it ends up.
    ''' </summary>
    Friend Event _RequestSaveChartBitmap(ByVal filePath As String)
    ''' <summary>
    ''' Raised on every switch made through LoadBarChartType or LoadPieChartType, whether from a
    ''' toolbar button or the ChartType property.
    ''' </summary>
    Friend Event _RequestUserChangedChartType(ByVal newChartType As String)

#End Region

#Region "main code"
    ''' <summary>
    ''' Stores every argument in fields, prepares the title, filter caption, print menu and font
    ''' list, then rebuilds the chart control. The stored fields let ReloadChart and RefilterChart
    ''' call this again with only the table or the filter changed. thisTable is copied, so later
    ''' edits to the caller's table do not reach the chart.
    ''' </summary>
    Friend Sub LoadChart(ByRef thisTable As DataTable,
                            ByVal displayTextField As String,
                            ByVal valueField As String,
                            ByVal barChartColor As String,
                            ByVal sortByGroupFld As Boolean,
                            ByVal numDecimals As Integer,
                            ByVal chartTitle As String,
                            ByVal calculationType As String,
                            ByVal excludeEmptyValues As Boolean,
                            ByVal includeCountsOnLegend As Boolean,
                            ByVal countsExcludeZeros As Boolean,
                            ByVal calculateByFullTotal As Boolean,
                            ByVal sortByValueTotal As String,
                            ByVal chartType As String,
                            ByVal displayFilterText As String,
                   Optional ByVal includePercentsAndTotal As Boolean = True)
        Dim I As Integer = 0

        Try
            _thisTbl = thisTable.Copy
            _displayTextField = displayTextField
            _valueField = valueField
            _numDecimals = numDecimals
            _chartTitle = chartTitle
            _sortByDisplayField = sortByGroupFld
            _excludeEmptyValues = excludeEmptyValues
            _calculationType = calculationType
            _chartType = chartType
            _includePercentsAndTotal = includePercentsAndTotal
            _barChartColor = barChartColor
            _includeCountsOnLegend = includeCountsOnLegend
            _countsExcludeZeros = countsExcludeZeros
            _calculateByFullTotal = calculateByFullTotal
            _sortByValueTotal = sortByValueTotal

            ' The @USERNAME token is removed from the title, not replaced with a value.
            _chartTitle = _chartTitle.Replace("@USERNAME", "")

            ' AVERAGE is shortened to AVG before it reaches the child chart controls.
            If _calculationType = "AVERAGE" Then _calculationType = "AVG"

            ' The line chart button and its separator are shown only when the requested type is
            ' exactly the line name.
            Dim showLineChart As Boolean = _chartType = "Line Chart"
            Me.btnLineChart.Visible = showLineChart
            Me.sepLine.Visible = showLineChart

            ' Only the first load captures the source; reloads and refilters pass filtered tables
            ' in here and must not overwrite it.
            If _origTbl Is Nothing Then
                _origTbl = thisTable.Copy
            End If

            ' The display filter is recorded as the Filter extended property only while no chart
            ' has loaded yet; later filters update _loadedFilter and the caption but not this
            ' property.
            If Not _isLoaded Then
                With _thisTbl
                    If .ExtendedProperties.ContainsKey("Filter") Then
                        .ExtendedProperties("Filter") = displayFilterText
                    Else
                        .ExtendedProperties.Add("Filter", displayFilterText)
                    End If
                End With
            End If
            _loadedFilter = displayFilterText
            ' Must run before the chart is created, because it sets _controlTop, which the chart's
            ' Top and Height are computed from.
            ShowFilterText(displayFilterText)

            ' The title defaults to the requested chart type; if that is empty too, the title
            ' stays empty, because the pie default is applied only further down.
            If _chartTitle.Length = 0 Then _chartTitle = _chartType

            Me.lblTitle.Text = _chartTitle
            ' The print menu is rebuilt on each load.
            LoadPrintMenu()

            With Me.cboFontSize
                ' The font list is filled once. Its first choice is Small (8 pt) when the close
                ' button is hidden and Medium (9 pt) otherwise, and the toolbar and the list take
                ' the same font.
                If .Items.Count = 0 Then
                    .Sorted = False
                    .Items.Add("Small Font")
                    .Items.Add("Medium Font")
                    .Items.Add("Large Font")
                    If Not btnOK.Visible Then
                        Me.Font = New System.Drawing.Font(Font.Name, 8, System.Drawing.FontStyle.Regular)
                        .Text = "Small Font"
                    Else
                        .Text = "Medium Font"
                        Me.Font = New System.Drawing.Font(Font.Name, 9, System.Drawing.FontStyle.Regular)
                    End If
                    Me.ToolStrip1.Font = Font
                    .Font = Font
                End If
            End With

            Me.BackColor = System.Drawing.Color.Transparent

            ' The type is taken from the argument again after the title default has been set, and
            ' an empty type falls back to pie here.
            _chartType = chartType
            If _chartType.Length = 0 Then _chartType = _chartType_Pie

            ' The existing child is removed before the new one is built, so at most one chart
            ' control sits on this control.
            ClearInterface()
            If thisTable IsNot Nothing Then
                Select Case _chartType
                    Case Is = _chartType_Pie : CreatePieChart()
                    Case Else : CreateBarChart()
                End Select
                _isLoaded = True
            End If

        Catch ex As Exception
            RaiseEvent _RequestLogError("Load Chart", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Turns the filter expression into a readable caption and sets _controlTop. With no filter the
    ''' chart starts 2 px below the title label; with a filter it starts 2 px below the filter box.
    ''' </summary>
    Private Sub ShowFilterText(ByVal displayText As String)
        Try
            If displayText.Length = 0 Then
                Me.txtFilter.Visible = False
                Me.txtFilter.Text = ""
                Me.txtFilter.Height = 20
                _controlTop = Me.lblTitle.Top + Me.lblTitle.Height + 2
            Else
                'Remove the Is_Deleted criteria (tables with the is deleted field)
                Dim newText As String = displayText.Replace("IsDeleted = 'No' AND ", "")
                Dim addedText As String = ""
                ' The IsDeleted = 'No' clause is removed whether it comes first, last or alone;
                ' for example "Region = 'East' AND IsDeleted = 'No'" becomes "Region = 'East'".
                newText = newText.Replace(" AND IsDeleted = 'No'", "").Trim
                newText = newText.Replace("IsDeleted = 'No'", "").Trim

                'Remove the underscores from the field names.
                newText = newText.Replace("_", " ")

                ' When the caption is wider than the box, the box grows to 40 px to hold two
                ' lines, which also pushes the chart down by the same amount.
                Dim textLength As Integer = MeasureTextLength(newText, txtFilter.Font)
                If textLength > (Me.txtFilter.Width) Then
                    Me.txtFilter.Height = 40
                End If
                Me.txtFilter.Text = newText
                Me.txtFilter.Visible = True
                _controlTop = Me.txtFilter.Top + Me.txtFilter.Height + 2
            End If

        Catch ex As Exception
            RaiseEvent _RequestLogError("Show Filter Text", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Each child is told to close itself before it is removed from Controls and its field cleared.
    ''' This runs before a new chart is built, on type switches and from the OK button.
    ''' </summary>
    Friend Sub ClearInterface()
        Try
            If _ctrlBar IsNot Nothing Then
                _ctrlBar.CloseControl()
                Me.Controls.Remove(_ctrlBar)
                _ctrlBar = Nothing
            End If
            If _ctrlPie IsNot Nothing Then
                _ctrlPie.CloseControl()
                Me.Controls.Remove(_ctrlPie)
                _ctrlPie = Nothing
            End If
        Catch ex As Exception
            RaiseEvent _RequestLogError("Clear Chart", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    Private Sub btnBarChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBarChart.Click
        LoadBarChartType()
    End Sub
    ''' <summary>
    ''' Order matters: the old chart is removed, the new type is stored before the event and the
    ''' icon use it, and ReloadChart then goes through LoadChart, which builds a bar chart because
    ''' the type is not the pie name.
    ''' </summary>
    Friend Sub LoadBarChartType(Optional ByVal alwaysRefresh As Boolean = True)
        Try
            ClearInterface()
            _chartType = _chartType_Bar
            RaiseEvent _RequestUserChangedChartType(_chartType)
            ChangeIcon()
            ReloadChart()
        Catch ex As Exception
            RaiseEvent _RequestLogError("LoadBarChartType", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    Private Sub _ctrlBar__RequestLogError(ByVal sourceAction As String, ByVal errorMessage As String) Handles _ctrlBar._RequestLogError
        RaiseEvent _RequestLogError(sourceAction, errorMessage)
    End Sub
    ''' <summary>
    ''' Builds a fresh bar control that fills the area below _controlTop and passes it every stored
    ''' setting. The size word comes from the font list text, so "Large Font" gives "LARGE", and an
    ''' empty list gives an empty size.
    ''' </summary>
    Private Sub CreateBarChart()
        Dim selectedChartSize As String = Me.cboFontSize.Text.ToUpper
        Try
            selectedChartSize = selectedChartSize.Replace("FONT", "").Trim

            If _ctrlBar IsNot Nothing Then
                _ctrlBar.CloseControl()
                Me.Controls.Remove(_ctrlBar)
                _ctrlBar = Nothing
            End If
            _ctrlBar = New ctrlChartBar
            Me.Controls.Add(_ctrlBar)
            With _ctrlBar
                ' Leaves a 6 px margin on the left and 12 px on the right and bottom; for example,
                ' a 600 x 500 control with _controlTop 42 gives a chart 582 wide and 446 tall.
                .Left = 6
                .Top = _controlTop
                .Width = Me.Width - 18
                .Height = Me.Height - (_controlTop + 12)
                ' -1 sets every AnchorStyles bit, so the chart is anchored on all four sides and
                ' stretches with this control.
                .Anchor = CType(-1, AnchorStyles)
                .Font = Me.Font
                .Visible = True
                .LoadChart(_thisTbl,
                           _displayTextField, _valueField, _sortByDisplayField, _numDecimals, _chartTitle, _calculationType,
                           _excludeEmptyValues, _includeCountsOnLegend, _countsExcludeZeros, _calculateByFullTotal, _sortByValueTotal,
                           selectedChartSize, _includePercentsAndTotal, _barChartColor)
            End With
        Catch ex As Exception
            RaiseEvent _RequestLogError("CreateBarChart", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    Private Sub btnPieChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPieChart.Click
        LoadPieChartType()
    End Sub
    Friend Sub LoadPieChartType(Optional ByVal alwaysRefresh As Boolean = True)
        Try
            ClearInterface()
            _chartType = _chartType_Pie
            RaiseEvent _RequestUserChangedChartType(_chartType)
            ChangeIcon()
            ReloadChart()
        Catch ex As Exception
            RaiseEvent _RequestLogError("LoadPieChartType", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    Private Sub _ctrlPie__RequestLogError(ByVal sourceAction As String, ByVal errorMessage As String) Handles _ctrlPie._RequestLogError
        RaiseEvent _RequestLogError(sourceAction, errorMessage)
    End Sub
    ''' <summary>
    ''' The pie chart asks for a temp file name through a ByRef argument and gets a new name in
    ''' TempDirectory with the requested extension.
    ''' </summary>
    Private Sub _ctrlPie__RequestCreateTempFile(ByRef tempFileName As String, ByVal fileExt As String) Handles _ctrlPie._RequestCreateTempFile
        tempFileName = CreateTempDirTempFile(fileExt)
    End Sub
    ''' <summary>
    ''' Same layout and settings as CreateBarChart, without the bar colour; the invisible-run flag
    ''' is set before LoadChart so the child has it while loading.
    ''' </summary>
    Private Sub CreatePieChart()
        Dim selectedChartSize As String = Me.cboFontSize.Text.ToUpper
        Try
            selectedChartSize = selectedChartSize.Replace("FONT", "").Trim
            If _ctrlPie IsNot Nothing Then
                _ctrlPie.CloseControl()
                Me.Controls.Remove(_ctrlPie)
                _ctrlPie = Nothing
            End If
            _ctrlPie = New ctrlChartPie
            Me.Controls.Add(_ctrlPie)
            With _ctrlPie
                .Left = 6
                .Top = _controlTop
                .Width = Me.Width - 18
                .Height = Me.Height - (_controlTop + 12)
                .Anchor = CType(-1, AnchorStyles)
                .Font = Me.Font
                .Visible = True
                .IsRunningInvisible = _isRunningInvisible
                .LoadChart(_thisTbl,
                           _displayTextField, _valueField, _sortByDisplayField, _numDecimals, _chartTitle, _calculationType,
                           _excludeEmptyValues, _includeCountsOnLegend, _countsExcludeZeros, _calculateByFullTotal, _sortByValueTotal,
                           selectedChartSize, _includePercentsAndTotal)
            End With
        Catch ex As Exception
            RaiseEvent _RequestLogError("CreatePieChart", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Releases the chart control before closing the form that contains this control.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ClearInterface()
        Me.ParentForm.Close()
    End Sub
    ''' <summary>
    ''' Small maps to 8 pt, Large to 10 pt and anything else to 9 pt. The new font goes to the
    ''' current child, and once a chart has loaded, ReloadChart rebuilds it so the child also gets
    ''' the new size word.
    ''' </summary>
    Private Sub cboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFontSize.SelectedIndexChanged
        Dim selectedFontSize As Integer = 9
        Try
            Select Case Me.cboFontSize.Text
                Case Is = "Small Font" : selectedFontSize = 8
                Case Is = "Large Font" : selectedFontSize = 10
                Case Else
            End Select
            Me.Font = New System.Drawing.Font(Font.Name, selectedFontSize, System.Drawing.FontStyle.Regular)
            If _chartType = _chartType_Pie And _ctrlPie IsNot Nothing Then
                _ctrlPie.Font = Me.Font
            ElseIf _chartType <> _chartType_Pie And _ctrlBar IsNot Nothing Then
                _ctrlBar.Font = Me.Font
            End If
            If _isLoaded Then
                ReloadChart()
            End If
        Catch ex As Exception
            RaiseEvent _RequestLogError("FontChanged", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Replays LoadChart with the stored settings and the last filter caption; the working table is
    ''' passed in, so LoadChart stores a copy of it.
    ''' </summary>
    Private Sub ReloadChart()
        LoadChart(_thisTbl, _displayTextField, _valueField, _barChartColor, _sortByDisplayField, _numDecimals, _chartTitle, _calculationType,
                     _excludeEmptyValues, _includeCountsOnLegend, _countsExcludeZeros, _calculateByFullTotal, _sortByValueTotal,
                     _chartType, _loadedFilter, _includePercentsAndTotal)
    End Sub

#End Region

#Region "chart options"
    ''' <summary>
    ''' Empties the print drop-down and hides its separator; LoadPrintMenu shows the separator again
    ''' only when reports exist.
    ''' </summary>
    Friend Sub ClearPrintMenu()
        Try
            Me.miPrintChart.DropDownItems.Clear()
            sepPrint.Visible = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' ActiveReports fills reportNames and returns whether any report exists. Each name becomes a
    ''' menu item that uses the bar chart button's image and PrintMenuClick as its click handler.
    ''' The list is cleared in Finally, after the items have taken their own text.
    ''' </summary>
    Private Sub LoadPrintMenu()
        Dim reportNames As New ArrayList
        Try
            With Me.miPrintChart
                ClearPrintMenu()
                Dim defaultReports As ArrayList = Nothing
                If ActiveReports(defaultReports, reportNames, "", True) Then
                    Me.miPrintChart.Visible = True
                    Me.sepPrint.Visible = True
                    For Each reportName As String In reportNames
                        Dim mnuItem As New ToolStripMenuItem(reportName, Me.btnBarChart.Image, AddressOf PrintMenuClick)
                        .DropDownItems.Add(mnuItem)
                    Next
                Else
                    Me.miPrintChart.Visible = False
                End If
            End With
        Catch ex As Exception
            RaiseEvent _RequestLogError("LoadPrintMenu", ex.Message & vbNewLine & ex.ToString)
        Finally
            reportNames.Clear()
        End Try
    End Sub
    Private Sub PrintMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender is the clicked menu item, whose ToString gives its text, which is the report
        ' name.
        Dim printTitle As String = sender.ToString
        PrintChart(printTitle)
    End Sub
    ''' <summary>
    ''' Captures the current chart as a bitmap, shrinks it to fit the page, stores it as bytes in a
    ''' one-row table and hands that table to the host through _RequestPrintData. Nothing is raised
    ''' when there is no chart or the bitmap file could not be written.
    ''' </summary>
    Private Sub PrintChart(ByVal printTitle As String)
        Dim newTbl As DataTable = Nothing
        Dim printMaxWidth As Single = _chartPrintMaxWidth
        Dim printMaxHeight As Single = _chartPrintMaxHeight

        Try

            Dim IsLandscape As Boolean = True
            ' IsLandscape is always True here, so each test is simply whether the report name
            ' contains the word. Landscape swaps the limits to 10 wide by 7.5 high with the
            ' defaults, and legal keeps 7.5 wide but allows 12 high.
            If IsLandscape = printTitle.ToLower.Contains("landscape") Then
                printMaxWidth = _chartPrintMaxHeight
                printMaxHeight = _chartPrintMaxWidth
            ElseIf IsLandscape = printTitle.ToLower.Contains("legal") Then
                printMaxWidth = _chartPrintMaxWidth
                printMaxHeight = _chartPrintMaxHeightLegal
            Else
                'an 8.5 x 11 Portrait report (the default) those same x/y dimensions
            End If

            newTbl = CreateEmptyTable()
            If newTbl IsNot Nothing Then
                Dim chartBitmap As System.Drawing.Bitmap = Nothing
                Dim panelWidth As Integer = 0
                Dim panelHeight As Integer = 0
                If _chartType = _chartType_Pie And _ctrlPie IsNot Nothing Then
                    chartBitmap = _ctrlPie.CreateBitmapFromPanel(0)
                    panelWidth = _ctrlPie.Panel1.Width
                    panelHeight = _ctrlPie.Panel1.Height
                ElseIf _chartType <> _chartType_Pie And _ctrlBar IsNot Nothing Then
                    chartBitmap = _ctrlBar.CreateBitmapFromPanel(0)
                    panelWidth = _ctrlBar.Panel1.Width
                    panelHeight = _ctrlBar.Panel1.Height
                End If

                If chartBitmap IsNot Nothing Then
                    'Convert the printable maximum height and width maximum (in inches) into pixels for the chart image to save in the report
                    Dim chartWidthInInches As Single = (panelWidth / chartBitmap.HorizontalResolution)
                    Dim chartHeightInInches As Single = (panelHeight / chartBitmap.VerticalResolution)
                    ' For example, a panel 960 px wide at 96 dpi measures 10 in, which is over the
                    ' 7.5 in portrait width, so the image is fitted into 720 x 960 px with its
                    ' proportions kept.
                    If chartWidthInInches > printMaxWidth Or chartHeightInInches > printMaxHeight Then
                        Dim newWidth As Integer = CInt(printMaxWidth * chartBitmap.HorizontalResolution)
                        Dim newHeight As Integer = CInt(printMaxHeight * chartBitmap.VerticalResolution)
                        Dim newImg As Drawing.Image = ResizeImage(chartBitmap, newWidth, newHeight, True)
                        ' ResizeImage returns the original image on failure, so the source is
                        ' disposed only when a different image came back.
                        If newImg IsNot chartBitmap Then chartBitmap.Dispose()
                        chartBitmap = CType(newImg, System.Drawing.Bitmap)
                    End If

                    'The physical .bmp file is created in the temp directory before saving it as a byte array
                    Dim fileName As String = CreateTempDirTempFile(".bmp")
                    chartBitmap.Save(fileName)
                    chartBitmap.Dispose()
                    If IO.File.Exists(fileName) Then
                        Dim bytes() As Byte = IO.File.ReadAllBytes(fileName)
                        ' The temp file is deleted once its bytes are read; the row keeps only the
                        ' byte array.
                        IO.File.Delete(fileName)

                        Dim dr As DataRow = newTbl.NewRow
                        ' The subtitle defaults to empty and takes the filter caption when one is
                        ' shown.
                        dr(_chartSubTitleField) = ""
                        If Me.txtFilter.Text.Length > 0 Then
                            dr(_chartSubTitleField) = Me.txtFilter.Text
                        End If
                        dr(_chartTitleField) = _chartTitle
                        dr(_chartImageField) = bytes
                        newTbl.Rows.Add(dr)

                        'dispose of the resources before throwing the event
                        bytes = Nothing

                        RaiseEvent _RequestPrintData(newTbl, _chartTitle, printTitle)
                    End If
                End If
            End If

        Catch ex As Exception
            RaiseEvent _RequestLogError("Print Chart", ex.Message & vbNewLine & ex.ToString)
        Finally
            newTbl = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Builds the print table schema: title and subtitle strings that default to empty, and an
    ''' image byte array that defaults to DBNull. Empty names are replaced with defaults, and those
    ''' defaults stay in the fields for later calls. Returns Nothing if the table cannot be built,
    ''' which PrintChart treats as nothing to print.
    ''' </summary>
    Private Function CreateEmptyTable() As DataTable
        Dim newTbl As DataTable = Nothing
        If _chartTableName.Length = 0 Then _chartTableName = "ChartTable"
        If _chartTitleField.Length = 0 Then _chartTitleField = "ChartTitle"
        If _chartSubTitleField.Length = 0 Then _chartSubTitleField = "ChartSubTitle"
        If _chartImageField.Length = 0 Then _chartImageField = "ChartImage"
        Try
            newTbl = New DataTable
            newTbl.TableName = _chartTableName

            Dim col As New DataColumn(_chartTitleField, System.Type.GetType("System.String"))
            col.DefaultValue = ""
            newTbl.Columns.Add(col)

            col = New DataColumn(_chartSubTitleField, System.Type.GetType("System.String"))
            col.DefaultValue = ""
            newTbl.Columns.Add(col)

            col = New DataColumn(_chartImageField, System.Type.GetType("System.Byte[]"))
            col.DefaultValue = System.DBNull.Value
            newTbl.Columns.Add(col)

        Catch ex As Exception
            newTbl = Nothing
        End Try

        Return newTbl
    End Function
    ''' <summary>
    ''' Passes a band height to the current chart's CreateBitmapFromPanel, then paints a white strip
    ''' of that height plus 2 px at the top and draws the centred title and, if present, the filter
    ''' caption. The caller disposes the returned bitmap; Nothing comes back when no chart exists.
    ''' </summary>
    Private Function CreateChartBitmapWithTitle() As System.Drawing.Bitmap
        Dim bitMap As Drawing.Bitmap = Nothing
        Dim titleX As Integer = 0
        Dim titleY As Integer = 0
        Dim titleText As String = Me.lblTitle.Text
        Dim filterText As String = Me.txtFilter.Text
        Dim newFont As New Font(Me.lblTitle.Font.Name, Me.lblTitle.Font.Size, Me.lblTitle.Font.Style)
        Dim textWidth As Integer = MeasureTextLength(titleText, newFont)
        Dim textBrush As New System.Drawing.SolidBrush(Me.lblTitle.ForeColor)
        Dim descenderOffset As Integer = 0
        Dim filterTextPad As Integer = 0

        Try
            ' The band is twice the title label height, plus the filter box height when there is a
            ' caption; for example, a 20 px title and a 40 px filter box give 80 px. Without a
            ' title, the filter box is moved up to the title's position.
            If titleText.Length > 0 Then
                descenderOffset = Me.lblTitle.Height * 2
            Else
                Me.txtFilter.Top = Me.lblTitle.Top
            End If
            If filterText.Length > 0 Then
                descenderOffset = descenderOffset + Me.txtFilter.Height
            End If
            If _chartType = _chartType_Pie And _ctrlPie IsNot Nothing Then
                bitMap = _ctrlPie.CreateBitmapFromPanel(descenderOffset)
            ElseIf _chartType <> _chartType_Pie And _ctrlBar IsNot Nothing Then
                bitMap = _ctrlBar.CreateBitmapFromPanel(descenderOffset)
            End If
            If bitMap IsNot Nothing Then
                ' The title and caption are drawn only when there is a title; with an empty title
                ' the bitmap is returned unpainted.
                If Me.lblTitle.Text.Length > 0 Then
                    Dim myGraphic As System.Drawing.Graphics = Drawing.Graphics.FromImage(bitMap)
                    Dim whiteBrush As New System.Drawing.SolidBrush(Color.White)
                    myGraphic.FillRectangle(whiteBrush, 0, 0, bitMap.Width, descenderOffset + 2)
                    whiteBrush.Dispose()
                    ' Centred horizontally: an 800 px bitmap and 300 px of text give x = 250.
                    titleX = CInt((bitMap.Width - textWidth) / 2)
                    titleY = 4 'just below the cboFontSize combobox
                    myGraphic.DrawString(titleText, newFont, textBrush, titleX, titleY)

                    If filterText.Length > 0 Then
                        newFont.Dispose()
                        newFont = New Font(Me.txtFilter.Font.Name, Me.txtFilter.Font.Size, Me.txtFilter.Font.Style)
                        textWidth = MeasureTextLength(filterText, newFont)
                        Dim newText As String = ""
                        ' A caption wider than the filter box is split into two lines at half its
                        ' length, and both lines are centred using half the measured width.
                        If textWidth > Me.txtFilter.Width Then
                            ' For example, "Region = East OR West" has 21 characters and
                            ' CInt(10.5) rounds to 10, giving "Region = E" and "ast OR West".
                            ' Neither side has a space at the cut, so the loop moves a, s and t
                            ' across, leaving "Region = East" and " OR West".
                            Dim splitPos As Integer = CInt(filterText.Length / 2)
                            textWidth = CInt(textWidth / 2)
                            newText = filterText.Substring(splitPos)
                            filterText = filterText.Substring(0, splitPos)
                            If newText.StartsWith(" ") Then
                                newText = newText.Trim
                            ElseIf filterText.EndsWith(" ") Then
                                filterText = filterText.Trim
                            Else
                                'There's a word being split!
                                'Get that first word from the newText and add it to the filterText
                                For filterTextPad = 0 To newText.Length - 1
                                    Dim nextChar As String = newText.Substring(0, 1)
                                    If nextChar = " " Then
                                        Exit For
                                    Else
                                        filterText = filterText & nextChar
                                        newText = newText.Substring(1)
                                    End If
                                Next
                            End If
                        End If
                        textBrush.Dispose()
                        textBrush = New System.Drawing.SolidBrush(Me.txtFilter.ForeColor)
                        titleX = CInt((bitMap.Width - textWidth) / 2)
                        ' The caption starts 2 px below the title label height, and its second
                        ' line goes 16 px lower.
                        titleY = titleY + Me.lblTitle.Height + 2
                        myGraphic.DrawString(filterText, newFont, textBrush, titleX, titleY)
                        If newText.Length > 0 Then
                            titleX = CInt((bitMap.Width - textWidth) / 2)
                            titleY = titleY + 16
                            myGraphic.DrawString(newText, newFont, textBrush, titleX, titleY)
                        End If
                    End If
                    myGraphic.Dispose()
                End If
            End If
        Catch ex As Exception
            RaiseEvent _RequestLogError("CreateChartBitmapWithTitle", ex.Message & vbNewLine & ex.ToString)
        Finally
            ' The current font and brush are disposed here whatever path was taken; inside the
            ' branch, only the replaced ones were disposed before being swapped.
            newFont.Dispose()
            textBrush.Dispose()
        End Try
        Return bitMap
    End Function
    Private Sub miCopyChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCopyChart.Click
        Dim bitMap As Drawing.Bitmap = CreateChartBitmapWithTitle()
        Try
            If bitMap IsNot Nothing Then
                Clipboard.SetImage(bitMap)
                ' Beep gives an audible confirmation once the image is on the clipboard.
                Beep()
                ' The clipboard keeps this bitmap (Mono serves it when another program pastes), so it stays undisposed.
            End If
        Catch ex As Exception
            RaiseEvent _RequestLogError("Copy Image To Clipboard", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the titled bitmap to a new file in TempDirectory and passes the path to the host. If
    ''' no bitmap was made or the file is missing afterwards, an error is logged instead.
    ''' </summary>
    Private Sub miSaveChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSaveChart.Click
        Dim fileName As String = ""
        Dim origDir As String = TempDirectory
        Dim bitMap As Drawing.Bitmap = CreateChartBitmapWithTitle()
        Try
            If bitMap IsNot Nothing Then
                fileName = CreateTempDirTempFile(".bmp")
                bitMap.Save(fileName)
                If Not IO.File.Exists(fileName) Then fileName = ""
                bitMap.Dispose()
            End If
            If fileName.Length > 0 Then
                RaiseEvent _RequestSaveChartBitmap(fileName)
            Else
                RaiseEvent _RequestLogError("Save Image", "Unable to create bitmap from this chart; unknown error.")
            End If
        Catch ex As Exception
            RaiseEvent _RequestLogError("Save Image", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the titled chart straight to saveFilePath, deleting any file already there, and
    ''' returns True only if the file exists afterwards; no chart, or any exception, gives False.
    ''' </summary>
    Friend Function SaveChartAsBitmap(ByVal saveFilePath As String) As Boolean
        Dim result As Boolean = False
        Dim bitMap As Drawing.Bitmap = CreateChartBitmapWithTitle()
        Try
            If bitMap IsNot Nothing Then
                If IO.File.Exists(saveFilePath) Then IO.File.Delete(saveFilePath)
                bitMap.Save(saveFilePath)
                result = IO.File.Exists(saveFilePath)
                bitMap.Dispose()
            End If
        Catch ex As Exception
            RaiseEvent _RequestLogError("Save Image", ex.Message & vbNewLine & ex.ToString)
        End Try
        Return result
    End Function
    Private Sub lblTitle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click opens the title menu, centred under the label.
            mnuTitle.Show(lblTitle, CInt(lblTitle.Width / 2), lblTitle.Height)
        End If
    End Sub
    Private Sub miCopyTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCopyTitle.Click
        Try
            ' The menu is closed first, then the shown title text is copied.
            mnuTitle.Close()
            Clipboard.SetText(Me.lblTitle.Text)
        Catch ex As Exception
            RaiseEvent _RequestLogError("Copy Title To Clipboard", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the hosting form's icon to the button image of the current chart type, but only while
    ''' the close button is visible; the line image is used only when the type is exactly the line
    ''' name.
    ''' </summary>
    Private Sub ChangeIcon()
        Try
            If btnOK.Visible Then
                Dim bmpImage As Bitmap = Nothing
                If _chartType = _chartType_Pie Then
                    bmpImage = CType(btnPieChart.Image, Bitmap)
                ElseIf _chartType = _chartType_Line Then
                    bmpImage = CType(btnLineChart.Image, Bitmap)
                Else
                    bmpImage = CType(btnBarChart.Image, Bitmap)
                End If
                Dim hIcon As IntPtr = bmpImage.GetHicon()
                Me.ParentForm.Icon = System.Drawing.Icon.FromHandle(hIcon)
            End If
        Catch ex As Exception
            RaiseEvent _RequestLogError("ChangeIcon", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    Private Sub miFilterChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFilterChart.Click
        RefilterChart()
    End Sub
    ''' <summary>
    ''' Restores a copy of the unfiltered source, clears the caption, then reloads with the current
    ''' type and settings.
    ''' </summary>
    Private Sub miClearFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClearFilter.Click
        Try
            If _origTbl IsNot Nothing Then
                _thisTbl = _origTbl.Copy
                _loadedFilter = ""
                ReloadChart()
            End If
        Catch ex As Exception
            RaiseEvent _RequestLogError("Clear Filter", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user choose which display values to keep and rebuilds the chart from the matching
    ''' rows of _origTbl. The choices come from the distinct values in the unfiltered table, so
    ''' values hidden by an earlier filter can be chosen again.
    ''' </summary>
    Private Sub RefilterChart()
        Dim newFilter As String = ""
        Dim displayFilter As String = ""
        Dim displayTitle As String = _chartTitle
        Dim displayFilterText As String = ""

        Try
            If _thisTbl IsNot Nothing Then
                If _displayTextField.Length > 0 Then
                    Dim fieldValues As New ArrayList
                    For Each rw As DataRow In _origTbl.Rows
                        Dim fldVal As String = rw.Item(_displayTextField).ToString
                        If Not fieldValues.Contains(fldVal) Then
                            fieldValues.Add(fldVal)
                        End If
                    Next
                    Dim selValues As ArrayList = ShowCheckListBox(fieldValues, Nothing, "Choose which Values to show", False, False, False)
                    If selValues IsNot Nothing Then
                        If selValues.Count > 0 Then
                            displayFilterText = _displayTextField.Replace("_", " ") & " = "
                            For Each selectedValue As String In selValues
                                ' Each choice becomes field = 'value' with single quotes doubled,
                                ' and an empty choice compares ISNULL(field, '') so null values
                                ' match too. For example, choosing North and South on Sales_Region
                                ' gives Sales_Region = 'North' OR Sales_Region = 'South', shown as
                                ' Sales Region = North OR South.
                                newFilter = newFilter & If(selectedValue.Length = 0, "ISNULL(" & _displayTextField & ", '')", _displayTextField) & " = '" & selectedValue.Replace("'", "''") & "' OR "
                                displayFilterText = displayFilterText & selectedValue & " OR "
                            Next
                            newFilter = newFilter.Trim
                            ' The trailing OR is cut by dropping its last two letters and then
                            ' trimming the space before them.
                            If newFilter.EndsWith(" OR") Then
                                newFilter = newFilter.Substring(0, newFilter.Length - 2).Trim
                            End If
                            displayFilterText = displayFilterText.Trim
                            If displayFilterText.EndsWith(" OR") Then
                                displayFilterText = displayFilterText.Substring(0, displayFilterText.Length - 2).Trim
                            End If
                        End If
                    End If
                    ' When nothing is chosen or the dialog returns Nothing, the filter is empty
                    ' and every source row is used, with an empty caption.
                    Dim dv As DataView = _origTbl.DefaultView
                    dv.RowFilter = newFilter
                    _thisTbl = dv.ToTable

                    ' LoadChart is called directly with the new caption rather than through
                    ' ReloadChart, because _loadedFilter still holds the old caption until
                    ' LoadChart stores this one.
                    LoadChart(_thisTbl, _displayTextField, _valueField, _barChartColor, _sortByDisplayField, _numDecimals, _chartTitle, _calculationType,
                              _excludeEmptyValues, _includeCountsOnLegend, _countsExcludeZeros, _calculateByFullTotal, _sortByValueTotal, _chartType, displayFilterText, True)

                    'Manually pipe the DataView code from the CreateFilteredView function in baseControls
                    dv.RowFilter = ""
                    dv = Nothing
                End If
            End If

        Catch ex As Exception
            RaiseEvent _RequestLogError("RefilterChart", ex.Message & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Scales an image into imgWidth x imgHeight, using the smaller of the two ratios when keeping
    ''' the aspect ratio. For example, 1000 x 800 into 720 x 960 gives ratios 0.72 and 1.2, so 0.72
    ''' wins and the result is 720 x 576. On any error the original image is returned.
    ''' </summary>
    Private Function ResizeImage(ByVal origImage As System.Drawing.Image, ByVal imgWidth As Integer, ByVal imgHeight As Integer, Optional preserveAspectRatio As Boolean = True) As System.Drawing.Image
        Dim newWidth As Integer
        Dim newHeight As Integer
        Dim size As New Size(imgWidth, imgHeight)
        Dim returnImage As Drawing.Image = origImage
        Try
            If preserveAspectRatio Then
                Dim originalWidth As Integer = origImage.Width
                Dim originalHeight As Integer = origImage.Height
                Dim percentWidth As Single = CSng(size.Width) / CSng(originalWidth)
                Dim percentHeight As Single = CSng(size.Height) / CSng(originalHeight)
                Dim percent As Single = If(percentHeight < percentWidth, percentHeight, percentWidth)
                newWidth = CInt(originalWidth * percent)
                newHeight = CInt(originalHeight * percent)
            Else
                newWidth = size.Width
                newHeight = size.Height
            End If

            Dim newImage As New System.Drawing.Bitmap(newWidth, newHeight)
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(newImage)
            g.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
            g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
            g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic

            Dim imgRectangle As New Rectangle(0, 0, newWidth, newHeight)
            g.DrawImage(origImage, imgRectangle)

            'resize the existing image into a temp file and then use the PictureBox to preserve transparency
            Dim tempChartFile As String = CreateTempDirTempFile(".bmp")
            ' The scaled image is saved in the source image's format and read back through a
            ' PictureBox, whose loaded image is what this method returns.
            newImage.Save(tempChartFile, origImage.RawFormat)

            Dim pbx As New System.Windows.Forms.PictureBox
            pbx.ImageLocation = tempChartFile
            pbx.Load()

            returnImage = pbx.Image
            pbx.Dispose()

            g.Dispose()
            newImage.Dispose()

        Catch ex As Exception
            returnImage = origImage
            RaiseEvent _RequestLogError("Resize Image", ex.Message & vbNewLine & ex.ToString)
        End Try
        Return returnImage
    End Function
    ''' <summary>
    ''' Builds a name in TempDirectory from the first 8 hex characters of a new upper-case GUID plus
    ''' the extension. An empty extension becomes .bmp and a missing dot is added, so "png" gives
    ''' ".png". Only the name is made, not a file, and an empty string comes back if anything fails.
    ''' </summary>
    Private Function CreateTempDirTempFile(Optional ByVal fileExt As String = "") As String
        Dim fileName As String = ""
        Dim tempDir As String = TempDirectory
        Try
            If fileExt.Length = 0 Then
                fileExt = ".bmp"
            ElseIf Not fileExt.StartsWith(".") Then
                fileExt = "." & fileExt
            End If
            Dim fileCode As String = System.Guid.NewGuid.ToString.ToUpper
            fileCode = fileCode.Replace("-", "")
            fileCode = fileCode.Substring(0, 8)
            fileName = tempDir & fileCode & fileExt
        Catch ex As Exception
            RaiseEvent _RequestLogError("CreateTempDirTempFile", ex.Message & vbNewLine & ex.ToString)
        End Try
        Return fileName
    End Function

#End Region


End Class
