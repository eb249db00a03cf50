' Defines the appraisal-items table as parallel pipe-delimited design strings, one slot per field,
' and copies them into the working members inherited from objTbl when InitializeDesign runs. The
' other methods read only those working copies. FillLists refreshes combo lists for visible
' fields. RunToolsOption resolves and refreshes the parent Appraisals_ID navigator.
' ValidateDataRow hands every definition to a shared validator. InitializeDesign must run first,
' because the other methods split _fldNames, _fldControls and _fldVisible and index them together
' by position.
#Region "Imports statements"
Imports System.Data.OleDb

#End Region

''' <summary>
''' Each private Ex member below is a design value that InitializeDesign copies into the matching
''' working member of objTbl; keep every pipe string aligned to the field list.
''' </summary>
Class objAppraisalItems
    Inherits objTbl

#Region "Member Declarations"

    '----------------------------------------------------------------
    'THE FOLLOWING DEFINITIONS ARE USED IN DESIGN MODE
    '----------------------------------------------------------------
    Private _tableNameEx As String = "Appraisal_Items"
    ''' <summary>
    ''' Twenty fields, indexes 0 to 19. This order fixes the slot positions in every other pipe
    ''' string, so adding or moving a field means editing each string at the same index. Example:
    ''' Appraisals_ID is slot 6, so slot 6 of the controls string, "cbo-refresh-", is its control.
    ''' </summary>
    Private _fldNamesEx As String = "KeyID|IsActive|IsDeleted|IsEdited|Editor|EditDate|Appraisals_ID|Item_No|Item_Unit|Item_Type|Item_Condition|Item_Quantity|Item_Name|Item_Description|Item_Value|Item_Comments|Image_1|Image_2|Appraisals_KeyID|Appraisal_Items_ID"
    ''' <summary>
    ''' Slot 12 (Item_Name) has an empty label, and slot 11 (Item_Quantity) carries the caption
    ''' "Quantity / Name".
    ''' </summary>
    Private _fldLabelsEx As String = "System Key|Record Is Active|Marked for Deletion|Is Edited|Last Editor|Last Edited On|Appraisal|Item No.|Unit of Measure|Item Type|Item Condition|Quantity / Name||Description|Appraised Value|Comments|Image (1)|Image (2)|Appraisal Key|Appraisal Items_ID"
    ''' <summary>
    ''' The NUMERIC, INT, TEXT and IMAGE slots all get a length of 0 in the next string; only the
    ''' VARCHAR fields have a nonzero length.
    ''' </summary>
    Private _fldTypesEx As String = "VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|NUMERIC|VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|INT|VARCHAR|TEXT|NUMERIC|TEXT|IMAGE|IMAGE|VARCHAR|VARCHAR"
    Private _fldLengthsEx As String = "100|4|4|4|50|0|255|20|50|100|100|0|100|0|0|0|0|0|50|255"
    ' "sys" = system field, "nogrid" = do not show field in typical grid
    Private _fldFormatsEx As String = "sys|sys|sys|sys|sys|sys|nogrid|||||n0||nogrid|n2||nogrid|nogrid||"
    ''' <summary>
    ''' Marks "xnh" on Appraisals_ID, Item_No, Item_Quantity and Item_Name. InitializeDesign keeps
    ''' this raw string in _fldRequiredXNH and, when custom options are on, strips "nh" so those
    ''' slots become "x".
    ''' </summary>
    Private _fldRequiredEx As String = "||||||xnh|xnh||||xnh|xnh|||||||"
    ''' <summary>
    ''' Slots 0, 3, 4, 5, 18 and 19 are blank, so KeyID, IsEdited, Editor, EditDate,
    ''' Appraisals_KeyID and Appraisal_Items_ID are not visible, and FillLists skips them.
    ''' </summary>
    Private _fldVisibleEx As String = "|x|x||||x|x|x|x|x|x|x|x|x|x|x|x||"
    Private _fldCalcsEx As String = "|@DEFAULT(Yes)|@DEFAULT(No)|@DEFAULT(Yes)|@EDITOR|@EDITDATENUM||||||@DEFAULT(1)||||||||[Item_No] - [Item_Name]"
    ''' <summary>
    ''' Only slot 6 (Appraisals_ID) uses "cbo-refresh-", so it is the one control FillLists
    ''' refreshes. "txt-mm" sits on the two TEXT fields, Item_Description and Item_Comments.
    ''' </summary>
    Private _fldControlsEx As String = "txt|chktxt|chktxt|txt|txt|txt|cbo-refresh-|cbo-add|cbo-as|cbo-as|cbo-as|txt|txt|txt-mm|txt|txt-mm|txt|txt|txt|txt"
    Private _fldButtonsEx As String = "|||||||||||||||||||"
    '1=width single, 0.5 = 1/2 width, 1.8 = 180% width
    Private _fldWidthsEx As String = "1|1|1|1|1|0.5|1|0.5|0.5|0.5|0.5|1.2|1.8|1|0.5|1|1|1|1|1"
    '1+ = start group 1, +1 = end group1, g+1 = start 2nd group
    Private _fldGroupsEx As String = "|1+||||||||||+1||||||||"
    Private _fldSectionsEx As String = "|||||||||||||||||||"
    Private _column2FieldEx As String = "Image_1"
    ''' <summary> restart the 1st column on this field (optional) </summary>
    Private _restartColumn1FieldEx As String = ""
    ''' <summary>default width (based on DPI scaling = 125%)</summary>
    Private _defaultColumnWidthEx As Integer = 340
    ''' <summary> default column 2 width (based on DPI scaling = 125%)</summary>
    Private _defaultColumnWidthEx2 As Integer = 320
    'NOTE: nav field must be included in fldNames array
    Private _navigatorFldEx As String = _tableNameEx & "_ID"
    'NOTE: must be a text field OR leave as "".  Default = keyID
    Private _copyFieldEx As String = "Item_Name"
    'NOTE: do NOT use keyID field here
    Private _dupCheckFldEx As String = _tableNameEx & "_ID"
    Private _colorFldEx As String = "IsActive"
    Private _colorFieldsEx As String = "IsActive|Item_Type|Item_Unit|Item_Condition"
    ' The name of the field containing auto-incrementing number values or "" 
    ' NOTE: must be a text field
    Private _autoNumFieldEx As String = "Item_No"
    ' type 0 or leave blank for auto increment based on last item.
    ' 1 for invoice forms
    Private _autoNumStartEx As Integer = 0
    Private _crossLinkFldEx As String = ""
    Private _condFmtValueFieldEX As String = ""
    ''' <summary>
    ''' Sorts ascending on the same composed Appraisal_Items_ID field used as navigator and
    ''' duplicate-check field.
    ''' </summary>
    Private _defSortEx As String = _tableNameEx & "_ID ASC"
    Private _formTitleEx As String = "Appraisal Items"
    Private _filterFieldsEx As String = "IsActive|Item_Type|Item_Quantity|Item_Unit|Item_Condition|Item_Value"
    Private _typeAheadFieldsEx As String = ""
    ' blank in this table.  default = FilesDocs
    Private _storageFolderSettingEx As String = ""
    Private _storageFieldEx As String = ""
    ' When True this assigns user-defined options to this table and its controls.
    Friend _usingCustomOptions As Boolean = True
    Private _autoNumIncrementOnCopyEx As Boolean = True
    Private _allowEnterToTabDownEx As Boolean = False
    Private _enableSectionAddButtonEX As Boolean = True
    ''' <summary>
    ''' RunToolsOption matches on the parent navigator field Appraisals_ID, looks it up in
    ''' Appraisals, and writes the key it finds into Appraisals_KeyID.
    ''' </summary>
    Private _parentTableEx As String = "Appraisals"
    Private _parentKeyFldEx As String = "Appraisals_KeyID"
    Private _parentNavFldEx As String = "Appraisals_ID"
    Private _childTablesEx As String = ""
    Private _optionBtnsEx As String = ""
    ''' <summary>
    ''' Field initializers run in declaration order, so this takes the value _optionBtnsEx holds at
    ''' construction, which is "".
    ''' </summary>
    Private _optionSheetBtnsEx As String = _optionBtnsEx
    Private _newItemOptionsEx As String = ""
#End Region
#Region "Initialize"
    ''' <summary>
    ''' Initialize (or re-initialize) all of the member variables from the design definitions.
    '''   Move all variables --> private      ( Column = Column ex)
    ''' </summary>
    Friend Overrides Sub InitializeDesign()
        '-----------------------------------------------------
        'This routine must run in all modes -- do not comment out.
        'NOTE: clsForms.LoadMemoryTables should call this routine but this may also
        'be called from from other places.
        'NOTE: all variables must be member variables.
        Try
            Me._allowEditWithoutParentKey = False
            Me._autoNumIncrementOnCopy = _autoNumIncrementOnCopyEx
            Me._enableSectionAddButton = _enableSectionAddButtonEX
            ' The Def copies keep the design labels and visibility unchanged. _fldLabels and
            ' _fldVisible below instead take whatever the locals hold after ReadCustomOptions.
            Me._fldLabelsDef = Me._fldLabelsEx
            Me._fldVisibleDef = Me._fldVisibleEx
            Me._fldRequiredXNH = Me._fldRequiredEx

            ' Locals are handed to ReadCustomOptions instead of the Ex members, so the design
            ' strings themselves are never replaced.
            Dim labels As String = _fldLabelsEx
            Dim visible As String = _fldVisibleEx

            If Me._usingCustomOptions = True Then
                ' Example: "||||||xnh|xnh|..." becomes "||||||x|x|...". The four required slots
                ' stay, and the unaltered form remains in _fldRequiredXNH.
                Me._fldRequired = Me._fldRequiredEx.Replace("nh", "")
                gBase.ReadCustomOptions(labels, visible,
                                        Me._fldNamesEx, Me._tableNameEx, "")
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
            Me._enableSectionAddButton = _enableSectionAddButtonEX
            Me._storageFolderSetting = _storageFolderSettingEx
            Me._storageField = _storageFieldEx
            Me._typeAheadFields = _typeAheadFieldsEx
            Me._condFmtValueField = _condFmtValueFieldEX
            Me._restartColumn1Field = _restartColumn1FieldEx

            ' The table is built only when missing, so repeated calls keep the existing one. It is
            ' shaped from the working names and types just assigned, so this step must stay after
            ' those assignments.
            If _newTbl Is Nothing Then
                Me._newTbl = mData.CreateEmptyTable(Me._fldNames, Me._fldTypes, Me._tableName, False)
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so a failure partway leaves later working members
            ' holding their earlier values.
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub
#End Region
#Region "SQL Statements"
    Friend Overrides Function ActiveConnection() As String
        ' Returns whatever connection string mData currently holds; nothing here is specific to
        ' this table.
        Return mData.CurrentConnectionString
    End Function

    Friend Overrides Sub CloseTableObject()
        On Error Resume Next
    End Sub
#End Region
#Region "CONTROL Methods"
    Friend Overrides Sub FillLists(ByRef cFlds As ctrlFlds)
        '--------------------------------------------------------
        'Fill the comboBox lists in the controls.
        Dim tmpList As ArrayList = New ArrayList
        Dim labelList As ArrayList = New ArrayList
        ' The three arrays are indexed together by i, so _fldNames, _fldControls and _fldVisible
        ' need the same slot count. A shorter names or visibility string raises an exception,
        ' which is caught and logged below.
        Dim flds() As String = _fldNames.Split("|"c)
        Dim cntrls() As String = _fldControls.Split("|"c)
        Dim visibles() As String = _fldVisible.Split("|"c)

        Try
            Dim filter As String = mData.FILTER_ACTIVE
            Dim fld As String = ""
            Dim addList As Boolean = True
            Dim sortList As Boolean = True

            ' With the design strings, only i = 6 has visibility "x" and a refresh control.
            ' Appraisals_ID is therefore refreshed and added to labelList, and every other visible
            ' field has fld reset to "".
            For i As Integer = 0 To cntrls.GetUpperBound(0)
                If visibles(i) = "x" Then
                    fld = flds(i)
                    addList = True
                    sortList = True
                    If (cntrls(i) = "cbo-refresh" Or cntrls(i) = "cbo-refresh-") Then
                        ' COMBO_REFRESH is passed with no value, so the refresh runs with an empty
                        ' field value.
                        RunToolsOption(fld, , , CtrlActions.COMBO_REFRESH)
                    Else
                        ' Clearing fld keeps fields without a refresh control out of labelList.
                        fld = ""
                    End If
                    If fld.Length > 0 Then
                        labelList.Add(fld)
                        If Not tmpList Is Nothing Then
                            If tmpList.Count > 0 Then
                                cFlds.FillComboListBox(tmpList, fld, addList, sortList)
                                tmpList.Clear()
                            End If
                        End If
                    End If
                End If
            Next
            ' After the loop, labelList holds only the refreshed field names, here just
            ' Appraisals_ID.
            FillListBoxes(cFlds, labelList)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            If Not tmpList Is Nothing Then
                tmpList.Clear()
                tmpList = Nothing
            End If
            If Not labelList Is Nothing Then
                labelList.Clear()
                labelList = Nothing
            End If
            flds = Nothing
            cntrls = Nothing
            visibles = Nothing
        End Try
    End Sub

    Friend Overrides Function RunToolsOption(ByVal fieldName As String, _
                          Optional ByVal buttonText As String = "", _
                          Optional ByVal fieldValue As String = "", _
                          Optional ByVal ctrlAction As Integer = 0, _
                          Optional ByVal currentKeyID As String = "") As Boolean
        '-----------------------
        'Handle clicks on the RunToolsOptions Buttons and Refresh boxes.
        Dim ret As Boolean = False
        Dim btnText As String = buttonText
        Dim parentDBF As String
        Dim pKeyFld As String
        Dim pKeyValue As String
        Dim pNavID As String
        Dim filter As String

        Try
            Select Case ctrlAction
                Case CtrlActions.PARENT_USER

                ' Works only for the parent navigator field. The entered Appraisals_ID is resolved
                ' to its Appraisals key, written into Appraisals_KeyID, and kept in
                ' _parentRecordKeyID. Example: an empty fieldValue skips the lookup, so both are
                ' set to "".
                Case CtrlActions.PARENT_CHECK
                    parentDBF = ""
                    pKeyFld = ""
                    pKeyValue = ""
                    Select Case fieldName
                        Case _parentNavFld
                            parentDBF = _parentTable
                            pKeyFld = _parentKeyFld
                        Case Else
                            ' Exit Function returns the function's default value, False, without
                            ' touching ret.
                            Exit Function
                    End Select
                    If fieldValue.Length > 0 Then
                        pKeyValue = gBase.ReadKeyByNavigatorValue(parentDBF, fieldName, fieldValue, False)
                    End If
                    ' Writes through the class member _cFlds rather than a parameter, so the field
                    ' controls must already be assigned.
                    _cFlds.SetFieldValue(pKeyValue, pKeyFld, "")
                    If fieldName = _parentNavFld Then _parentRecordKeyID = pKeyValue

                ' Reloads the Appraisals_ID combo from active rows of the Appraisals table; any
                ' other field name exits.
                Case CtrlActions.COMBO_REFRESH
                    filter = mData.FILTER_ACTIVE
                    Dim list As ArrayList = Nothing
                    Select Case fieldName
                        Case _parentNavFld
                            'Refresh KeyField_ID list
                            list = gBase.ReadFieldList(_parentTable, fieldName, filter, "", False, False)
                        Case Else
                            Exit Function
                    End Select
                    _cFlds.FillComboListBox(list, fieldName, True, True)
                    ' By this point list has been set, since every field name other than the
                    ' parent navigator has already exited.
                    list.Clear()

                Case CtrlActions.ADD_LOOKUP_VALUE
                    Dim parDBF As String = ""
                    Dim ctlFld As String = ""
                    Dim showUser As Boolean = (fieldValue.Length = 0)
                    Dim newVal As String = ""
                    Dim fldName As String = fieldName
                    Dim formatName As String = ""
                    ' The only branch is Case Else, so every field name exits before anything is
                    ' added.
                    Select Case fldName
                        Case Else
                            Exit Function
                    End Select

                Case CtrlActions.AUTONUM_RESEED

                Case CtrlActions.AUTONUM

                Case CtrlActions.GET_COPY_SOURCE

                Case CtrlActions.POPUP_COLOR_CHOOSER
                    ' Passes the field name and its current value to gBase's color dialog along
                    ' with the field controls.
                    gBase.ShowColorDialog(_cFlds, fieldName, fieldValue)

                Case CtrlActions.POPUP_TEXT_EDITOR

                Case CtrlActions.OPEN_MEDIA_FILE

                Case CtrlActions.OPEN_FILE_LOCATION

                Case Else
                    Select Case fieldName
                        Case ""
                    End Select
            End Select
        Catch ex As Exception
            ' ret is never set True, so every path returns False. Errors here are logged.
            gLogs.WriteToLog(ex, True, "")
            ret = False
        End Try

        Return ret
    End Function

#End Region

    Friend Overrides Function ValidateDataRow(ByRef dRow As DataRow, _
                                    ByVal isNewRecord As Boolean, _
                                    ByVal promptUser As Boolean) As Boolean
        Dim ret As Boolean = False

        Try
            ' Uses _fldRequired, which is the "nh"-stripped form when custom options are on, so
            ' validation sees "x" for the four required fields. Any exception marks the row
            ' invalid.
            ret = gBase.ValidateInput(dRow, _fldNames, _fldTypes, _fldLabels, _fldFormats, _
                                      _fldLengths, _fldRequired, _fldCalcs, _fldControls, _
                                      isNewRecord, promptUser)

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            ret = False
        End Try

        Return ret
    End Function
End Class
