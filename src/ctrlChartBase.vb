''' <summary>
''' Common part of the bar and pie chart controls: groups a table's rows by the display field,
''' keeps the groups it computed, sizes Panel1 (the control scrolls when the chart is taller than
''' it) and draws Panel1 through the chart's own DrawChart, on screen and into bitmaps alike.
''' </summary>
Friend MustInherit Class ctrlChartBase
    Inherits System.Windows.Forms.UserControl

    Friend Const EMPTY_VALUE As String = "<Empty Value>"
    Protected Shared ReadOnly _palette() As Color = {Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Firebrick, Color.MediumPurple, Color.Goldenrod,
                                                     Color.Teal, Color.HotPink, Color.OliveDrab, Color.SlateGray, Color.Chocolate, Color.RoyalBlue}

    Friend WithEvents Panel1 As New Panel With {.Location = New Point(0, 0), .BackColor = Color.White}
    Protected _groups As New List(Of ChartGroup)
    Protected _calcType As String = "COUNT"
    Protected _numDecimals As Integer = 0
    Protected _includeCounts As Boolean = True
    Protected _includePercents As Boolean = True
    Protected _rowHeight As Integer = 26
    Protected _total As Double = 0
    Protected _percentBase As Double = 0

    Friend Event _RequestLogError(ByVal sourceAction As String, ByVal errorMessage As String)

    Public Sub New()
        Me.AutoScroll = True
        Me.BackColor = Color.White
        Me.Controls.Add(Panel1)
    End Sub

    ''' <summary>The groups of the last LoadChart, in the order shown.</summary>
    Friend ReadOnly Property Groups As List(Of ChartGroup)
        Get
            Return _groups
        End Get
    End Property

    ''' <summary>Draws the chart (it has groups) on a surface of the given size (Panel1's).</summary>
    Protected MustOverride Sub DrawChart(ByVal g As Graphics, ByVal width As Integer, ByVal height As Integer)

    ''' <summary>The height the chart needs to show every group: a row each, and one for the total when percents are shown.</summary>
    Protected Function NeededHeight() As Integer
        Return 30 + (_groups.Count + If(_includePercents, 1, 0)) * _rowHeight
    End Function

    Protected Sub LogError(ByVal sourceAction As String, ByVal ex As Exception)
        RaiseEvent _RequestLogError(sourceAction, ex.Message & vbNewLine & ex.ToString)
    End Sub

    ''' <summary>
    ''' Groups the rows by displayTextField. COUNT counts the rows; SUM and AVG add up the rows whose
    ''' value is a number (with countsExcludeZeros a zero is not counted either, so it does not lower
    ''' an average). An empty group text becomes EMPTY_VALUE, a group of its own that
    ''' excludeEmptyValues leaves out; calculateByFullTotal keeps its value in the base of the
    ''' percents. A non-empty sortByValueTotal sorts by value ("ASC" ascending, anything else
    ''' descending); otherwise sortByGroupFld sorts by the group text, else the table's order stays.
    ''' </summary>
    Protected Sub LoadGroups(ByVal thisTable As DataTable, ByVal displayTextField As String, ByVal valueField As String, ByVal sortByGroupFld As Boolean,
                             ByVal numDecimals As Integer, ByVal calculationType As String, ByVal excludeEmptyValues As Boolean,
                             ByVal includeCountsOnLegend As Boolean, ByVal countsExcludeZeros As Boolean, ByVal calculateByFullTotal As Boolean,
                             ByVal sortByValueTotal As String, ByVal chartSize As String, ByVal includePercentsAndTotal As Boolean)
        Dim byLabel As New Dictionary(Of String, ChartGroup)
        Dim emptyGroup As ChartGroup = Nothing
        Dim allCount As Integer = 0
        Dim allSum As Double = 0

        _groups = New List(Of ChartGroup)
        _calcType = If(calculationType, "").ToUpper
        If _calcType = "AVERAGE" Then _calcType = "AVG"
        If _calcType <> "SUM" AndAlso _calcType <> "AVG" Then _calcType = "COUNT"
        _numDecimals = If(_calcType = "COUNT", 0, Math.Max(0, numDecimals))
        _includeCounts = includeCountsOnLegend
        _includePercents = includePercentsAndTotal
        Select Case If(chartSize, "").ToUpper
            Case "SMALL" : _rowHeight = 20
            Case "LARGE" : _rowHeight = 32
            Case Else : _rowHeight = 26
        End Select

        If thisTable IsNot Nothing Then
            For Each rw As DataRow In thisTable.Rows
                Dim groupLabel As String = rw(displayTextField).ToString.Trim
                If groupLabel.Length = 0 Then groupLabel = EMPTY_VALUE
                Dim grp As ChartGroup = Nothing
                If Not byLabel.TryGetValue(groupLabel, grp) Then
                    grp = New ChartGroup(groupLabel)
                    byLabel.Add(groupLabel, grp)
                    _groups.Add(grp)
                End If
                If _calcType = "COUNT" Then
                    grp.Count += 1
                Else
                    Dim num As Double = 0
                    If Double.TryParse(rw(valueField).ToString, num) AndAlso Not (countsExcludeZeros AndAlso num = 0) Then
                        grp.Count += 1
                        grp.Sum += num
                    End If
                End If
            Next
        End If

        For Each grp As ChartGroup In _groups
            Select Case _calcType
                Case "COUNT" : grp.Value = grp.Count
                Case "SUM" : grp.Value = grp.Sum
                Case Else : grp.Value = If(grp.Count > 0, grp.Sum / grp.Count, 0)
            End Select
        Next
        If excludeEmptyValues AndAlso byLabel.TryGetValue(EMPTY_VALUE, emptyGroup) Then _groups.Remove(emptyGroup)

        _percentBase = 0
        For Each grp As ChartGroup In _groups
            allCount += grp.Count
            allSum += grp.Sum
            _percentBase += grp.Value
        Next
        _total = If(_calcType = "AVG", If(allCount > 0, allSum / allCount, 0), _percentBase)
        If calculateByFullTotal AndAlso excludeEmptyValues AndAlso emptyGroup IsNot Nothing Then _percentBase += emptyGroup.Value

        If If(sortByValueTotal, "").Trim.Length > 0 Then
            If sortByValueTotal.Trim.ToUpper = "ASC" Then
                _groups.Sort(Function(a, b) a.Value.CompareTo(b.Value))
            Else
                _groups.Sort(Function(a, b) b.Value.CompareTo(a.Value))
            End If
        ElseIf sortByGroupFld Then
            _groups.Sort(Function(a, b) String.Compare(a.Label, b.Label, StringComparison.CurrentCultureIgnoreCase))
        End If
        LayoutPanel()
    End Sub

    ''' <summary>The group's text, with its row count when counts go on the legend (a COUNT's value already is the count).</summary>
    Protected Function LegendText(ByVal grp As ChartGroup) As String
        If _includeCounts AndAlso _calcType <> "COUNT" Then Return grp.Label & " (" & grp.Count & ")"
        Return grp.Label
    End Function

    ''' <summary>The group's value with the chart's decimals, and its percent when percents are shown.</summary>
    Protected Function ValueText(ByVal grp As ChartGroup) As String
        Dim text As String = FormatNumber(grp.Value, _numDecimals)
        If _includePercents AndAlso _percentBase <> 0 Then text = text & "  (" & FormatNumber(grp.Value / _percentBase * 100, 1) & "%)"
        Return text
    End Function

    Protected Function TotalText() As String
        Return If(_calcType = "AVG", "Average: ", "Total: ") & FormatNumber(_total, _numDecimals)
    End Function

    ''' <summary>Panel1 fills the control's width and is as tall as the chart needs (at least the control's height).</summary>
    Protected Sub LayoutPanel()
        Dim clientHeight As Integer = Me.ClientSize.Height
        Dim panelHeight As Integer = Math.Max(clientHeight, NeededHeight())
        Dim panelWidth As Integer = Me.ClientSize.Width
        If panelHeight > clientHeight Then panelWidth -= SystemInformation.VerticalScrollBarWidth
        Panel1.Size = New Size(Math.Max(panelWidth, 50), Math.Max(panelHeight, 50))
        Panel1.Invalidate()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        LayoutPanel()
    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel1.Paint
        Try
            DrawPanel(e.Graphics)
        Catch ex As Exception
            LogError("Draw Chart", ex)
        End Try
    End Sub

    ''' <summary>Panel1's picture, on screen and in bitmaps: the chart, or a note when there is nothing to chart.</summary>
    Private Sub DrawPanel(ByVal g As Graphics)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If _groups.Count = 0 Then
            DrawRowText(g, "No data to chart.", 10, 10, Panel1.Width - 20)
        Else
            DrawChart(g, Panel1.Width, Panel1.Height)
        End If
    End Sub

    ''' <summary>The chart as a bitmap of Panel1's size, with topOffset blank pixels added above it for a title.</summary>
    Friend Overridable Function CreateBitmapFromPanel(ByVal topOffset As Integer) As Bitmap
        Dim bmp As Bitmap = Nothing
        Try
            topOffset = Math.Max(topOffset, 0)
            bmp = New Bitmap(Panel1.Width, Panel1.Height + topOffset)
            ' ctrlCharts turns the size into inches for printing; Mono gives a new bitmap 0 DPI.
            Using screen As Graphics = Panel1.CreateGraphics
                bmp.SetResolution(If(screen.DpiX > 0, screen.DpiX, 96), If(screen.DpiY > 0, screen.DpiY, 96))
            End Using
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.TranslateTransform(0, topOffset)
                DrawPanel(g)
            End Using
        Catch ex As Exception
            LogError("Create Bitmap From Panel", ex)
            bmp = Nothing
        End Try
        Return bmp
    End Function

    ''' <summary>Releases the groups and the control's handles; ctrlCharts removes the control afterwards.</summary>
    Friend Overridable Sub CloseControl()
        Try
            _groups = New List(Of ChartGroup)
            Me.Dispose()
        Catch ex As Exception
            LogError("Close Chart", ex)
        End Try
    End Sub

    ''' <summary>A text line in a row of the chart, vertically centred and cut with "..." when too long.</summary>
    Protected Sub DrawRowText(ByVal g As Graphics, ByVal text As String, ByVal left As Single, ByVal top As Single, ByVal width As Single)
        Using fmt As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            g.DrawString(text, Me.Font, Brushes.Black, New RectangleF(left, top, Math.Max(width, 1), _rowHeight), fmt)
        End Using
    End Sub

    Protected Sub DrawTotal(ByVal g As Graphics, ByVal left As Single, ByVal top As Single)
        Using boldFont As New Font(Me.Font, FontStyle.Bold)
            g.DrawString(TotalText(), boldFont, Brushes.Black, left, top + 4)
        End Using
    End Sub

End Class
