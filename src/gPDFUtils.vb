''' <summary>
''' PDF helpers.
''' </summary>
Friend Module gPDFUtils

    ''' <summary>
    ''' Merges the PDF files, in list order, into outFile (which may be one of them). Missing files
    ''' are skipped; False when nothing was written.
    ''' </summary>
    Friend Function CombineFiles(ByVal files As ArrayList, ByVal outFile As String) As Boolean
        Try
            Dim existing As New List(Of String)
            For Each f As String In files
                If System.IO.File.Exists(f) Then existing.Add(f)
            Next
            If existing.Count = 0 Then Return False
            Dim merged As Byte() = UglyToad.PdfPig.Writer.PdfMerger.Merge(existing.ToArray)
            System.IO.File.WriteAllBytes(outFile, merged)
            Return True
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, outFile)
            Return False
        End Try
    End Function

End Module
