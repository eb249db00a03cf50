''' <summary>
''' Describes the Appraisals table to a shared table base class and adds its appraisal-specific
''' behaviour. Parallel pipe-delimited strings give, position by position, each field's type,
''' length, format, default or calculated value, control, visibility and layout. InitializeDesign
''' copies these strings into the base fields and must run before FillLists, RunToolsOption or
''' ValidateDataRow, which all read those fields. RunToolsOption links the customer and insurer
''' fields to contacts and fills their address fields. ParentChildRecordSaved keeps Number_of_Items
''' and Total_Value equal to the sums over the active Appraisal_Items rows.
''' </summary>
Class objAppraisal
    Inherits objTbl

    Dim _tableNameEx As String = "Appraisals"

    ''' <summary>
    ''' Holds the 32 field names. FillLists pairs the entries of the other _fld*Ex lists with these
    ''' names by position, so inserting a field means inserting an entry at the same index in each
    ''' list.
    ''' </summary>
    Dim _fldNamesEx As String = "KeyID|IsActive|IsDeleted|IsEdited|Editor|EditDate|" & _
"Contacts_ID|InsurerID|Customer_Address|Insurer_Address|" & _
"Appraisal_Title|Appraisal_Description|Reference_No|Number_of_Items|Total_Value|" & _
"Appraised_By|Appraisal_Date|Appraisal_Status|Appraisal_Month|Appraisal_Year|" & _
"Comments|Invoice_Date|Invoice_Amount|Invoice_Description|Payment_Received_Date|" & _
"Payment_Received_Amount|Balance_Due_Amount|Contacts_KeyID|InsurerKeyID|Ref_No_Date|Customer_Name|Appraisals_ID"

    ''' <summary>
    ''' Some labels cover several fields, such as "Ref No / Count / Total Value" over Reference_No,
    ''' Number_of_Items and Total_Value. The fields after such a label get empty entries.
    ''' </summary>
    Dim _fldLabelsEx As String = "System Key|Record Is Active|Marked for Deletion|" & _
"Is Edited|Last Editor|Last Edited On|" & _
"Customer ID|Insured By|Cust / Ins. Address||" & _
"Appraisal Title|Description|Ref No / Count / Total Value|||" & _
"Appraised By / Date||Appraisal Status|Appraisal Month|Appraisal Year|" & _
"Comments|Date Invoiced / Amount||Invoice Description|" & _
"Date Pymt. Rec'd / Amt / Due|||Contacts KeyID|Insurer KeyID|Ref No. / Date|Customer Name|Appraisals ID"

    Dim _fldTypesEx As String = "VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|NUMERIC|" & _
"VARCHAR|VARCHAR|VARCHAR|VARCHAR|" & _
"VARCHAR|VARCHAR|VARCHAR|INT|NUMERIC|" & _
"VARCHAR|DATETIME|VARCHAR|VARCHAR|VARCHAR|" & _
"TEXT|DATETIME|NUMERIC|VARCHAR|DATETIME|" & _
"NUMERIC|NUMERIC|VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR"

    ''' <summary>
    ''' A length of 0 appears only beside NUMERIC, INT, DATETIME or TEXT types. Every VARCHAR field
    ''' has a nonzero length.
    ''' </summary>
    Dim _fldLengthsEx As String = "100|4|4|4|50|0|" & _
"255|255|255|255|" & _
"50|255|50|0|0|" & _
"100|0|30|20|20|" & _
"0|0|0|255|0|" & _
"0|0|50|50|100|100|255"

    ''' <summary>
    ''' The "n0", "n2" and "d" entries belong to the count, the money amounts and the three dates.
    ''' ParentChildRecordSaved passes the same "n0" and "n2" when it writes the count and total.
    ''' </summary>
    Dim _fldFormatsEx As String = "sys|sys|sys|sys|sys|sys|" & _
