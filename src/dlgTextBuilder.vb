Friend Class dlgTextBuilder
    Inherits baseDlg

    Friend Sub ShowTextBuilder(ByRef row As DataRow, ByVal fieldNames As String, ByVal fieldTypes As String, ByVal tableName As String,
                               ByVal prefKey As String, ByVal title As String)
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Sub

End Class
