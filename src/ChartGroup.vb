''' <summary>
''' One group of a chart: the display text, the number of rows counted in it, the sum of its
''' values and the value the chart shows (the COUNT, SUM or AVG).
''' </summary>
Friend Class ChartGroup
    Friend Label As String = ""
    Friend Count As Integer = 0
    Friend Sum As Double = 0
    Friend Value As Double = 0

    Friend Sub New(ByVal groupLabel As String)
        Label = groupLabel
    End Sub
End Class
