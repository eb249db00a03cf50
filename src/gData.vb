Imports System.Data.SQLite

''' <summary>
''' Runs SQL against the open database (SQLite here).
''' </summary>
Friend Module gData

    ''' <summary>
    ''' Runs a SELECT and returns its rows; Nothing on failure. A filter and a sort are applied
    ''' around the query, and rowsToRead above 0 limits the rows read.
    ''' </summary>
    Friend Function ReadDataTable(ByVal connStr As String, ByVal sql As String, Optional ByVal filter As String = "",
                                  Optional ByVal tableName As String = "", Optional ByVal sort As String = "",
                                  Optional ByVal reserved6 As String = "", Optional ByVal reserved7 As String = "",
                                  Optional ByVal reserved8 As String = "", Optional ByVal reserved9 As String = "",
                                  Optional ByVal rowsToRead As Integer = 0, Optional ByVal showMessages As Boolean = False,
                                  Optional ByVal parameters As Dictionary(Of String, Object) = Nothing) As DataTable
        Try
            Dim query As String = sql
            ' The caller's SELECT becomes a subquery, so the filter, sort and limit apply to its
            ' result without parsing it. For example, filter "Age > 30" with rowsToRead 10 gives
            ' SELECT * FROM (sql) AS qry WHERE Age > 30 LIMIT 10. With none of the three, the sql
            ' runs exactly as given.
            If filter.Length > 0 OrElse sort.Length > 0 OrElse rowsToRead > 0 Then
                query = "SELECT * FROM (" & sql & ") AS qry"
                If filter.Length > 0 Then query &= " WHERE " & filter
                If sort.Length > 0 Then query &= " ORDER BY " & sort
                If rowsToRead > 0 Then query &= " LIMIT " & rowsToRead.ToString
            End If
            ' Each call opens and disposes its own connection, so no connection is kept or shared
            ' between calls.
            Using cn As New SQLiteConnection(connStr)
                cn.Open()
                Using cmd As New SQLiteCommand(query, cn)
                    ' Parameter names must match the placeholders written in the query text,
                    ' because the dictionary keys are bound exactly as they are given.
                    AddParameters(cmd, parameters)
                    Dim tbl As New DataTable(If(tableName.Length > 0, tableName, "Results"))
                    Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                        ' Columns are loaded as text-free values, so a column's type follows its stored values.
                        For i As Integer = 0 To rdr.FieldCount - 1
                            Dim colName As String = rdr.GetName(i)
                            Dim n As Integer = 1
                            ' Duplicate names, such as two "Name" columns from a join, get a
                            ' counter appended. The second becomes "Name1" and the third "Name2",
                            ' because the counter restarts at 1 for each column and climbs past
                            ' names already taken.
                            Do While tbl.Columns.Contains(colName)
                                colName = rdr.GetName(i) & n.ToString : n += 1
                            Loop
                            ' Every column starts as Object so that any stored value fits.
                            ' TypedTable then picks the real type once all rows are known.
                            tbl.Columns.Add(colName, GetType(Object))
                        Next
                        Do While rdr.Read()
                            ' GetValues fills the array in reader column order, which is the same
                            ' order the columns were added above.
                            Dim vals(rdr.FieldCount - 1) As Object
                            rdr.GetValues(vals)
                            tbl.Rows.Add(vals)
                        Loop
                    End Using
                    Return TypedTable(tbl)
                End Using
            End Using
        Catch ex As Exception
            ' Any failure is logged with the caller's sql rather than the wrapped query, and
            ' Nothing is returned. This covers opening, a SQL error or typing, so callers must
            ' test for Nothing before using the table.
            gLogs.WriteToLog(ex, showMessages, sql)
            Return Nothing
        End Try
    End Function

    ''' <summary>Gives each column the one .NET type its values share (String when they differ).</summary>
    Private Function TypedTable(ByVal tbl As DataTable) As DataTable
        ' Clone copies the columns without rows. A DataColumn's DataType can only be changed while
        ' the column holds no data.
        Dim result As DataTable = tbl.Clone
        For Each col As DataColumn In result.Columns
            Dim colType As Type = Nothing
            ' The first non-null value sets the type. A mix of numeric types widens to Double, and
            ' any other mix falls back to String. For example, Long 3 with Double 2.5 gives
            ' Double, while Long 3 with "abc" gives String.
            For Each rw As DataRow In tbl.Rows
                Dim v As Object = rw(col.Ordinal)
                If v Is DBNull.Value OrElse v Is Nothing Then Continue For
                If colType Is Nothing Then
                    colType = v.GetType
                ElseIf colType IsNot v.GetType Then
                    If IsNumericType(colType) AndAlso IsNumericType(v.GetType) Then
                        colType = GetType(Double)
                    Else
                        colType = GetType(String)
                    End If
                End If
            Next
            ' A column with no rows or only nulls becomes String.
            col.DataType = If(colType, GetType(String))
        Next
        For Each rw As DataRow In tbl.Rows
            ' The copied values take the new column types as the rows are added.
            result.Rows.Add(rw.ItemArray)
        Next
        ' AcceptChanges leaves every row Unchanged instead of Added, so the returned table carries
        ' no pending edits.
        result.AcceptChanges()
        Return result
    End Function

    Private Function IsNumericType(ByVal t As Type) As Boolean
        ' Only these five types count as numeric. A Long mixed with any other type, for example a
        ' Short, therefore makes the column String.
        Return t Is GetType(Long) OrElse t Is GetType(Integer) OrElse t Is GetType(Double) OrElse t Is GetType(Decimal) OrElse t Is GetType(Single)
    End Function

    ''' <summary>Runs an INSERT, UPDATE, DELETE or CREATE statement; returns the rows changed, -1 on failure.</summary>
    Friend Function ExecuteUpdateQuery(ByVal connStr As String, ByVal sql As String, Optional ByVal showMessages As Boolean = False,
                                       Optional ByVal reserved As Boolean = False,
                                       Optional ByVal parameters As Dictionary(Of String, Object) = Nothing) As Integer
        Try
            Using cn As New SQLiteConnection(connStr)
                cn.Open()
                Using cmd As New SQLiteCommand(sql, cn)
                    AddParameters(cmd, parameters)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            gLogs.WriteToLog(ex, showMessages, sql)
            Return -1
        End Try
    End Function

    Private Sub AddParameters(ByVal cmd As SQLiteCommand, ByVal parameters As Dictionary(Of String, Object))
        If parameters Is Nothing Then Exit Sub
        For Each kv As KeyValuePair(Of String, Object) In parameters
            ' A Nothing value is sent as DBNull.Value, so the parameter binds as SQL NULL.
            cmd.Parameters.AddWithValue(kv.Key, If(kv.Value, DBNull.Value))
        Next
    End Sub

End Module
