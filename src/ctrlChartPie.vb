''' <summary>
''' Pie chart drawn with GDI+ on Panel1.
''' </summary>
Friend Class ctrlChartPie
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Panel1 As New Panel With {.Dock = DockStyle.Fill}
    Private _isRunningInvisible As Boolean = False

    Friend Event _RequestLogError(ByVal sourceAction As String, ByVal errorMessage As String)
    Friend Event _RequestCreateTempFile(ByRef tempFileName As String, ByVal fileExt As String)

    Public Sub New()
        Me.Controls.Add(Panel1)
    End Sub

    Friend WriteOnly Property IsRunningInvisible As Boolean
        Set(value As Boolean)
            _isRunningInvisible = value
        End Set
    End Property

    Friend Sub LoadChart(ByVal thisTable As DataTable, ByVal displayTextField As String, ByVal valueField As String, ByVal sortByGroupFld As Boolean,
                         ByVal numDecimals As Integer, ByVal chartTitle As String, ByVal calculationType As String, ByVal excludeEmptyValues As Boolean,
                         ByVal includeCountsOnLegend As Boolean, ByVal countsExcludeZeros As Boolean, ByVal calculateByFullTotal As Boolean,
                         ByVal sortByValueTotal As String, ByVal chartSize As String, ByVal includePercentsAndTotal As Boolean)
        Throw New NotImplementedException("Charts: bar and pie chart controls and the chart window")
    End Sub

    Friend Function CreateBitmapFromPanel(ByVal topOffset As Integer) As Bitmap
        Throw New NotImplementedException("Charts: bar and pie chart controls and the chart window")
    End Function

    Friend Sub CloseControl()
        Throw New NotImplementedException("Charts: bar and pie chart controls and the chart window")
    End Sub

End Class
