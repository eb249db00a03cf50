Friend Class dlgReportBatch
    Inherits baseDlg

    Friend Function SelectBatchPDFOptions(ByRef outputFolder As String, ByRef fileNameFld As String, ByRef multiEnabled As Boolean,
                                          ByRef dpEnabled As Boolean, ByRef dupCheckQuery As String, ByRef dupFolder As String,
                                          ByRef historyFile As String, ByVal reportTitle As String, ByVal fldNames() As String,
                                          ByVal reportKeyID As String) As Boolean
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

End Class
