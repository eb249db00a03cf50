''' <summary>
''' Design definition for the Contact_Notes table, a child of Contacts: dated notes of calls,
''' letters and meetings with a contact.
''' </summary>
Class objContactNotes
    Inherits objTbl

    Private _tableNameEx As String = "Contact_Notes"
    ''' <summary>
    ''' Every pipe list here is read by position against this one, so each must hold exactly 13
    ''' entries.
    ''' </summary>
    Private _fldNamesEx As String = "KeyID|IsActive|IsDeleted|IsEdited|Editor|EditDate|Contacts_ID|Note_Date|Communication_Type|Note_Subject|Note_Text|Contacts_KeyID|Contact_Notes_ID"
    ''' <summary>
    ''' Labels pair with the names by position. InitializeDesign keeps this list as _fldLabelsDef
    ''' and hands a copy to ReadCustomOptions, so the working _fldLabels may differ from it.
    ''' </summary>
    Private _fldLabelsEx As String = "System Key|Record Is Active|Marked for Deletion|Is Edited|Last Editor|Last Edited On|Contact|Note Date|Communication Type|Subject|Note|Contact Key|Contact Notes ID"
    Private _fldTypesEx As String = "VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|NUMERIC|VARCHAR|DATETIME|VARCHAR|VARCHAR|TEXT|VARCHAR|VARCHAR"
    ''' <summary>
    ''' Lengths follow the types by position. Zero goes with the NUMERIC EditDate, the DATETIME
    ''' Note_Date and the TEXT Note_Text, and a VARCHAR size is given elsewhere. For example,
    ''' Contacts_ID gets 255, the same length Contacts gives its own Contacts_ID.
    ''' </summary>
    Private _fldLengthsEx As String = "100|4|4|4|50|0|255|0|50|100|0|50|255"
    Private _fldFormatsEx As String = "sys|sys|sys|sys|sys|sys||d|||nogrid||"
    ''' <summary>
    ''' Only Contacts_ID, Note_Date and Note_Subject (positions 6, 7 and 9) are marked.
    ''' InitializeDesign keeps this full list in _fldRequiredXNH whichever branch it takes.
    ''' </summary>
    Private _fldRequiredEx As String = "||||||xnh|xnh||xnh|||"
    ''' <summary>
    ''' Contacts_ID at position 6 is "x" and its control is "cbo-refresh-", so FillLists refreshes
    ''' its list. KeyID, IsEdited, Editor, EditDate, Contacts_KeyID and Contact_Notes_ID are blank,
    ''' so they are not shown.
    ''' </summary>
    Private _fldVisibleEx As String = "|x|x||||x|x|x|x|x||"
    ''' <summary>
    ''' The navigator reads "date - subject", e.g. "2024-03-01 - Valuation call".
    ''' </summary>
    Private _fldCalcsEx As String = "|@DEFAULT(Yes)|@DEFAULT(No)|@DEFAULT(Yes)|@EDITOR|@EDITDATENUM||@TODAY|||||@TEXT([Note_Date] - [Note_Subject])"
    ''' <summary>
    ''' Position 6 ends in a trailing dash. FillLists compares against exactly "cbo-refresh" and
    ''' "cbo-refresh-", so any other spelling here would not get its list refreshed.
    ''' </summary>
    Private _fldControlsEx As String = "txt|chktxt|chktxt|txt|txt|txt|cbo-refresh-|txt|cbo-as|txt|txt-mmm|txt|txt"
    Private _fldButtonsEx As String = "||||||||||||"
    Private _fldWidthsEx As String = "1|1|1|1|1|0.5|1|0.5|0.5|1|1.8|1|1"
    Private _fldGroupsEx As String = "||||||||||||"
    Private _fldSectionsEx As String = "||||||||||||"
    Private _column2FieldEx As String = ""
    Private _restartColumn1FieldEx As String = ""
    Private _defaultColumnWidthEx As Integer = 340
    Private _defaultColumnWidthEx2 As Integer = 320
    Private _navigatorFldEx As String = _tableNameEx & "_ID"
    Private _copyFieldEx As String = "Note_Subject"
    ''' <summary>
    ''' No duplicate check: two contacts may well have a note with the same date and subject.
    ''' </summary>
    Private _dupCheckFldEx As String = ""
    Private _colorFldEx As String = "IsActive"
    Private _colorFieldsEx As String = "IsActive|Communication_Type"
    Private _autoNumFieldEx As String = ""
    Private _autoNumStartEx As Integer = 0
    Private _crossLinkFldEx As String = ""
    Private _condFmtValueFieldEX As String = ""
    Private _defSortEx As String = "Note_Date DESC"
    Private _formTitleEx As String = "Contact Notes"
    Private _filterFieldsEx As String = "IsActive|Contacts_ID|Communication_Type|Note_Date"
    Private _typeAheadFieldsEx As String = ""
    Private _storageFolderSettingEx As String = ""
    Private _storageFieldEx As String = ""
    Friend _usingCustomOptions As Boolean = True
    Private _autoNumIncrementOnCopyEx As Boolean = False
    Private _allowEnterToTabDownEx As Boolean = False
    Private _enableSectionAddButtonEX As Boolean = True
    ''' <summary>
    ''' Contacts_ID holds the contact's navigator text chosen in the combo. Contacts_KeyID holds the
    ''' key PARENT_CHECK looks up from that text, so both must stay names from _fldNamesEx.
    ''' </summary>
    Private _parentTableEx As String = "Contacts"
    Private _parentKeyFldEx As String = "Contacts_KeyID"
    Private _parentNavFldEx As String = "Contacts_ID"
    Private _childTablesEx As String = ""
    Private _optionBtnsEx As String = ""
    Private _optionSheetBtnsEx As String = _optionBtnsEx
    Private _newItemOptionsEx As String = ""

    ''' <summary>
    ''' Copies the Ex design strings into the base-class fields. If an exception is thrown, it is
    ''' logged and the fields assigned after it keep their earlier values.
    ''' </summary>
    Friend Overrides Sub InitializeDesign()
        Try
            ' Edits need a parent contact key; Contacts_KeyID is filled by the PARENT_CHECK action.
            Me._allowEditWithoutParentKey = False
            Me._autoNumIncrementOnCopy = _autoNumIncrementOnCopyEx
            Me._enableSectionAddButton = _enableSectionAddButtonEX
            Me._fldLabelsDef = Me._fldLabelsEx
            Me._fldVisibleDef = Me._fldVisibleEx
            Me._fldRequiredXNH = Me._fldRequiredEx

            ' Labels and visibility go through locals so that _fldLabelsDef and _fldVisibleDef
            ' keep the declared lists. The working _fldLabels and _fldVisible take the locals
            ' after ReadCustomOptions has been given them.
            Dim labels As String = _fldLabelsEx
            Dim visible As String = _fldVisibleEx

            If Me._usingCustomOptions = True Then
                ' Replace("nh", "") turns each "xnh" into "x", so position 6 reads "x" in
                ' _fldRequired; without custom options it stays "xnh".
                Me._fldRequired = Me._fldRequiredEx.Replace("nh", "")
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

            ' Built only while missing, so calling InitializeDesign again keeps an existing
            ' _newTbl.
            If _newTbl Is Nothing Then
                Me._newTbl = mData.CreateEmptyTable(Me._fldNames, Me._fldTypes, Me._tableName, False)
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    Friend Overrides Function ActiveConnection() As String
        Return mData.CurrentConnectionString
    End Function

    Friend Overrides Sub CloseTableObject()
        On Error Resume Next
    End Sub

    Friend Overrides Sub FillLists(ByRef cFlds As ctrlFlds)
        ' visibles and flds are read at each control position, so the three lists need the same
        ' count. A shorter custom visibility list throws inside the loop; the exception is logged
        ' and FillListBoxes is skipped.
        Dim labelList As New ArrayList
        Dim flds() As String = _fldNames.Split("|"c)
        Dim cntrls() As String = _fldControls.Split("|"c)
        Dim visibles() As String = _fldVisible.Split("|"c)
        Try
            For i As Integer = 0 To cntrls.GetUpperBound(0)
                If visibles(i) = "x" AndAlso (cntrls(i) = "cbo-refresh" Or cntrls(i) = "cbo-refresh-") Then
                    ' For this table only Contacts_ID qualifies, and the COMBO_REFRESH case below
                    ' fills it from Contacts.
                    RunToolsOption(flds(i), , , CtrlActions.COMBO_REFRESH)
                    labelList.Add(flds(i))
                End If
            Next
            ' labelList holds only the fields whose lists were refreshed above.
            FillListBoxes(cFlds, labelList)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            labelList.Clear()
            labelList = Nothing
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
        Dim ret As Boolean = False
        Try
            ' Actions other than the three cases leave ret False.
            Select Case ctrlAction
                Case CtrlActions.PARENT_CHECK
                    ' Only the parent navigator field is handled. An empty or unknown contact
                    ' clears Contacts_KeyID rather than leaving it stale.
                    If fieldName <> _parentNavFld Then Exit Try
                    Dim pKeyValue As String = ""
                    If fieldValue.Length > 0 Then
                        ' A value such as "First Last - Company" is looked up as a navigator value
                        ' in Contacts. The key returned goes into the form's Contacts_KeyID and
                        ' into _parentRecordKeyID, so both always hold the same key.
                        pKeyValue = gBase.ReadKeyByNavigatorValue(_parentTable, fieldName, fieldValue, False)
                    End If
                    _cFlds.SetFieldValue(pKeyValue, _parentKeyFld, "")
                    _parentRecordKeyID = pKeyValue
                    ret = True

                Case CtrlActions.COMBO_REFRESH
                    ' Only Contacts_ID has a refreshable list, filled from active contacts.
                    If fieldName <> _parentNavFld Then Exit Try
                    ' The list is read from the parent table, not Contact_Notes, so it offers only
                    ' contacts passing mData.FILTER_ACTIVE.
                    Dim list As ArrayList = gBase.ReadFieldList(_parentTable, fieldName, mData.FILTER_ACTIVE, "", False, False)
                    _cFlds.FillComboListBox(list, fieldName, True, True)
                    list.Clear()
                    ret = True

                Case CtrlActions.POPUP_COLOR_CHOOSER
                    ' ret is not set on this path, so the call returns False after the dialog.
                    gBase.ShowColorDialog(_cFlds, fieldName, fieldValue)

            End Select
        Catch ex As Exception
            ' Failures are logged and returned as False rather than rethrown, so FillLists carries
            ' on with its loop.
            gLogs.WriteToLog(ex, False, "")
            ret = False
        End Try
        Return ret
    End Function

    Friend Overrides Function ValidateDataRow(ByRef dRow As DataRow, _
                                    ByVal isNewRecord As Boolean, _
                                    ByVal promptUser As Boolean) As Boolean
        Dim ret As Boolean = False
        Try
            ' Uses the working lists, so required checks see "x" or "xnh" depending on custom
            ' options, and labels may be the customised ones. Any exception yields False.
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
