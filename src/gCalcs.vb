''' <summary>
''' Field calculations: the tokens of the design strings, evaluated on a row.
''' </summary>
Friend Module gCalcs

    Friend Function ReplaceFieldNamesWithValues(ByVal row As DataRow, ByVal fieldNames() As String, ByVal fieldTypes() As String, ByVal template As String) As String
        Throw New NotImplementedException("Field rules: calculations, validation, auto-numbers, duplicates, drop-down lists and custom labels")
    End Function

End Module
