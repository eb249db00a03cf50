''' <summary>
''' Text helpers: measuring, formatting and cleaning strings.
''' </summary>
Friend Module gText

    Friend Function MeasureTextLength(ByVal text As String, ByVal font As Font) As Integer
        Return TextRenderer.MeasureText(If(text, ""), font).Width
    End Function

    Friend Function ReadFontNames() As ArrayList
        Dim names As New ArrayList
        For Each ff As FontFamily In FontFamily.Families
            names.Add(ff.Name)
        Next
        Return names
    End Function

    ''' <summary>
    ''' Inclusive at both ends, each number as text: 1 and 3 give "1", "2", "3"; a first greater
    ''' than last gives an empty list.
    ''' </summary>
    Friend Function GenerateItemNoList(ByVal first As Integer, ByVal last As Integer) As ArrayList
        Dim items As New ArrayList
        For i As Integer = first To last
            items.Add(i.ToString)
        Next
        Return items
    End Function

    Friend Function CleanupFileName(ByVal s As String) As String
        Dim result As String = If(s, "")
        ' The platform's invalid file-name characters and the listed ones each become an
        ' underscore, then the ends are trimmed: "a/b:c " gives "a_b_c", and Nothing gives "".
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c})
            result = result.Replace(c, "_"c)
        Next
        Return result.Trim
    End Function

    Friend Function CleanupTableName(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder
        ' The ends are trimmed first so they don't turn into underscores; each remaining character
        ' that is not a letter or digit becomes one: " My Table-1 " gives "My_Table_1".
        For Each c As Char In If(s, "").Trim
            sb.Append(If(Char.IsLetterOrDigit(c), c, "_"c))
        Next
        Return sb.ToString
    End Function

    ''' <summary>Formats a value by type code: "d" date, "dt" date and time, "n0"/"n2" numbers, "" as is.</summary>
    Friend Function FormatDisplayText(ByVal value As String, ByVal fmtCode As String) As String
        If String.IsNullOrEmpty(value) Then Return ""
        Select Case fmtCode
            Case "d"
                If IsDate(value) Then Return CDate(value).ToShortDateString
            Case "dt"
                If IsDate(value) Then Return CDate(value).ToString("g")
            Case "n0", "n2"
                ' The digit after "n" is the count of decimals: "1234.5" with "n2" gives 1,234.50
                ' with an English culture's separators.
                If IsNumeric(value) Then Return FormatNumber(CDbl(value), CInt(fmtCode.Substring(1)))
        End Select
        ' Text that fails the date or number check comes back unchanged, as does any unknown code.
        Return value
    End Function

End Module
