Friend Class dlgRptInfo
    Inherits baseDlg

    Friend Sub UpdateReportInfo(ByVal showMenuOption As Boolean)
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Sub

End Class
