''' <summary>
''' Pie chart drawn with GDI+ on Panel1: one slice per group with a positive value, and a legend
''' beside it with each group's colour, text, value and percent, and the total below.
''' </summary>
Friend Class ctrlChartPie
    Inherits ctrlChartBase

    Private _isRunningInvisible As Boolean = False
    ''' <summary>
    ''' Path of the PNG saved by LoadChart when running hidden. CreateBitmapFromPanel prefers it
    ''' over drawing, and CloseControl deletes it.
    ''' </summary>
    Private _renderedFile As String = ""

    ''' <summary>
    ''' The host sets tempFileName through ByRef. If it leaves the name empty, LoadChart saves
    ''' nothing.
    ''' </summary>
    Friend Event _RequestCreateTempFile(ByRef tempFileName As String, ByVal fileExt As String)

    ''' <summary>A hidden chart (batch print) gets no Paint: LoadChart draws it once into a temp file the host names.</summary>
    Friend WriteOnly Property IsRunningInvisible As Boolean
        Set(value As Boolean)
            _isRunningInvisible = value
        End Set
    End Property

    ''' <summary>Loads the chart (see ctrlChartBase.LoadGroups).</summary>
    Friend Sub LoadChart(ByVal thisTable As DataTable, ByVal displayTextField As String, ByVal valueField As String, ByVal sortByGroupFld As Boolean,
                         ByVal numDecimals As Integer, ByVal chartTitle As String, ByVal calculationType As String, ByVal excludeEmptyValues As Boolean,
                         ByVal includeCountsOnLegend As Boolean, ByVal countsExcludeZeros As Boolean, ByVal calculateByFullTotal As Boolean,
                         ByVal sortByValueTotal As String, ByVal chartSize As String, ByVal includePercentsAndTotal As Boolean)
        Try
            LoadGroups(thisTable, displayTextField, valueField, sortByGroupFld, numDecimals, calculationType, excludeEmptyValues,
                       includeCountsOnLegend, countsExcludeZeros, calculateByFullTotal, sortByValueTotal, chartSize, includePercentsAndTotal)
            If _isRunningInvisible Then
                Dim fileName As String = ""
                RaiseEvent _RequestCreateTempFile(fileName, ".png")
                If fileName.Length > 0 Then
                    ' Calls the base version directly because this class's override would return
                    ' the previously rendered file instead of drawing the groups just loaded. A
                    ' topOffset of 0 stores the bare chart; CreateBitmapFromPanel adds the title
                    ' space later.
                    Using bmp As Bitmap = MyBase.CreateBitmapFromPanel(0)
                        bmp.Save(fileName, Imaging.ImageFormat.Png)
                    End Using
                    _renderedFile = fileName
                End If
            End If
        Catch ex As Exception
            LogError("Load Pie Chart", ex)
        End Try
    End Sub

    ''' <summary>The chart drawn at load time when running hidden, else drawn now.</summary>
    Friend Overrides Function CreateBitmapFromPanel(ByVal topOffset As Integer) As Bitmap
        ' Falls back to live drawing when nothing was rendered or the file has gone.
        If _renderedFile.Length = 0 OrElse Not IO.File.Exists(_renderedFile) Then Return MyBase.CreateBitmapFromPanel(topOffset)
        Dim bmp As Bitmap = Nothing
        Try
            ' GDI+ keeps a file opened by Image.FromFile locked until the image is disposed.
            ' Copying it into a new bitmap inside Using releases the file, so CloseControl can
            ' delete it.
            Using img As Image = Image.FromFile(_renderedFile)
                bmp = New Bitmap(img.Width, img.Height + Math.Max(topOffset, 0))
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.DrawImage(img, 0, Math.Max(topOffset, 0), img.Width, img.Height)
                End Using
            End Using
        Catch ex As Exception
            LogError("Create Bitmap From Panel", ex)
        End Try
        Return bmp
    End Function

    Friend Overrides Sub CloseControl()
        Try
            ' The temp file is removed first. MyBase.CloseControl is outside this Try, so it still
            ' runs if the delete fails.
            If _renderedFile.Length > 0 AndAlso IO.File.Exists(_renderedFile) Then IO.File.Delete(_renderedFile)
            _renderedFile = ""
        Catch ex As Exception
            LogError("Close Chart", ex)
        End Try
        MyBase.CloseControl()
    End Sub

    Protected Overrides Sub DrawChart(ByVal g As Graphics, ByVal width As Integer, ByVal height As Integer)
        ' When the total is shown, the legend column is at least as wide as its text.
        Dim legendWidth As Single = If(_includePercents, g.MeasureString(TotalText(), Me.Font).Width, 0)
        Dim pieTotal As Double = 0
        For Each grp As ChartGroup In _groups
            legendWidth = Math.Max(legendWidth, g.MeasureString(LegendText(grp) & ": " & ValueText(grp), Me.Font).Width)
            ' Only positive values make up the pie. Zero or negative groups still get a legend row
            ' and colour but no slice.
            If grp.Value > 0 Then pieTotal += grp.Value
        Next
        ' Adds 10 px of padding and caps the legend at 60% of the width, so a 500 px panel allows
        ' at most 300.
        legendWidth = Math.Min(legendWidth + 10, width * 0.6F)
        ' Example: height 300, width 500, legend 200 gives Min(280, 242) = 242; the diameter never
        ' drops below 40.
        Dim diameter As Single = Math.Max(Math.Min(height - 20, width - legendWidth - 58), 40)
        Dim legendLeft As Single = 10 + diameter + 20
        ' GDI+ angles run clockwise from the x axis, so -90 starts the first slice at twelve
        ' o'clock.
        Dim angle As Single = -90
        Dim top As Single = 10
        For i As Integer = 0 To _groups.Count - 1
            Dim grp As ChartGroup = _groups(i)
            ' Slice and legend swatch share the colour of index i, so colours follow the sorted
            ' order and repeat after 12 groups.
            Using sliceBrush As New SolidBrush(_palette(i Mod _palette.Length))
                If pieTotal > 0 AndAlso grp.Value > 0 Then
                    ' Example: values 30 and 10 give a pieTotal of 40, so the sweeps are 270 and
                    ' 90 degrees.
                    Dim sweep As Single = CSng(grp.Value / pieTotal * 360)
                    g.FillPie(sliceBrush, 10, 10, diameter, diameter, angle, sweep)
                    g.DrawPie(Pens.White, 10, 10, diameter, diameter, angle, sweep)
                    angle += sweep
                End If
                ' With a row height of 26, the 12 px swatch sits 7 px below the row top.
                g.FillRectangle(sliceBrush, legendLeft, CSng(top + (_rowHeight - 12) / 2), 12.0F, 12.0F)
            End Using
            DrawRowText(g, LegendText(grp) & ": " & ValueText(grp), legendLeft + 18, top, legendWidth)
            top += _rowHeight
        Next
        ' Drawn in the extra row that NeededHeight reserves for the total.
        If _includePercents Then DrawTotal(g, legendLeft + 18, top)
    End Sub

End Class
