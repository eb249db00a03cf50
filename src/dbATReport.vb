''' <summary>
''' The program's report class on top of the report engine's layout: the layout's script, and the
''' layout filled for output with the data, font, colour and the company header (info lines, logos,
''' print date).
''' </summary>
Friend Class dbATReport

    Friend Layout As DataReports.SectionReport = Nothing

    ''' <summary>Number of company info lines and logos the report settings keep.</summary>
    Friend Const COMPANY_INFO_LINES As Integer = 5
    Friend Const COMPANY_LOGOS As Integer = 2

    Friend ReadOnly Property Script As String
        Get
            If Layout Is Nothing Then Return ""
            Return Layout.Script
        End Get
    End Property

    Public Shared Narrowing Operator CType(ByVal report As DataReports.SectionReport) As dbATReport
        Return New dbATReport With {.Layout = report}
    End Operator

    ''' <summary>
    ''' Loads the layout file and fills it from the data. fontColor is an ARGB integer as text (the
    ''' colour of headers and captions); the header placeholders [CompanyInfo01].., [ReportTitle],
    ''' [ReportID], [PrintDate] (only with useTodayDate), [PromptText] and [ResultsText] are set,
    ''' and the Picture keys CompanyLogo01.. name the stored logos.
    ''' </summary>
    Friend Shared Function Prepare(ByVal dtTbl As DataTable, ByVal layoutFile As String, ByVal fontColor As String, ByVal fontName As String,
                                   ByVal reportTitle As String, ByVal reportID As String, ByVal promptText As String, ByVal resultsText As String,
                                   ByVal useTodayDate As Boolean) As dbATReport
        Dim rpt As New DataReports.SectionReport
        rpt.LoadLayout(layoutFile)
        rpt.DataSource = dtTbl
        If fontName.Length > 0 Then rpt.FontName = fontName
        If IsNumeric(fontColor) Then rpt.FontColor = Color.FromArgb(CInt(fontColor))
        If reportTitle.Length = 0 Then reportTitle = rpt.Title
        If rpt.Title.Length = 0 Then rpt.Title = reportTitle
        Try
            Dim sysRpts As New objSysReports
            For idx As Integer = 1 To COMPANY_INFO_LINES
                rpt.Parameters("CompanyInfo" & idx.ToString.PadLeft(2, "0")) = sysRpts.CompanyInfoByIndex(idx)
            Next
            For idx As Integer = 1 To COMPANY_LOGOS
                rpt.Images("CompanyLogo" & idx.ToString.PadLeft(2, "0")) = sysRpts.CompanyLogoByIndex(idx)
            Next
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "company header")
        End Try
        rpt.Parameters("ReportTitle") = reportTitle
        rpt.Parameters("ReportID") = reportID
        rpt.Parameters("PrintDate") = If(useTodayDate, Date.Today.ToLongDateString, "")
        rpt.Parameters("PromptText") = promptText
        rpt.Parameters("ResultsText") = resultsText
        rpt.Run()
        Return CType(rpt, dbATReport)
    End Function

End Class
