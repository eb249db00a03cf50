''' <summary>
''' Design definition for the System_Lookups table: one row per Lookup_Type + Table_Name +
''' Field_Name. Lookup_Type "FILLIST" rows hold a field's drop-down list (the items joined by
''' vbLf in Lookup_Values); "CUSTOMOPTS" rows hold the form editor's custom labels and visibility.
''' </summary>
Class objSysLookups
    Inherits objTbl

    ''' <summary>
    ''' InitializeDesign copies this into _tableName, and every query objTbl builds uses it as the
    ''' table name, so it must match the stored table.
    ''' </summary>
    Private _tableNameEx As String = "System_Lookups"
    ''' <summary>
    ''' Every pipe list here is read by position against this one, so each must hold exactly 11
    ''' entries.
    ''' </summary>
    Private _fldNamesEx As String = "KeyID|IsActive|IsDeleted|IsEdited|Editor|EditDate|Lookup_Type|Table_Name|Field_Name|Dependency_List|Lookup_Values"
    ''' <summary>
    ''' These are the design labels. With custom options on, InitializeDesign may replace the
    ''' working labels, while _fldLabelsDef keeps this original.
    ''' </summary>
    Private _fldLabelsEx As String = "System Key|Record Is Active|Marked for Deletion|Is Edited|Last Editor|Last Edited On|Lookup Type|Table Name|Field Name|Depends On|List Values"
    ''' <summary>
    ''' EditDate is NUMERIC, not DATETIME. ShowRowOnForm sets the "d" format only for DATETIME
    ''' fields, and SaveDataRow converts only DATETIME values to the stored date format, so EditDate
    ''' gets neither.
    ''' </summary>
    Private _fldTypesEx As String = "VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|NUMERIC|VARCHAR|VARCHAR|VARCHAR|TEXT|TEXT"
    ''' <summary>
    ''' The lengths pair with the types above. The 0 entries sit on the NUMERIC and TEXT fields.
    ''' </summary>
    Private _fldLengthsEx As String = "100|4|4|4|50|0|30|100|100|0|0"
    ''' <summary>
    ''' ShowRowOnForm keeps only the n0, n2 and d formats, so "sys" and "nogrid" reach the panel as
    ''' no format.
    ''' </summary>
    Private _fldFormatsEx As String = "sys|sys|sys|sys|sys|sys|||||nogrid"
    ''' <summary>
    ''' "x" marks Lookup_Type, Table_Name and Field_Name as required. ValidateInput receives this
    ''' list through _fldRequired.
    ''' </summary>
    Private _fldRequiredEx As String = "||||||x|x|x||"
    ''' <summary>
    ''' KeyID, IsEdited, Editor and EditDate carry no visibility mark.
    ''' </summary>
    Private _fldVisibleEx As String = "|x|x||||x|x|x|x|x"
    ''' <summary>
    ''' By position, a new record is active, not deleted, edited and of type FILLIST, and it gets
    ''' the editor and an edit-date number.
    ''' </summary>
    Private _fldCalcsEx As String = "|@DEFAULT(Yes)|@DEFAULT(No)|@DEFAULT(Yes)|@EDITOR|@EDITDATENUM|@DEFAULT(FILLIST)||||"
    ''' <summary>
    ''' FillListBoxes fills cbo and cbo-add combos from stored values. FillLists names Lookup_Type
    ''' and Table_Name as already filled, so only Field_Name (cbo-add) takes its list from the
    ''' stored rows.
    ''' </summary>
    Private _fldControlsEx As String = "txt|chktxt|chktxt|txt|txt|txt|cbo|cbo|cbo-add|txt|txt-mmm"
    ''' <summary>
    ''' Ten pipes give the eleven empty entries the field list needs.
    ''' </summary>
    Private _fldButtonsEx As String = "||||||||||"
    ''' <summary>
    ''' EditDate's width factor is half of every other field's.
    ''' </summary>
    Private _fldWidthsEx As String = "1|1|1|1|1|0.5|1|1|1|1|1"
    Private _fldGroupsEx As String = "||||||||||"
    Private _fldSectionsEx As String = "||||||||||"
    Private _column2FieldEx As String = ""
    Private _restartColumn1FieldEx As String = ""
    ''' <summary>
    ''' The two default column widths are handed on to _defaultColumnWidth and _defaultColumnWidth2,
    ''' and they equal the base class's defaults.
    ''' </summary>
    Private _defaultColumnWidthEx As Integer = 320
    Private _defaultColumnWidthEx2 As Integer = 280
    Private _navigatorFldEx As String = "Field_Name"
    Private _copyFieldEx As String = "Field_Name"
    ''' <summary>
    ''' A field name alone is no key (two tables may share one), so no duplicate check here.
    ''' </summary>
    Private _dupCheckFldEx As String = ""
    Private _colorFldEx As String = "Table_Name"
    Private _colorFieldsEx As String = "IsActive|Lookup_Type|Table_Name"
    Private _autoNumFieldEx As String = ""
    Private _autoNumStartEx As Integer = 0
    Private _crossLinkFldEx As String = ""
    Private _condFmtValueFieldEX As String = ""
    ''' <summary>
    ''' Rows sort by type, then table, then field, so the FILLIST and CUSTOMOPTS rows of each kind
    ''' sit together, grouped by table.
    ''' </summary>
    Private _defSortEx As String = "Lookup_Type ASC, Table_Name ASC, Field_Name ASC"
    Private _formTitleEx As String = "Custom Lists"
    Private _filterFieldsEx As String = "IsActive|Lookup_Type|Table_Name|Field_Name"
    ''' <summary>
    ''' This stays empty, so for a named field TypeAheadFillList finds no match in "||" and leaves
    ''' every text box without a type-ahead list.
    ''' </summary>
    Private _typeAheadFieldsEx As String = ""
    Private _storageFolderSettingEx As String = ""
    Private _storageFieldEx As String = ""
    ''' <summary>
    ''' It is Friend so the caller can turn custom options on before InitializeDesign reads it.
    ''' False keeps the design labels and visibility.
    ''' </summary>
    Friend _usingCustomOptions As Boolean = False
    Private _autoNumIncrementOnCopyEx As Boolean = False
    Private _allowEnterToTabDownEx As Boolean = False
    Private _enableSectionAddButtonEX As Boolean = False
    Private _parentTableEx As String = ""
    Private _parentKeyFldEx As String = ""
    Private _parentNavFldEx As String = ""
    Private _childTablesEx As String = ""
    Private _optionBtnsEx As String = ""
    ''' <summary>
    ''' Field initializers run in declaration order, so this copies the value _optionBtnsEx already
    ''' holds, which is "".
    ''' </summary>
    Private _optionSheetBtnsEx As String = _optionBtnsEx
    Private _newItemOptionsEx As String = ""

    ''' <summary>
    ''' Copies each design string into the base fields that the rest of objTbl reads.
    ''' ValidateDataRow and FillListBoxes read only those base fields, so they see empty lists until
    ''' this has run.
    ''' </summary>
    Friend Overrides Sub InitializeDesign()
        Try
            Me._allowEditWithoutParentKey = True
            Me._autoNumIncrementOnCopy = _autoNumIncrementOnCopyEx
            Me._enableSectionAddButton = _enableSectionAddButtonEX
            ' The Def copies keep the untouched design labels and visibility before custom options
            ' may change the working ones.
            Me._fldLabelsDef = Me._fldLabelsEx
            Me._fldVisibleDef = Me._fldVisibleEx
            Me._fldRequiredXNH = Me._fldRequiredEx

            Dim labels As String = _fldLabelsEx
            Dim visible As String = _fldVisibleEx

            If Me._usingCustomOptions = True Then
                ' This drops any "nh" markers from the working required list, while
                ' _fldRequiredXNH keeps them. This list holds none, so both branches give the same
                ' value.
                Me._fldRequired = Me._fldRequiredEx.Replace("nh", "")
                ' labels and visible start as the design strings and are passed along with the
                ' field and table names. Whatever they hold afterwards becomes _fldLabels and
                ' _fldVisible.
                gBase.ReadCustomOptions(labels, visible, Me._fldNamesEx, Me._tableNameEx, "")
            Else
                Me._fldRequired = Me._fldRequiredEx
            End If

            Me._fldLabels = labels
            Me._fldVisible = visible
            Me._tableName = _tableNameEx
            Me._fldNames = _fldNamesEx
            Me._fldTypes = _fldTypesEx
            Me._fldLengths = _fldLengthsEx
            Me._fldFormats = _fldFormatsEx
            Me._fldCalcs = _fldCalcsEx
            Me._fldControls = _fldControlsEx
            Me._fldButtons = _fldButtonsEx
            Me._fldWidths = _fldWidthsEx
            Me._fldGroups = _fldGroupsEx
            Me._fldSections = _fldSectionsEx
            Me._navigatorFld = _navigatorFldEx
            Me._copyField = _copyFieldEx
            Me._dupCheckFld = _dupCheckFldEx
            Me._colorFld = _colorFldEx
            Me._colorFields = _colorFieldsEx
            Me._autoNumField = _autoNumFieldEx
            Me._autoNumStart = _autoNumStartEx
            Me._column2Field = _column2FieldEx
            Me._defSort = _defSortEx
            Me._formTitle = _formTitleEx
            Me._defaultColumnWidth = _defaultColumnWidthEx
            Me._defaultColumnWidth2 = _defaultColumnWidthEx2
            Me._filterFields = _filterFieldsEx
            Me._crossLinkFld = _crossLinkFldEx
            Me._parentTable = _parentTableEx
            Me._parentKeyFld = _parentKeyFldEx
            Me._parentNavFld = _parentNavFldEx
            Me._childTables = _childTablesEx
            Me._optionBtns = _optionBtnsEx
            Me._optionSheetBtns = _optionSheetBtnsEx
            Me._newItemOptions = _newItemOptionsEx
            Me._altSectionKey = ""
            Me._allowEnterToTabDown = _allowEnterToTabDownEx
            Me._storageFolderSetting = _storageFolderSettingEx
            Me._storageField = _storageFieldEx
            Me._typeAheadFields = _typeAheadFieldsEx
            Me._condFmtValueField = _condFmtValueFieldEX
            Me._restartColumn1Field = _restartColumn1FieldEx

            ' The empty table is built only while _newTbl is Nothing and is then kept.
            ' ReadRowFromForm clones it for each new row.
            If _newTbl Is Nothing Then
                Me._newTbl = mData.CreateEmptyTable(Me._fldNames, Me._fldTypes, Me._tableName, False)
            End If
        Catch ex As Exception
            ' An exception stops the copying at that point, so the base fields after it keep their
            ' earlier values.
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' TableConnection calls this before every query, so the table always follows mData's current
    ''' connection.
    ''' </summary>
    Friend Overrides Function ActiveConnection() As String
        Return mData.CurrentConnectionString
    End Function

    Friend Overrides Sub CloseTableObject()
        On Error Resume Next
    End Sub

    Friend Overrides Sub FillLists(ByRef cFlds As ctrlFlds)
        Dim labelList As New ArrayList
        Try
            ' The two lookup types, and the tables of the open database.
            cFlds.FillComboListBox(New String() {gBase.LKUP_FILLIST, gBase.LKUP_CUSTOMOPTS}, "Lookup_Type", True, True)
            labelList.Add("Lookup_Type")
            ' AppAllTables returns one pipe-joined string, which is split here into the combo's
            ' items.
            cFlds.FillComboListBox(gBase.AppAllTables(False).Split("|"c), "Table_Name", True, True)
            labelList.Add("Table_Name")
            ' The two names in labelList make FillListBoxes skip the two combos just filled.
            FillListBoxes(cFlds, labelList)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            labelList.Clear()
            labelList = Nothing
        End Try
    End Sub

    Friend Overrides Function RunToolsOption(ByVal fieldName As String, _
                          Optional ByVal buttonText As String = "", _
                          Optional ByVal fieldValue As String = "", _
                          Optional ByVal ctrlAction As Integer = 0, _
                          Optional ByVal currentKeyID As String = "") As Boolean
        ' _fldButtonsEx holds no buttons, so every call answers False.
        Return False
    End Function

    Friend Overrides Function ValidateDataRow(ByRef dRow As DataRow, _
                                    ByVal isNewRecord As Boolean, _
                                    ByVal promptUser As Boolean) As Boolean
        Dim ret As Boolean = False
        Try
            ' This check uses the base fields set by InitializeDesign, including the required list
            ' chosen there, not the Ex strings.
            ret = gBase.ValidateInput(dRow, _fldNames, _fldTypes, _fldLabels, _fldFormats, _
                                      _fldLengths, _fldRequired, _fldCalcs, _fldControls, _
                                      isNewRecord, promptUser)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            ' Any exception counts as a failed check, so SaveDataRow writes nothing and returns 0.
            ret = False
        End Try
        Return ret
    End Function
End Class
