''' <summary>
''' Base of every table object: the table's design strings, its page and field panel at run
''' time, and the reading and saving of its rows.
''' </summary>
Friend MustInherit Class objTbl

#Region "Design"
    Friend _tableName As String = ""
    Friend _fldNames As String = ""
    Friend _fldLabels As String = ""
    Friend _fldTypes As String = ""
    Friend _fldLengths As String = ""
    Friend _fldFormats As String = ""
    Friend _fldRequired As String = ""
    Friend _fldVisible As String = ""
    Friend _fldCalcs As String = ""
    Friend _fldControls As String = ""
    Friend _fldButtons As String = ""
    Friend _fldWidths As String = ""
    Friend _fldSections As String = ""
    Friend _fldGroups As String = ""
    Friend _fldLabelsDef As String = ""
    Friend _fldVisibleDef As String = ""
    Friend _fldRequiredXNH As String = ""
    Friend _navigatorFld As String = ""
    Friend _copyField As String = ""
    Friend _dupCheckFld As String = ""
    Friend _colorFld As String = ""
    Friend _colorFields As String = ""
    Friend _autoNumField As String = ""
    Friend _autoNumStart As Integer = 0
    Friend _column2Field As String = ""
    Friend _restartColumn1Field As String = ""
    Friend _defaultColumnWidth As Integer = 320
    Friend _defaultColumnWidth2 As Integer = 280
    Friend _defSort As String = ""
    Friend _formTitle As String = ""
    Friend _filterFields As String = ""
    Friend _crossLinkFld As String = ""
    Friend _condFmtValueField As String = ""
    Friend _typeAheadFields As String = ""
    Friend _parentTable As String = ""
    Friend _parentKeyFld As String = ""
    Friend _parentNavFld As String = ""
    Friend _childTables As String = ""
    Friend _optionBtns As String = ""
    Friend _optionSheetBtns As String = ""
    Friend _newItemOptions As String = ""
    Friend _altSectionKey As String = ""
    Friend _storageFolderSetting As String = ""
    Friend _storageField As String = ""
    Friend _allowEditWithoutParentKey As Boolean = True
    Friend _autoNumIncrementOnCopy As Boolean = False
    Friend _enableSectionAddButton As Boolean = False
    Friend _allowEnterToTabDown As Boolean = False
    Friend _newTbl As DataTable = Nothing
#End Region

#Region "Run time"
    Friend _cFlds As ctrlFlds = Nothing
    Friend _fPage As Form = Nothing
    Friend _connString As String = ""
    Friend _keyFld As String = "KeyID"
    Friend _userFilter As String = ""
    Friend _isImporting As Boolean = False
    Friend _parentRecordKeyID As String = ""
