''' <summary>
''' Bar chart drawn with GDI+ on Panel1: one horizontal bar per group, its text on the left and
''' its value (and percent) at the bar's end, the total below.
''' </summary>
Friend Class ctrlChartBar
    Inherits ctrlChartBase

    Private _barColor As Color = Color.Empty

    ''' <summary>
    ''' Loads the chart (see ctrlChartBase.LoadGroups). barChartColor is BARCHART_COLORS_DEFAULT
    ''' (each bar the next colour of the palette) or one colour for every bar, as a name ("Red")
    ''' or an HTML colour ("#4682B4").
    ''' </summary>
    Friend Sub LoadChart(ByVal thisTable As DataTable, ByVal displayTextField As String, ByVal valueField As String, ByVal sortByGroupFld As Boolean,
                         ByVal numDecimals As Integer, ByVal chartTitle As String, ByVal calculationType As String, ByVal excludeEmptyValues As Boolean,
                         ByVal includeCountsOnLegend As Boolean, ByVal countsExcludeZeros As Boolean, ByVal calculateByFullTotal As Boolean,
                         ByVal sortByValueTotal As String, ByVal chartSize As String, ByVal includePercentsAndTotal As Boolean, ByVal barChartColor As String)
        Try
            _barColor = Color.Empty
            If If(barChartColor, "").Length > 0 AndAlso barChartColor <> BARCHART_COLORS_DEFAULT Then _barColor = ColorTranslator.FromHtml(barChartColor)
        Catch ex As Exception
            LogError("Bar Chart Color", ex)
        End Try
        Try
            LoadGroups(thisTable, displayTextField, valueField, sortByGroupFld, numDecimals, calculationType, excludeEmptyValues,
                       includeCountsOnLegend, countsExcludeZeros, calculateByFullTotal, sortByValueTotal, chartSize, includePercentsAndTotal)
        Catch ex As Exception
            LogError("Load Bar Chart", ex)
        End Try
    End Sub

    Protected Overrides Sub DrawChart(ByVal g As Graphics, ByVal width As Integer, ByVal height As Integer)
        Dim labelWidth As Single = 0
        Dim valueWidth As Single = 0
        Dim maxValue As Double = 0
        For Each grp As ChartGroup In _groups
            labelWidth = Math.Max(labelWidth, g.MeasureString(LegendText(grp), Me.Font).Width)
            valueWidth = Math.Max(valueWidth, g.MeasureString(ValueText(grp), Me.Font).Width)
            maxValue = Math.Max(maxValue, Math.Abs(grp.Value))
        Next
        If maxValue = 0 Then maxValue = 1
        labelWidth = Math.Min(labelWidth, width * 0.4F)
        Dim barLeft As Single = 10 + labelWidth + 8
        Dim barArea As Single = Math.Max(width - barLeft - valueWidth - 20, 10)
        Dim barHeight As Single = _rowHeight * 0.7F
        Dim top As Single = 10
        For i As Integer = 0 To _groups.Count - 1
            Dim grp As ChartGroup = _groups(i)
            Dim barWidth As Single = CSng(Math.Abs(grp.Value) / maxValue * barArea)
            DrawRowText(g, LegendText(grp), 10, top, labelWidth)
            Using barBrush As New SolidBrush(If(_barColor.IsEmpty, _palette(i Mod _palette.Length), _barColor))
                g.FillRectangle(barBrush, barLeft, top + (_rowHeight - barHeight) / 2, barWidth, barHeight)
            End Using
            DrawRowText(g, ValueText(grp), barLeft + barWidth + 4, top, valueWidth + 10)
            top += _rowHeight
        Next
        g.DrawLine(Pens.Gray, barLeft, 8, barLeft, top + 2)
        If _includePercents Then DrawTotal(g, 10, top)
    End Sub

End Class
