''' <summary>
''' The data the program ships: default rows restored into a table.
''' </summary>
Friend Module gResource

    Friend Function RestoreTableData(ByVal tableName As String) As Integer
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

End Module
