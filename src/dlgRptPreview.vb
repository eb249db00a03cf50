Friend Class dlgRptPreview
    Inherits baseDlg

    Friend EMailSubjectTemplate As String = ""
    Friend EmailFileNameTemplate As String = ""

    Friend Sub SaveReportAsPDFFile(ByVal dtTbl As DataTable, ByVal layoutFile As String, ByVal fontColor As String, ByVal fontName As String,
                                   ByVal pdfFile As String, ByVal sendToMailbox As Boolean, ByVal reportID As String,
                                   ByVal promptText As String, ByVal resultsText As String)
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Sub

    Friend Sub ShowReportPrintPreview(ByVal dtTbl As DataTable, ByVal layoutFile As String, ByVal fontColor As String, ByVal fontName As String,
                                      ByVal showModal As Boolean, ByVal reportTitle As String, ByVal reportID As String, ByVal recordKeyID As String,
                                      ByVal recordTableName As String, ByVal promptText As String, ByVal resultsText As String,
                                      ByVal b2 As Boolean, ByVal useTodayDate As Boolean)
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Sub

    Friend Sub PrintReport(ByVal dtTbl As DataTable, ByVal layoutFile As String, ByVal fontColor As String, ByVal fontName As String,
                           ByVal reportID As String, ByVal promptText As String, ByVal resultsText As String)
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Sub

End Class
