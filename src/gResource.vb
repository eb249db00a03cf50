Imports System.Xml.Linq

''' <summary>
''' The data the program ships: default rows restored into a table.
''' </summary>
Friend Module gResource

    ''' <summary>The text of a file embedded in the program (src/Resources).</summary>
    Friend Function ReadResourceText(ByVal resourceName As String) As String
        Using s As System.IO.Stream = GetType(gResource).Assembly.GetManifestResourceStream(resourceName)
            If s Is Nothing Then Return ""
            Using rdr As New System.IO.StreamReader(s)
                Return rdr.ReadToEnd
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Writes the shipped default rows into the table (only System_Reports has them: the default
    ''' reports of Resources/DefaultReports.xml) through the table object's own design and save. A
    ''' default already present (same Menu_Table and Report_Title, deleted or not) is updated and
    ''' undeleted; other rows are left alone. Returns how many rows were saved.
    ''' </summary>
    Friend Function RestoreTableData(ByVal tableName As String) As Integer
        Dim saved As Integer = 0
        If tableName <> gBase._tblSysReports Then Return 0
        Try
            Dim sysRpts As objSysReports = gBase.NewSysReports()
            Dim current As DataTable = sysRpts.ReadTableData(False, 0, "", sysRpts._defSort)
            Dim catalogue As XDocument = XDocument.Parse(ReadResourceText("DefaultReports.xml"))
            For Each rpt As XElement In catalogue.Root.Elements("Report")
                Dim work As DataTable = sysRpts._newTbl.Clone
                Dim dRow As DataRow = work.NewRow
                Dim isNew As Boolean = True
                If current IsNot Nothing Then
                    For Each rw As DataRow In current.Rows
                        If rw("Menu_Table").ToString = rpt.@Menu_Table AndAlso rw("Report_Title").ToString = rpt.@Report_Title Then
                            For Each col As DataColumn In work.Columns
                                If current.Columns.Contains(col.ColumnName) AndAlso rw(col.ColumnName) IsNot DBNull.Value Then
                                    Try
                                        dRow(col.ColumnName) = rw(col.ColumnName)
                                    Catch ex As Exception
                                        ' A value that does not fit the design's type is left out.
                                    End Try
                                End If
                            Next
                            isNew = False
                            Exit For
                        End If
                    Next
                End If
                If isNew Then
                    dRow("KeyID") = mData.CreateUniqueID()
                    dRow("Use_Current_Connection") = "Yes"
                    dRow("Default_Font") = "Arial"
                    dRow("Default_Color") = Color.Blue.ToArgb.ToString
                    dRow("Is_Reporter_Report") = "No"
                    dRow("Security_List") = ""
                End If
                dRow("IsActive") = "Yes"
                dRow("IsDeleted") = "No"
                For Each att As XAttribute In rpt.Attributes
                    If work.Columns.Contains(att.Name.LocalName) Then dRow(att.Name.LocalName) = att.Value
                Next
                For Each el As XElement In rpt.Elements
                    If work.Columns.Contains(el.Name.LocalName) Then dRow(el.Name.LocalName) = el.Value
                Next
                Dim layout As New XDocument(rpt.Element("Layout").Element("Report"))
                Using ms As New System.IO.MemoryStream
                    layout.Save(ms)
                    dRow("Report_Template") = ms.ToArray
                End Using
                work.Rows.Add(dRow)
                If sysRpts.SaveDataRow(dRow, isNew, False, False) > 0 Then saved += 1
            Next
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, tableName)
        End Try
        Return saved
    End Function

End Module