#End Region

    Friend MustOverride Sub InitializeDesign()
    Friend MustOverride Function ActiveConnection() As String
    Friend MustOverride Sub CloseTableObject()
    Friend MustOverride Sub FillLists(ByRef cFlds As ctrlFlds)
    Friend MustOverride Function ValidateDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean) As Boolean
    Friend MustOverride Function RunToolsOption(ByVal fieldName As String, Optional ByVal buttonText As String = "", Optional ByVal fieldValue As String = "", Optional ByVal ctrlAction As Integer = 0, Optional ByVal currentKeyID As String = "") As Boolean

    ''' <summary>Runs on the parent's object after one of its child rows was saved.</summary>
    Friend Overridable Sub ParentChildRecordSaved(ByVal childTableName As String, ByVal parentKeyID As String)
    End Sub

    ''' <summary>
    ''' Fills the panel's other combos: cbo-as from the drop-down lists kept in System_Lookups,
    ''' cbo and cbo-add from the field's distinct stored values. The fields named in fieldNames
    ''' (already filled by FillLists) are skipped.
    ''' </summary>
    Friend Sub FillListBoxes(ByRef cFlds As ctrlFlds, ByVal fieldNames As ArrayList)
        If cFlds Is Nothing Then Exit Sub
        Dim fNames() As String = _fldNames.Split("|"c)
        Dim fControls() As String = _fldControls.Split("|"c)
        For i As Integer = 0 To Math.Min(fNames.GetUpperBound(0), fControls.GetUpperBound(0))
            Dim fld As String = fNames(i)
            If fieldNames IsNot Nothing AndAlso fieldNames.Contains(fld) Then Continue For
            If cFlds.FindMyControl(fld) Is Nothing Then Continue For
            Try
                Select Case fControls(i)
                    Case "cbo-as"
                        cFlds.FillComboListBox(gBase.SysLookupsCustomSetting(gBase.LKUP_FILLIST, _tableName, fld), fld, True, True)
                    Case "cbo", "cbo-add"
                        cFlds.FillComboListBox(gBase.ReadFieldList(_tableName, fld, mData.FILTER_ACTIVE, "", False, False), fld, True, True)
                End Select
            Catch ex As Exception
                gLogs.WriteToLog(ex, False, fld)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Gives a text field listed in _typeAheadFields the field's stored values as its type-ahead
    ''' list; other fields are left alone.
    ''' </summary>
    Friend Sub TypeAheadFillList(ByVal fieldName As String)
        Try
            If _cFlds Is Nothing OrElse Not ("|" & _typeAheadFields & "|").Contains("|" & fieldName & "|") Then Exit Sub
            Dim txt As TextBox = TryCast(_cFlds.FindMyControl(fieldName), TextBox)
            If txt Is Nothing OrElse txt.Multiline Then Exit Sub
            Dim src As New AutoCompleteStringCollection
            For Each v As Object In gBase.ReadFieldList(_tableName, fieldName, mData.FILTER_ACTIVE, "", False, False)
                src.Add(v.ToString)
            Next
            txt.AutoCompleteCustomSource = src
            txt.AutoCompleteSource = AutoCompleteSource.CustomSource
            txt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, fieldName)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the row from the panel. With dRow Nothing a new row of the design's shape is made,
    ''' holding the stored values of the panel's record (so fields the panel does not show, such
    ''' as images, keep their values); then every field the panel holds is copied in.
    ''' </summary>
    Friend Function ReadRowFromForm(ByRef cFlds As ctrlFlds, ByRef dRow As DataRow) As Boolean
        Try
            If cFlds Is Nothing Then Return False
            If dRow Is Nothing Then
                Dim tbl As DataTable = If(_newTbl IsNot Nothing, _newTbl.Clone, mData.CreateEmptyTable(_fldNames, _fldTypes, _tableName))
                dRow = tbl.NewRow
                tbl.Rows.Add(dRow)
                Dim keyID As String = cFlds.GetFieldValue(_keyFld)
                If keyID.Length > 0 Then
                    Dim stored As DataRow = ReadDataRow(keyID)
                    If stored IsNot Nothing Then
                        For Each col As DataColumn In tbl.Columns
                            If stored.Table.Columns.Contains(col.ColumnName) Then SetColumnValue(dRow, col.ColumnName, stored(col.ColumnName))
                        Next
                    End If
                End If
            End If
            For Each fld As String In _fldNames.Split("|"c)
                If fld.Length > 0 AndAlso dRow.Table.Columns.Contains(fld) AndAlso cFlds.HasField(fld) Then
                    SetColumnValue(dRow, fld, cFlds.GetFieldValue(fld))
                End If
            Next
            For Each kv As KeyValuePair(Of String, Object) In _panelBytes
                If dRow.Table.Columns.Contains(kv.Key) Then SetColumnValue(dRow, kv.Key, kv.Value)
            Next
            Return True
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            Return False
        End Try
    End Function

    ''' <summary>Shows the row on the panel, each field in its format; Nothing clears the panel.</summary>
    Friend Sub ShowRowOnForm(ByRef cFlds As ctrlFlds, ByVal dRow As DataRow)
        Try
            If cFlds Is Nothing Then Exit Sub
            _panelBytes.Clear()
            Dim fNames() As String = _fldNames.Split("|"c)
            Dim fFormats() As String = _fldFormats.Split("|"c)
            Dim fTypes() As String = _fldTypes.Split("|"c)
            For i As Integer = 0 To fNames.GetUpperBound(0)
                Dim fld As String = fNames(i)
                ' Bytes (such as a report layout) stay with the panel, shown or not, until the row is read back.
                If dRow IsNot Nothing AndAlso dRow.Table.Columns.Contains(fld) AndAlso TypeOf dRow(fld) Is Byte() Then _panelBytes(fld) = dRow(fld)
                If fld.Length = 0 OrElse Not cFlds.HasField(fld) Then Continue For
                Dim v As Object = DBNull.Value
                If dRow IsNot Nothing AndAlso dRow.Table.Columns.Contains(fld) Then v = dRow(fld)
                If TypeOf v Is Byte() Then v = "(image)"
                Dim fmt As String = If(i <= fFormats.GetUpperBound(0), fFormats(i), "")
                If fmt <> "n0" AndAlso fmt <> "n2" AndAlso fmt <> "d" Then fmt = ""
                If fmt = "" AndAlso i <= fTypes.GetUpperBound(0) AndAlso fTypes(i).ToUpper = "DATETIME" Then fmt = "d"
                cFlds.SetFieldValue(If(v Is DBNull.Value OrElse v Is Nothing, "", v.ToString), fld, fmt)
            Next
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>The table's rows matching the filter, in the sort order; rowsToRead 0 = all.</summary>
    Friend Function ReadTableData(ByVal reserved As Boolean, ByVal rowsToRead As Integer, ByVal filter As String, ByVal sort As String) As DataTable
        Return gData.ReadDataTable(TableConnection(), "SELECT * FROM " & _tableName, If(filter, ""), _tableName, If(sort, ""), "", "", "", "", rowsToRead, False)
    End Function

    ''' <summary>The stored row with this KeyID; Nothing if there is none.</summary>
    Friend Function ReadDataRow(ByVal keyID As String) As DataRow
        Dim prms As New Dictionary(Of String, Object) From {{"@key", If(keyID, "")}}
        Dim tbl As DataTable = gData.ReadDataTable(TableConnection(), "SELECT * FROM " & _tableName & " WHERE " & _keyFld & " = @key", "", _tableName, "", "", "", "", "", 0, False, prms)
        If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then Return Nothing
        Return tbl.Rows(0)
    End Function

    ''' <summary>
    ''' Validates and writes the row (read from the panel when dRow is Nothing): a new row (or one
    ''' without a key) gets a KeyID and is inserted, others are updated. Then the parent's
    ''' ParentChildRecordSaved runs and the record list reloads. Returns the rows written (0 = not saved).
    ''' </summary>
    Friend Function SaveDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean, ByVal reloadGrid As Boolean) As Integer
        Try
            If dRow Is Nothing AndAlso Not ReadRowFromForm(_cFlds, dRow) Then Return 0
            Dim isNew As Boolean = isNewRecord OrElse dRow(_keyFld).ToString.Length = 0
            If dRow(_keyFld).ToString.Length = 0 Then dRow(_keyFld) = mData.CreateUniqueID()
            Dim hasParentKey As Boolean = _parentTable.Length > 0 AndAlso dRow.Table.Columns.Contains(_parentKeyFld)
            If hasParentKey AndAlso isNew AndAlso dRow(_parentKeyFld).ToString.Length = 0 AndAlso _parentRecordKeyID.Length > 0 Then
                dRow(_parentKeyFld) = _parentRecordKeyID
            End If
            If hasParentKey AndAlso Not _allowEditWithoutParentKey AndAlso dRow(_parentKeyFld).ToString.Length = 0 Then
                If promptUser Then MessageBox.Show("Choose the " & _parentTable.Replace("_", " ") & " record this one belongs to first.", "Save", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return 0
            End If
            If Not ValidateDataRow(dRow, isNew, promptUser) Then Return 0

            Dim fNames() As String = _fldNames.Split("|"c)
            Dim fTypes() As String = _fldTypes.Split("|"c)
            Dim cols As New List(Of String)
            Dim prms As New Dictionary(Of String, Object)
            For i As Integer = 0 To fNames.GetUpperBound(0)
                If fNames(i).Length = 0 OrElse Not dRow.Table.Columns.Contains(fNames(i)) Then Continue For
                Dim v As Object = dRow(fNames(i))
                If i <= fTypes.GetUpperBound(0) AndAlso fTypes(i).ToUpper = "DATETIME" AndAlso IsDate(v) Then
                    v = CDate(v).ToString(gCalcs.DATE_STORE_FORMAT, Globalization.CultureInfo.InvariantCulture)
                End If
                cols.Add(fNames(i))
                prms.Add("@p" & cols.Count, v)
            Next
            Dim sql As String
            If isNew Then
                sql = "INSERT INTO " & _tableName & " ([" & String.Join("], [", cols) & "]) VALUES (" & String.Join(", ", prms.Keys) & ")"
            Else
                Dim sets As New List(Of String)
                For c As Integer = 0 To cols.Count - 1
                    sets.Add("[" & cols(c) & "] = @p" & (c + 1))
                Next
                sql = "UPDATE " & _tableName & " SET " & String.Join(", ", sets) & " WHERE " & _keyFld & " = @key"
                prms.Add("@key", dRow(_keyFld).ToString)
            End If
            Dim saved As Integer = gData.ExecuteUpdateQuery(TableConnection(), sql, promptUser, False, prms)
            If saved <= 0 Then Return 0

            If hasParentKey Then NotifyParent(dRow(_parentKeyFld).ToString)
            If reloadGrid Then LoadNavigator(True, True)
            Return saved
        Catch ex As Exception
            gLogs.WriteToLog(ex, promptUser, "")
            Return 0
        End Try
    End Function

    ''' <summary>Reloads the record list of the table's page.</summary>
    Friend Sub LoadNavigator(ByVal b1 As Boolean, ByVal b2 As Boolean)
        Dim page As fPage = TryCast(_fPage, fPage)
        If page IsNot Nothing AndAlso Not page.IsDisposed Then page.ReloadGrid()
    End Sub

    ''' <summary>Opens the table's page on the record (keyID "" and dRow Nothing = a blank new record).</summary>
    Friend Sub ViewRecord(ByVal keyID As String, ByVal dRow As DataRow)
        Try
            Dim page As fPage = gBase.OpenPageForObject(Me, If(keyID, ""), False)
            If page IsNot Nothing AndAlso dRow IsNot Nothing Then ShowRowOnForm(_cFlds, dRow)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>The connection of the table (kept in _connString).</summary>
    Private Function TableConnection() As String
        _connString = ActiveConnection()
        Return _connString
    End Function

    ''' <summary>
    ''' Writes a value into a row column, converted to the column's type ("" = NULL for non-text).
    ''' Text a number column cannot take stays as the column's error, for ValidateInput to refuse.
    ''' </summary>
    Private Sub SetColumnValue(ByVal dRow As DataRow, ByVal fld As String, ByVal value As Object)
        Dim col As DataColumn = dRow.Table.Columns(fld)
        If value Is Nothing OrElse value Is DBNull.Value Then
            dRow(fld) = DBNull.Value
        ElseIf col.DataType Is GetType(String) OrElse col.DataType Is GetType(Object) Then
            dRow(fld) = value.ToString
        ElseIf col.DataType Is GetType(Byte()) Then
            If TypeOf value Is Byte() Then dRow(fld) = value
        Else
            Dim d As Double
            If Double.TryParse(value.ToString, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, d) Then
                dRow(fld) = Convert.ChangeType(d, col.DataType)
            Else
                dRow(fld) = DBNull.Value
            End If
            dRow.SetColumnError(fld, If(dRow(fld) Is DBNull.Value, value.ToString, ""))
        End If
    End Sub

    ''' <summary>
    ''' Runs ParentChildRecordSaved on the parent table's object when its page shows that parent
    ''' record (the parent recomputes its totals on its own panel).
    ''' </summary>
    Private Sub NotifyParent(ByVal parentKeyID As String)
        Dim parentObj As objTbl = Nothing
        If parentKeyID.Length = 0 OrElse Not gBase._appObjects.TryGetValue(_parentTable, parentObj) Then Exit Sub
        If parentObj._cFlds Is Nothing OrElse parentObj._cFlds.IsDisposed Then Exit Sub
        If parentObj._cFlds.GetFieldValue(parentObj._keyFld) <> parentKeyID Then Exit Sub
        parentObj._connString = parentObj.ActiveConnection()
        parentObj.ParentChildRecordSaved(_tableName, parentKeyID)
    End Sub

    ''' <summary>Marks the record deleted (IsDeleted = 'Yes') and reloads the record list.</summary>
    Friend Function DeleteDataRow(ByVal keyID As String, ByVal showMessages As Boolean) As Boolean
        If String.IsNullOrEmpty(keyID) Then Return False
        Dim prms As New Dictionary(Of String, Object) From {{"@key", keyID}}
        Dim rowsDeleted As Integer = gData.ExecuteUpdateQuery(TableConnection(), "UPDATE " & _tableName & " SET IsDeleted = 'Yes' WHERE " & _keyFld & " = @key", showMessages, False, prms)
        If rowsDeleted > 0 Then LoadNavigator(True, True)
        ' A deleted child row changes the parent's sums too (objAppraisal's item count and total).
        If rowsDeleted > 0 AndAlso _parentTable.Length > 0 Then NotifyParent(gBase.ReadFieldValueByKey(_tableName, _parentKeyFld, keyID, False))
        Return rowsDeleted > 0
    End Function

    ''' <summary>Byte values (attachments) of the record on the panel, by field: ShowRowOnForm keeps them for ReadRowFromForm.</summary>
    Friend _panelBytes As New Dictionary(Of String, Object)

End Class
