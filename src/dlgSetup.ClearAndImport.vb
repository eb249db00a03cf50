Imports System.Data.SQLite

Partial Friend Class dlgSetup
    Inherits baseDlg

    ''' <summary>Removes the stored custom labels and visibility of the chosen form; True when removed.</summary>
    Private Function ClearCustomOptions() As Boolean
        If MessageBox.Show("Remove the custom labels and visibility of the " & cboFormName.Text & " and return it to its original design?",
                           "Clear Settings", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Return False
        End If
        Return DeleteFormCustomOptions()
    End Function

    ''' <summary>
    ''' The part of ClearCustomOptions after its question: deletes the stored options of the table
    ''' of the form chosen in cboFormName ("Appraisal Items Form" is table Appraisal_Items).
    ''' </summary>
    Friend Function DeleteFormCustomOptions() As Boolean
        Dim bRes As Boolean = False
        Try
            Dim tblName As String = cboFormName.Text.Replace(" Form", "").Trim.Replace(" ", "_")
            bRes = gBase.DeleteCustomOptions(tblName, "")
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
        Return bRes
    End Function

    ''' <summary>Imports the rows of an earlier version's database into this one.</summary>
    Private Sub StartConversionImport()
        Dim filePath As String = txtVersion.Text.Trim
        Try
            If mData.CurrentDatabase.Length = 0 Then
                MessageBox.Show("Open the database to import into first.", "Import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Not IO.File.Exists(filePath) Then
                MessageBox.Show("The file " & filePath & " was not found.", "Import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If IO.Path.GetExtension(filePath).ToLower = ".mdb" Then
                MessageBox.Show("This is a Microsoft Access database. Reading it needs the Access database engine of Windows, " &
                                "which is not on this machine.", "Import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor
            Dim counts As Dictionary(Of String, Integer) = ImportEarlierVersion(filePath, _versionToRun)
            Cursor = Cursors.Default
            If counts Is Nothing Then Exit Sub

            Dim msg As String = ""
            For Each kv As KeyValuePair(Of String, Integer) In counts
                msg &= kv.Key.Replace("_", " ") & ":  " & If(kv.Value < 0, "not in the file", kv.Value.ToString & " added") & vbCrLf
            Next
            MessageBox.Show("Import from " & IO.Path.GetFileName(filePath) & vbCrLf & vbCrLf & msg, "Import", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The work of StartConversionImport: for each line of lstVersion (filled for the version) the
    ''' rows of the file's table on the left are added to the current database's table on the right,
    ''' column by column where the names match. Returns the rows added per table (-1: the file has
    ''' no such table); Nothing on failure.
    ''' </summary>
    Friend Function ImportEarlierVersion(ByVal filePath As String, ByVal version As Integer) As Dictionary(Of String, Integer)
        Dim counts As New Dictionary(Of String, Integer)
        Try
            _versionToRun = version
            FillVersionList()
            Using src As New SQLiteConnection(mData.SQLiteConnectionString(filePath) & "Read Only=True;"),
                  dst As New SQLiteConnection(mData.CurrentConnectionString)
                src.Open()
                dst.Open()
                For Each itm As Object In lstVersion.Items
                    Dim parts() As String = itm.ToString.Split(New String() {">>"}, StringSplitOptions.None)
                    Dim target As String = parts(1).Trim.Replace(" ", "_")
                    Dim srcTable As String = FindImportTable(src, parts(0).Trim)
                    counts(target) = If(srcTable.Length = 0, -1, CopyImportRows(src, srcTable, dst, target))
                Next
            End Using
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            counts = Nothing
        End Try
        Return counts
    End Function

    ''' <summary>The file's table called name, "Contact Notes" also found as Contact_Notes; "" when none.</summary>
    Private Function FindImportTable(ByVal conn As SQLiteConnection, ByVal name As String) As String
        Using cmd As New SQLiteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND lower(name) IN (lower(@n1), lower(@n2))", conn)
            cmd.Parameters.AddWithValue("@n1", name)
            cmd.Parameters.AddWithValue("@n2", name.Replace(" ", "_"))
            Dim res As Object = cmd.ExecuteScalar()
            Return If(res Is Nothing, "", res.ToString)
        End Using
    End Function

    ''' <summary>
    ''' Adds the source table's rows to the target table through one parameterised INSERT, in one
    ''' transaction. A row without a KeyID gets a new one and one without IsDeleted is active; a row
    ''' whose KeyID is already there is skipped. Returns the rows added.
    ''' </summary>
    Private Function CopyImportRows(ByVal src As SQLiteConnection, ByVal srcTable As String, ByVal dst As SQLiteConnection, ByVal target As String) As Integer
        Dim added As Integer = 0
        Dim dstCols As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using cmd As New SQLiteCommand("PRAGMA table_info([" & target & "])", dst)
            Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                Do While rdr.Read()
                    dstCols(rdr("name").ToString) = rdr("name").ToString
                Loop
            End Using
        End Using
        If dstCols.Count = 0 Then Return 0

        Using cmd As New SQLiteCommand("SELECT * FROM [" & srcTable & "]", src)
            Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                Dim cols As New List(Of String)
                Dim srcIdx As New List(Of Integer)
                For i As Integer = 0 To rdr.FieldCount - 1
                    If dstCols.ContainsKey(rdr.GetName(i)) AndAlso Not cols.Contains(dstCols(rdr.GetName(i))) Then
                        cols.Add(dstCols(rdr.GetName(i)))
                        srcIdx.Add(i)
                    End If
                Next
                If cols.Count = 0 Then Return 0
                Dim nValues As Integer = cols.Count
                If dstCols.ContainsKey("KeyID") AndAlso Not cols.Contains(dstCols("KeyID")) Then cols.Add(dstCols("KeyID"))
                If dstCols.ContainsKey("IsDeleted") AndAlso Not cols.Contains(dstCols("IsDeleted")) Then cols.Add(dstCols("IsDeleted"))

                Dim names As New List(Of String)
                For k As Integer = 0 To cols.Count - 1
                    names.Add("@p" & k.ToString)
                Next
                Dim sql As String = "INSERT OR IGNORE INTO [" & target & "] ([" & String.Join("], [", cols) & "]) VALUES (" & String.Join(", ", names) & ")"
                Using tx As SQLiteTransaction = dst.BeginTransaction()
                    Using ins As New SQLiteCommand(sql, dst, tx)
                        Do While rdr.Read()
                            ins.Parameters.Clear()
                            For k As Integer = 0 To cols.Count - 1
                                If k < nValues Then
                                    ins.Parameters.AddWithValue(names(k), rdr.GetValue(srcIdx(k)))
                                ElseIf cols(k).ToLower = "keyid" Then
                                    ins.Parameters.AddWithValue(names(k), mData.CreateUniqueID())
                                Else
                                    ins.Parameters.AddWithValue(names(k), "No")
                                End If
                            Next
                            added += ins.ExecuteNonQuery()
                        Loop
                    End Using
                    tx.Commit()
                End Using
            End Using
        End Using
        Return added
    End Function

End Class
