Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Field calculations: the tokens of the design strings, evaluated on a row.
''' </summary>
Friend Module gCalcs

    ''' <summary>How dates are stored in the database (text SQLite compares correctly).</summary>
    Friend Const DATE_STORE_FORMAT As String = "yyyy-MM-dd HH:mm:ss"

    ''' <summary>How a [Field] placeholder is filled.</summary>
    Private Enum FillMode
        DisplayText  ' dates as short dates, the rest as text
        RawText      ' the stored text
        SqlText      ' the stored text with single quotes doubled
        Number       ' an invariant number in parentheses, 0 when empty or not numeric
    End Enum

    ''' <summary>
    ''' Replaces every [Field] of the template by that field's value in the row, as text. Dates
    ''' (fieldTypes DATETIME, "d" or "dt", or values stored as yyyy-MM-dd) become short dates.
    ''' fieldTypes may be Nothing; fieldNames Nothing means every column of the row.
    ''' </summary>
    Friend Function ReplaceFieldNamesWithValues(ByVal row As DataRow, ByVal fieldNames() As String, ByVal fieldTypes() As String, ByVal template As String) As String
        Try
            Return FillTemplate(row, fieldNames, fieldTypes, template, FillMode.DisplayText)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, template)
            Return template
        End Try
    End Function

    ''' <summary>The edit timestamp as a number: yyyyMMddHHmmss.</summary>
    Friend Function EditDateNumber() As Double
        Return Double.Parse(Now.ToString("yyyyMMddHHmmss"), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Evaluates each field's calculation (the _fldCalcs entry at its position) on the row, in field
    ''' order, and writes the results into the row. A calculation that fails is logged and skipped.
    ''' </summary>
    Friend Sub ApplyCalculations(ByRef dRow As DataRow, ByVal names() As String, ByVal types() As String, ByVal calcs() As String, ByVal isNewRecord As Boolean)
        For i As Integer = 0 To names.GetUpperBound(0)
            Dim calc As String = If(i <= calcs.GetUpperBound(0), calcs(i).Trim, "")
            If calc.Length = 0 OrElse Not dRow.Table.Columns.Contains(names(i)) Then Continue For
            ' Text a number column could not take (its column error, objTbl.SetColumnValue) is left for ValidateInput to refuse.
            If dRow.GetColumnError(names(i)).Trim.Length > 0 Then Continue For
            Try
                Dim fldType As String = If(i <= types.GetUpperBound(0), types(i).ToUpper, "")
                Dim newVal As Object = EvaluateCalc(dRow, names, types, calc, fldType, isNewRecord, TextOf(dRow(names(i))))
                If newVal IsNot Nothing Then SetRowValue(dRow, names(i), newVal)
            Catch ex As Exception
                gLogs.WriteToLog(ex, False, names(i) & ": " & calc)
            End Try
        Next
    End Sub

    ''' <summary>The value of one calculation; Nothing when the field is to stay as it is.</summary>
    Private Function EvaluateCalc(ByVal dRow As DataRow, ByVal names() As String, ByVal types() As String, ByVal calc As String,
                                  ByVal fldType As String, ByVal isNewRecord As Boolean, ByVal current As String) As Object
        If calc.StartsWith("SELECT ", StringComparison.OrdinalIgnoreCase) Then
            Dim tbl As DataTable = gData.ReadDataTable(mData.CurrentConnectionString, FillTemplate(dRow, names, types, calc, FillMode.SqlText),
                                                       "", "", "", "", "", "", "", 0, False)
            If tbl Is Nothing OrElse Not tbl.Columns.Contains("Results") Then Return Nothing
            Dim res As Object = If(tbl.Rows.Count > 0, tbl.Rows(0)("Results"), DBNull.Value)
            If res Is DBNull.Value Then Return If(fldType = "INT" OrElse fldType = "NUMERIC", CObj(0), "")
            Return res
        End If
        If Not calc.StartsWith("@") Then
            If calc.Contains("[") Then Return FillTemplate(dRow, names, types, calc, FillMode.DisplayText)
            Return Nothing
        End If

        Dim token As String = calc.ToUpper
        Dim arg As String = ""
        Dim open As Integer = calc.IndexOf("(")
        If open > 0 AndAlso calc.EndsWith(")") Then
            token = calc.Substring(0, open).Trim.ToUpper
            arg = calc.Substring(open + 1, calc.Length - open - 2)
        End If
        Select Case token
            Case "@DEFAULT"
                If isNewRecord AndAlso current.Length = 0 Then Return arg
            Case "@EDITOR"
                Return gBase.UserName
            Case "@EDITDATENUM"
                Return EditDateNumber()
            Case "@TODAY"
                If current.Length = 0 Then Return Date.Today.ToString(DATE_STORE_FORMAT, CultureInfo.InvariantCulture)
            Case "@MONTHTEXT", "@YEAR"
                Dim dt As String = FillTemplate(dRow, names, types, arg, FillMode.RawText).Trim
                If Not IsDate(dt) Then Return ""
                Return If(token = "@YEAR", CDate(dt).Year.ToString, MonthName(CDate(dt).Month))
            Case "@IF"
                Dim parts() As String = arg.Split("!"c)
                Dim result As String = If(ConditionIsTrue(dRow, names, types, parts(0)), If(parts.Length > 1, parts(1), ""), If(parts.Length > 2, parts(2), ""))
                Return FillTemplate(dRow, names, types, result, FillMode.DisplayText).Trim
            Case "@NUMBER2"
                Dim expr As String = FillTemplate(dRow, names, types, arg, FillMode.Number)
                Return CDbl(Math.Round(CDec(New DataTable().Compute(expr, "")), 2, MidpointRounding.AwayFromZero))
            Case "@TEXT"
                ' Empty parts drop their separators: "York,  , " gives "York", "Kim Ward - " gives "Kim Ward".
                Dim txt As String = Regex.Replace(FillTemplate(dRow, names, types, arg, FillMode.DisplayText), ",[ ,]*,", ",")
                Return Regex.Replace(Regex.Replace(txt, " {2,}", " "), "^(\s|,|-\s)+|(\s|,|\s-)+$", "")
            Case "@LEFTDASH"
                Dim txt As String = FillTemplate(dRow, names, types, arg, FillMode.DisplayText)
                Dim dash As Integer = txt.IndexOf(" - ")
                If dash < 0 Then dash = txt.IndexOf("-")
                Return If(dash < 0, txt, txt.Substring(0, dash)).Trim
            Case Else
                gLogs.WriteErrorLog("Unknown calculation: " & calc)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' An @IF condition: two operands ([Field] or 'text' or a number) joined by =, &lt;&gt;, &lt;, &gt;,
    ''' &lt;= or &gt;=; numbers compare as numbers, text without case. No operator: true when not empty.
    ''' </summary>
    Private Function ConditionIsTrue(ByVal dRow As DataRow, ByVal names() As String, ByVal types() As String, ByVal cond As String) As Boolean
        For Each op As String In New String() {"<>", ">=", "<=", "=", ">", "<"}
            Dim idx As Integer = cond.IndexOf(op)
            If idx < 0 Then Continue For
            Dim l As String = Operand(dRow, names, types, cond.Substring(0, idx))
            Dim r As String = Operand(dRow, names, types, cond.Substring(idx + op.Length))
            Dim cmp As Integer
            If l.Length > 0 AndAlso r.Length > 0 AndAlso IsNumeric(l) AndAlso IsNumeric(r) Then
                cmp = CDbl(l).CompareTo(CDbl(r))
            Else
                cmp = String.Compare(l, r, StringComparison.OrdinalIgnoreCase)
            End If
            Select Case op
                Case "<>" : Return cmp <> 0
                Case ">=" : Return cmp >= 0
                Case "<=" : Return cmp <= 0
                Case "=" : Return cmp = 0
                Case ">" : Return cmp > 0
                Case Else : Return cmp < 0
            End Select
        Next
        Return Operand(dRow, names, types, cond).Length > 0
    End Function

    Private Function Operand(ByVal dRow As DataRow, ByVal names() As String, ByVal types() As String, ByVal text As String) As String
        text = text.Trim
        If text.Length >= 2 AndAlso text.StartsWith("'") AndAlso text.EndsWith("'") Then Return text.Substring(1, text.Length - 2)
        Return FillTemplate(dRow, names, types, text, FillMode.RawText).Trim
    End Function

    ''' <summary>Replaces the [Field] placeholders of the template by the row's values in the given mode.</summary>
    Private Function FillTemplate(ByVal row As DataRow, ByVal names() As String, ByVal types() As String, ByVal template As String, ByVal mode As FillMode) As String
        If row Is Nothing OrElse String.IsNullOrEmpty(template) OrElse Not template.Contains("[") Then Return If(template, "")
        If names Is Nothing Then
            ReDim names(row.Table.Columns.Count - 1)
            For c As Integer = 0 To names.GetUpperBound(0)
                names(c) = row.Table.Columns(c).ColumnName
            Next
        End If
        Dim result As String = template
        For i As Integer = 0 To names.GetUpperBound(0)
            If String.IsNullOrEmpty(names(i)) OrElse Not row.Table.Columns.Contains(names(i)) Then Continue For
            Dim placeholder As String = "[" & names(i) & "]"
            If result.IndexOf(placeholder, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
            Dim fldType As String = If(types IsNot Nothing AndAlso i <= types.GetUpperBound(0), types(i), "")
            Dim v As Object = row(names(i))
            Dim txt As String = TextOf(v)
            Select Case mode
                Case FillMode.DisplayText
                    If TypeOf v Is Date Then
                        txt = CDate(v).ToShortDateString
                    ElseIf IsDate(txt) AndAlso (IsStoredDate(txt) OrElse "|DATETIME|d|dt|".Contains("|" & fldType & "|")) Then
                        txt = CDate(txt).ToShortDateString
                    End If
                Case FillMode.SqlText
                    txt = txt.Replace("'", "''")
                Case FillMode.Number
                    txt = "(" & If(txt.Trim.Length > 0 AndAlso IsNumeric(txt), CDbl(txt), 0.0).ToString("0.0###########", CultureInfo.InvariantCulture) & ")"
            End Select
            result = Regex.Replace(result, Regex.Escape(placeholder), Function(m) txt, RegexOptions.IgnoreCase)
        Next
        Return result
    End Function

    Private Function IsStoredDate(ByVal s As String) As Boolean
        Dim d As Date
        Return Date.TryParseExact(s, New String() {DATE_STORE_FORMAT, "yyyy-MM-dd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
    End Function

    Private Function TextOf(ByVal v As Object) As String
        If v Is Nothing OrElse v Is DBNull.Value Then Return ""
        Return v.ToString
    End Function

    ''' <summary>Writes a value into the row, converted to the column's type ("" into a number column is NULL).</summary>
    Private Sub SetRowValue(ByRef dRow As DataRow, ByVal name As String, ByVal value As Object)
        Dim col As DataColumn = dRow.Table.Columns(name)
        If col.DataType Is GetType(String) OrElse col.DataType Is GetType(Object) Then
            dRow(name) = value.ToString
        ElseIf value.ToString.Trim.Length = 0 Then
            dRow(name) = DBNull.Value
        ElseIf IsNumeric(value) Then
            dRow(name) = Convert.ChangeType(CDbl(value), col.DataType)
        End If
    End Sub

End Module
