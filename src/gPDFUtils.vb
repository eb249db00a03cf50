''' <summary>
''' PDF helpers.
''' </summary>
Friend Module gPDFUtils

    Friend Function CombineFiles(ByVal files As ArrayList, ByVal outFile As String) As Boolean
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

End Module
