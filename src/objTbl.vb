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

    Friend Sub FillListBoxes(ByRef cFlds As ctrlFlds, ByVal fieldNames As ArrayList)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Sub TypeAheadFillList(ByVal fieldName As String)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Function ReadRowFromForm(ByRef cFlds As ctrlFlds, ByRef dRow As DataRow) As Boolean
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Sub ShowRowOnForm(ByRef cFlds As ctrlFlds, ByVal dRow As DataRow)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Function ReadTableData(ByVal reserved As Boolean, ByVal rowsToRead As Integer, ByVal filter As String, ByVal sort As String) As DataTable
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Function ReadDataRow(ByVal keyID As String) As DataRow
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Function SaveDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean, ByVal reloadGrid As Boolean) As Integer
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Sub LoadNavigator(ByVal b1 As Boolean, ByVal b2 As Boolean)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Sub ViewRecord(ByVal keyID As String, ByVal dRow As DataRow)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

End Class
