Friend Class dlgRptLayout
    Inherits baseDlg

    Friend Sub ShowReportDesigner(ByVal data As DataTable, ByRef layoutFile As String, ByVal useSampleData As Boolean)
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Sub

End Class