"||||" & _
"|||n0|n2|" & _
"|d||||" & _
"|d|n2||d|" & _
"n2|n2|||||"

    ''' <summary>
    ''' When custom options are on, InitializeDesign removes every "nh" from this list. "xnh"
    ''' becomes "x" and "nh" becomes empty, so Contacts_ID, Appraisal_Title, Appraisal_Description
    ''' and Appraisal_Date keep an entry, while Reference_No and Appraised_By lose theirs.
    ''' </summary>
    Dim _fldRequiredEx As String = "||||||xnh||||" & _
"xnh|xnh|nh|||" & _
"nh|xnh|||||" & _
"||||||||||"

    ''' <summary>
    ''' FillLists acts only on fields whose entry is exactly "x". The "g" entries on Appraisal_Month
    ''' and Appraisal_Year are skipped there.
    ''' </summary>
    Dim _fldVisibleEx As String = "|x|x||||x|x|x|x|" & _
"x|x|x|x|x|x|x|x|g|g|" & _
"x|x|x|x|x|x|x|||||"

    Dim _fldCalcsEx As String = "|@DEFAULT(Yes)|@DEFAULT(No)|@DEFAULT(Yes)|@EDITOR|@EDITDATENUM|" & _
"||||" & _
"@DEFAULT(Appraisal)|||" & _
"SELECT SUM(Item_Quantity) AS Results FROM Appraisal_Items WHERE Appraisals_KeyID = '[KeyID]' AND IsDeleted = 'No'|" & _
"SELECT SUM(Item_Value) AS Results FROM Appraisal_Items WHERE Appraisals_KeyID = '[KeyID]' AND IsDeleted = 'No'||" & _
"@TODAY|@DEFAULT(Not Started)|@MONTHTEXT([Appraisal_Date])|@YEAR([Appraisal_Date])||||" & _
"@IF([Invoice_Description] = '' ! [Appraisal_Description] ! [Invoice_Description])|||@NUMBER2([Invoice_Amount] - [Payment_Received_Amount])|||" & _
"@TEXT([Reference_No] - [Appraisal_Date])|@LEFTDASH([Contacts_ID])|@TEXT([Appraisal_Date] - [Customer_Name]: [Appraisal_Title] ([Reference_No]))"

    ''' <summary>
    ''' Contacts_ID and InsurerID are the only "cbo-refresh" controls. They are also visible, so
    ''' FillLists sends both through COMBO_REFRESH.
    ''' </summary>
    Dim _fldControlsEx As String = "txt|chktxt|chktxt|txt|txt|txt|cbo-refresh|cbo-refresh|txt-mmm|txt-mmm|" & _
"txt|txt-mm|txt-ro|txt-ro|txt-ro|txt|txt|cbo-as|txt|txt|" & _
"txt-m|txt|txt|txt-m|txt|txt|txt-ro|txt|txt|txt|txt|txt"

    Dim _fldButtonsEx As String = "|||||||||||||||||||||||||||||||"

    Dim _fldWidthsEx As String = "1|1|1|1|1|0.5|" & _
"1|1|1|1|" & _
"1|1|1|1|1|1|1|1|1|1|" & _
"1|1|1|1|1|1|1|1|1|1|1|1"

    Dim _fldGroupsEx As String = "|1+|||||||1+||" & _
"||2+|||1+||||" & _
"||1+|||2+|||||||"
    Dim _fldSectionsEx As String = "||||||||||||Appraisal Summary-@byg|||" & _
"||||||Customer Invoicing Information-@byg||||||||||"


    Dim _column2FieldEx As String = "Reference_No"
    Dim _restartColumn1FieldEx As String = ""
    Dim _defaultColumnWidthEx As Integer = 320
    Dim _defaultColumnWidthEx2 As Integer = 280
    Dim _navigatorFldEx As String = "Appraisals_ID"
    Dim _copyFieldEx As String = "Appraisal_Title"
    Dim _dupCheckFldEx As String = "Appraisals_ID"
    Dim _colorFldEx As String = "IsActive"
    Dim _colorFieldsEx As String = "IsActive|Appraised_By|Appraisal_Month|Appraisal_Year|Appraisal_Status"
    ''' <summary>
    ''' Reference_No is the auto-numbered field, starting at 100000.
    ''' </summary>
    Dim _autoNumFieldEx As String = "Reference_No"
    Dim _autoNumStartEx As Integer = 100000

    Dim _crossLinkFldEx As String = ""
    Dim _condFmtValueFieldEX As String = ""
    Dim _defSortEx As String = "Appraisals_ID ASC"

    Dim _formTitleEx As String = "Appraisals"
    Dim _filterFieldsEx As String = "IsActive|Contacts_ID|InsurerID|Appraisal_Status|Appraisal_Month|Appraisal_Year|Appraised_By|Appraisal_Date|Invoice_Date"
    Dim _typeAheadFieldsEx As String = ""

    Dim _storageFolderSettingEx As String = ""
    Dim _storageFieldEx As String = ""
    Friend _usingCustomOptions As Boolean = True
    Dim _autoNumIncrementOnCopyEx As Boolean = True
    Dim _allowEnterToTabDownEx As Boolean = False
    Dim _enableSectionAddButtonEX As Boolean = True
    Dim _parentTableEx As String = ""
    ''' <summary>
    ''' Appraisal_Items rows point back to an appraisal through Appraisals_KeyID.
    ''' ParentChildRecordSaved filters on that same column.
    ''' </summary>
    Dim _parentKeyFldEx As String = "Appraisals_KeyID"
    Dim _parentNavFldEx As String = "Appraisals_ID"
    Dim _childTablesEx As String = "Appraisal_Items"
    ''' <summary>
    ''' "Sticky Notes" at the start of this string is the button text that RunToolsOption handles.
    ''' Field initializers run in order, so the sheet buttons on the next line get this same string.
    ''' </summary>
    Dim _optionBtnsEx As String = "Sticky Notes//"
    Dim _optionSheetBtnsEx As String = _optionBtnsEx
    Dim _newItemOptionsEx As String = ""

    ''' <summary>
    ''' Each call overwrites the base-class design fields with this table's settings. Only _newTbl
    ''' keeps its value from an earlier call.
    ''' </summary>
    Friend Overrides Sub InitializeDesign()
        Try
            _allowEditWithoutParentKey = False

            _autoNumIncrementOnCopy = _autoNumIncrementOnCopyEx
            _enableSectionAddButton = _enableSectionAddButtonEX

            ' The labels, visibility and required flags are kept in the *Def/XNH fields as
            ' written. This happens before custom options can change the working copies.
            _fldLabelsDef = _fldLabelsEx
            _fldVisibleDef = _fldVisibleEx
            _fldRequiredXNH = _fldRequiredEx

            ' ReadCustomOptions receives these local copies, and the locals, not the *Ex strings,
            ' are then assigned to _fldLabels and _fldVisible.
            Dim fldLabels As String = _fldLabelsEx
            Dim fldVisible As String = _fldVisibleEx

            If _usingCustomOptions Then
                _fldRequired = _fldRequiredEx.Replace("nh", "")
                gBase.ReadCustomOptions(fldLabels, fldVisible, _fldNamesEx, _tableNameEx, "")
            Else
                _fldRequired = _fldRequiredEx
            End If

            _fldLabels = fldLabels
            _fldVisible = fldVisible

            _tableName = _tableNameEx
            _fldNames = _fldNamesEx
            _fldTypes = _fldTypesEx
            _fldLengths = _fldLengthsEx
            _fldFormats = _fldFormatsEx
            _fldCalcs = _fldCalcsEx
            _fldControls = _fldControlsEx
            _fldButtons = _fldButtonsEx
            _fldWidths = _fldWidthsEx
            _fldGroups = _fldGroupsEx
            _fldSections = _fldSectionsEx

            _navigatorFld = _navigatorFldEx
            _copyField = _copyFieldEx
            _dupCheckFld = _dupCheckFldEx
            _colorFld = _colorFldEx
            _colorFields = _colorFieldsEx
            _autoNumField = _autoNumFieldEx
            _autoNumStart = _autoNumStartEx
            _column2Field = _column2FieldEx
            _defSort = _defSortEx
            _formTitle = _formTitleEx
            _defaultColumnWidth = _defaultColumnWidthEx
            _defaultColumnWidth2 = _defaultColumnWidthEx2
            _filterFields = _filterFieldsEx
            _crossLinkFld = _crossLinkFldEx

            _parentTable = _parentTableEx
            _parentKeyFld = _parentKeyFldEx
            _parentNavFld = _parentNavFldEx
            _childTables = _childTablesEx
            _optionBtns = _optionBtnsEx
            _optionSheetBtns = _optionSheetBtnsEx
            _newItemOptions = _newItemOptionsEx
            _altSectionKey = ""

            _allowEnterToTabDown = _allowEnterToTabDownEx
            _enableSectionAddButton = _enableSectionAddButtonEX
            _storageFolderSetting = _storageFolderSettingEx
            _storageField = _storageFieldEx
            _typeAheadFields = _typeAheadFieldsEx
            _condFmtValueField = _condFmtValueFieldEX
            _restartColumn1Field = _restartColumn1FieldEx

            ' This needs _fldNames, _fldTypes and _tableName, so it comes after they are set. It
            ' creates an empty table on the first call only.
            If _newTbl Is Nothing Then _newTbl = mData.CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)

        Catch ex As Exception
            ' A failure is logged and not rethrown. The fields assigned before the failure keep
            ' their new values.
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub
    Friend Overrides Function ActiveConnection() As String
        Return mData.CurrentConnectionString
    End Function
    ''' <summary>
    ''' Contains only On Error Resume Next, so closing does nothing for this table.
    ''' </summary>
    Friend Overrides Sub CloseTableObject()
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Walks the visible fields and refreshes each refreshable combo. It then passes the names of
    ''' those fields to FillListBoxes in a single call.
    ''' </summary>
    Friend Overrides Sub FillLists(ByRef cFlds As ctrlFlds)
        Dim comboList As New ArrayList
        Dim listListBoxList As New ArrayList
        Dim fNames() As String = _fldNames.Split(New Char() {"|"c})
        Dim fControls() As String = _fldControls.Split(New Char() {"|"c})
        Dim fVisible() As String = _fldVisible.Split(New Char() {"|"c})
        Try
            Dim filter As String = mData.FILTER_ACTIVE
            Dim fld As String = ""
            Dim bCanSpecifyFilter As Boolean = True
            Dim bShowBlankOption As Boolean = True
            Dim i As Integer = 0
            ' The loop bound comes from the controls list, but names and visibility are read at
            ' the same index. A shorter list throws, and the Catch below logs it.
            For i = 0 To fControls.GetUpperBound(0)
                If fVisible(i) = "x" Then
                    fld = fNames(i)
                    bCanSpecifyFilter = True
                    bShowBlankOption = True

                    ' For each visible refreshable combo, COMBO_REFRESH fills that combo straight
                    ' away. Its field name is then collected for FillListBoxes.
                    If fControls(i) = "cbo-refresh" Or fControls(i) = "cbo-refresh-" Then
                        RunToolsOption(fld, "", "", CtrlActions.COMBO_REFRESH, "")
                    Else
                        fld = ""
                    End If

                    If fld.Length > 0 Then
                        listListBoxList.Add(fld)
                        If comboList IsNot Nothing Then
                            If comboList.Count > 0 Then
                                cFlds.FillComboListBox(comboList, fld, bCanSpecifyFilter, bShowBlankOption)
                                comboList.Clear()
                            End If
                        End If
                    End If
                End If
            Next
            ' With the current design, this list holds Contacts_ID and InsurerID.
            FillListBoxes(cFlds, listListBoxList)

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            If comboList IsNot Nothing Then
                comboList.Clear()
                comboList = Nothing
            End If
            If listListBoxList IsNot Nothing Then
                listListBoxList.Clear()
                listListBoxList = Nothing
            End If
            fNames = Nothing
            fControls = Nothing
            fVisible = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Runs after a child record is saved and recomputes the appraisal's item count and value.
    ''' parentKeyID must be the appraisal's KeyID.
    ''' </summary>
    Friend Overrides Sub ParentChildRecordSaved(ByVal childTableName As String, ByVal parentKeyID As String)
        Try
            ' Nothing is recalculated while an import is running.
            If _isImporting Then Exit Sub

            ' A null key is treated as empty, and single quotes are doubled so the key fits inside
            ' the SQL string literal.
            Dim safeKeyID As String = If(parentKeyID, "").Replace("'", "''")
            Dim sSQL As String = "SELECT SUM(Item_Quantity) AS itemCount, SUM(Item_Value) AS totalValue FROM " & _
                "Appraisal_Items WHERE Appraisals_KeyID = '" & safeKeyID & "' AND IsDeleted = 'No'"
            ' An aggregate with no GROUP BY returns exactly one row, which is why Rows(0) is read
            ' below.
            Dim tbl As DataTable = gData.ReadDataTable(_connString, sSQL, "", "", "", "", "", "", "", 0, False)
            If tbl Is Nothing Then Exit Sub
            ' With no active items left the sums are NULL; they count as 0.
            If tbl.Rows(0)("itemCount") Is DBNull.Value Then tbl.Rows(0)("itemCount") = 0
            If tbl.Rows(0)("totalValue") Is DBNull.Value Then tbl.Rows(0)("totalValue") = 0

            ' These are the values currently shown on the form, as strings, and they are compared
            ' with the sums below.
            Dim itemCount As String = _cFlds.GetFieldValue("Number_of_Items")
            Dim totalValue As String = _cFlds.GetFieldValue("Total_Value")
            ' The form and the table are written only when the displayed count or total is blank
            ' or differs from the item sums. This avoids an update when nothing changed.
            If itemCount.Length = 0 OrElse totalValue.Length = 0 OrElse (CInt(itemCount) <> CInt(tbl.Rows(0)("itemCount")) Or CDbl(totalValue) <> CDbl(tbl.Rows(0)("totalValue"))) Then
                itemCount = tbl.Rows(0)("itemCount").ToString
                totalValue = tbl.Rows(0)("totalValue").ToString

                _cFlds.SetFieldValue(itemCount, "Number_of_Items", "n0")
                _cFlds.SetFieldValue(totalValue, "Total_Value", "n2")

                ' The numbers go into the SQL unquoted, and the row is matched on the appraisal
                ' KeyID.
                sSQL = "UPDATE " & _tableName & " SET Number_of_Items = " & itemCount & ", " & _
                "Total_Value = " & totalValue & " WHERE KeyID = '" & safeKeyID & "'"
                gData.ExecuteUpdateQuery(_connString, sSQL, False, False)
            End If
            tbl = Nothing

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub
    ''' <summary>
    ''' Handles the "Sticky Notes" button first. Otherwise it dispatches on ctrlAction to link or
    ''' refresh the contact-based fields.
    ''' </summary>
    Friend Overrides Function RunToolsOption(ByVal fieldName As String, Optional ByVal buttonText As String = "", Optional ByVal fieldValue As String = "", Optional ByVal ctrlAction As Integer = 0, Optional ByVal currentKeyID As String = "") As Boolean
        Dim bSuccess As Boolean = False
        Try

            Select Case buttonText

                ' The note is keyed by the value in the field named by gApp.StickyNoteKeyFld. Exit
                ' Try skips the ctrlAction dispatch.
                Case "Sticky Notes"
                    Dim iID As String = _cFlds.GetFieldValue(gApp.StickyNoteKeyFld)
                    If iID.Length > 0 Then
                        gBase.ShowSystemNote(_fPage, iID, gApp.StickyNoteTable, True, True)
                    End If
                    Exit Try

            End Select

            Select Case ctrlAction

                ' PARENT_USER is accepted here but does nothing for this table.
                Case CtrlActions.PARENT_USER

                ' PARENT_CHECK resolves the chosen customer or insurer ID to its contact key and
                ' copies that contact's Full_Address into the matching address field.
                Case CtrlActions.PARENT_CHECK
                    Dim parentTblName As String = ""
                    Dim parentKeyFld As String = ""
                    Dim parentKeyValue As String = ""
                    Dim parentNavFld As String = fieldName
                    Select Case fieldName
                        Case _parentNavFld
                            parentTblName = _parentTable
                            parentKeyFld = _parentKeyFld
                        Case "Contacts_ID", "InsurerID"
                            parentTblName = gApp._tblContacts
                            ' Insurers are contacts too. Both fields are looked up in the contacts
                            ' table by Contacts_ID, and only the key field written back differs.
                            parentKeyFld = If(fieldName = "InsurerID", "InsurerKeyID", "Contacts_KeyID")
                            parentNavFld = "Contacts_ID"
                        Case Else
                            Exit Try
                    End Select
                    If fieldValue.Length > 0 Then parentKeyValue = gBase.ReadKeyByNavigatorValue(parentTblName, parentNavFld, fieldValue, False)
                    ' The key field is written even when it is empty, so clearing the customer or
                    ' insurer also clears its stored key.
                    _cFlds.SetFieldValue(parentKeyValue, parentKeyFld, "")

                    ' When no contact matches, the address field keeps its previous value.
                    If parentKeyValue.Length > 0 Then
                        Dim customerAddress As String = gBase.ReadFieldValueByKey(parentTblName, "Full_Address", parentKeyValue, False)
                        ' Contacts_ID fills Customer_Address, and the other branch fills
                        ' Insurer_Address.
                        If fieldName = "Contacts_ID" Then
                            _cFlds.SetFieldValue(customerAddress, "Customer_Address", "")
                        Else
                            _cFlds.SetFieldValue(customerAddress, "Insurer_Address", "")
                        End If
                    End If

                ' COMBO_REFRESH rebuilds the pick list. Customers and insurers both come from active
                ' contacts, filtered on Contact_Type containing "Customer" or "Insurer".
                Case CtrlActions.COMBO_REFRESH
                    Dim activeFilter As String = mData.FILTER_ACTIVE
                    Dim filterList As ArrayList = Nothing
                    Select Case fieldName
                        Case _parentNavFld
                            filterList = gBase.ReadFieldList(_parentTable, fieldName, activeFilter, "", False, False)
                        Case "Contacts_ID"
                            filterList = gBase.ReadFieldList(gApp._tblContacts, "Contacts_ID", "Contact_Type LIKE '%Customer%' AND " & mData.FILTER_ACTIVE, "", False, False)
                        Case "InsurerID"
                            filterList = gBase.ReadFieldList(gApp._tblContacts, "Contacts_ID", "Contact_Type LIKE '%Insurer%' AND " & mData.FILTER_ACTIVE, "", False, False)
                        Case Else
                            Exit Try
                    End Select
                    ' Both flags are True, the same values FillLists uses for these combos.
                    _cFlds.FillComboListBox(filterList, fieldName, True, True)
                    filterList.Clear()

                Case CtrlActions.ADD_LOOKUP_VALUE
                    Dim parentTblName As String = ""
                    Dim parentKeyFld As String = ""
                    ' An empty field opens the contact editor for a new record. Otherwise the
                    ' stored contact key (Contacts_KeyID or InsurerKeyID) is passed so the existing contact is edited.
                    Dim bBlankField As Boolean = fieldValue.Length = 0
                    Dim parentKeyValue As String = ""
                    Dim newParentKeyValue As String = ""
                    Select Case fieldName
                        Case "Contacts_ID", "InsurerID"
                            parentTblName = gApp._tblContacts
                            parentKeyFld = If(fieldName = "InsurerID", "InsurerKeyID", "Contacts_KeyID")
                        Case Else
                            Exit Try
                    End Select
                    ' The key of the current contact comes from the hidden key field, not from the
                    ' ID shown to the user.
                    If Not bBlankField Then parentKeyValue = _cFlds.GetFieldValue(parentKeyFld)
                    ' The returned value is handled as a contact ID. It is written into the combo
                    ' field, and for a new contact it is turned back into a key.
                    newParentKeyValue = gBase.AddEditRecord(parentKeyValue, bBlankField, False, False, parentTblName, "", "")
                    ' An empty return leaves the fields unchanged.
                    If newParentKeyValue.Length > 0 Then
                        _cFlds.SetFieldValue(newParentKeyValue, fieldName, "")
                        If bBlankField Then
                            parentKeyValue = gBase.ReadKeyByNavigatorValue(parentTblName, "Contacts_ID", newParentKeyValue, False)
                            _cFlds.SetFieldValue(parentKeyValue, parentKeyFld, "")
                        End If
                    End If

                ' AUTONUM_RESEED, AUTONUM, GET_COPY_SOURCE, POPUP_TEXT_EDITOR and the two file
                ' actions are accepted with no work for this table.
                Case CtrlActions.AUTONUM_RESEED


                Case CtrlActions.AUTONUM


                Case CtrlActions.GET_COPY_SOURCE


                ' Showing the dialog and applying the chosen colour to the field are left to
                ' gBase.
                Case CtrlActions.POPUP_COLOR_CHOOSER
                    gBase.ShowColorDialog(_cFlds, fieldName, fieldValue)

                Case CtrlActions.POPUP_TEXT_EDITOR


                Case CtrlActions.OPEN_MEDIA_FILE


                Case CtrlActions.OPEN_FILE_LOCATION

                Case Else
                    Select Case fieldName
                        Case ""


                        Case Else
                            Exit Select
                    End Select

            End Select

        Catch ex As Exception
            ' Any exception is logged and the result stays False.
            gLogs.WriteToLog(ex, True, "")
            bSuccess = False
        End Try
        Return bSuccess
    End Function
    ''' <summary>
    ''' Validation is left to gBase with every design list. The required list it gets has the "nh"
    ''' entries already removed when custom options are on. An exception makes the row invalid.
    ''' </summary>
    Friend Overrides Function ValidateDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean) As Boolean
        Dim isValid As Boolean = False
        Try
            isValid = gBase.ValidateInput(dRow, _fldNames, _fldTypes, _fldLabels, _fldFormats, _fldLengths, _fldRequired, _fldCalcs, _fldControls, isNewRecord, promptUser)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            isValid = False
        End Try
        Return isValid
    End Function

End Class
