''' <summary>
''' Design definition for the Contacts table: the customers and insurers the appraisals name.
''' </summary>
Class objContacts
    Inherits objTbl

    ''' <summary>
    ''' Also the table RunToolsOption reads to collect the Contact_Type values already in use.
    ''' </summary>
    Dim _tableNameEx As String = "Contacts"

    ''' <summary>
    ''' Every pipe-delimited design string in this class is read by field position, so each must
    ''' keep exactly these 23 entries in this order.
    ''' </summary>
    Dim _fldNamesEx As String = "KeyID|IsActive|IsDeleted|IsEdited|Editor|EditDate|" & _
"Contacts_ID|Contact_Type|First_Name|Last_Name|Company_Name|" & _
"Address|City|County|Postal_Code|Country|Full_Address|" & _
"Phone|Email|Finance_Terms|Industry_Type|Classification|Comments"

    ''' <summary>
    ''' The labels on First_Name and County name both fields of their pair, which is why the labels
    ''' at positions 9 and 14 are blank.
    ''' </summary>
    Dim _fldLabelsEx As String = "System Key|Record Is Active|Marked for Deletion|" & _
"Is Edited|Last Editor|Last Edited On|" & _
"Contact ID|Contact Type|First / Last Name||Company Name|" & _
"Address|City|County / Postal Code||Country|Full Address|" & _
"Phone|E-mail|Finance Terms|Industry Type|Classification|Comments"

    Dim _fldTypesEx As String = "VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|NUMERIC|" & _
"VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|" & _
"VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|TEXT|" & _
"VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|TEXT"

    ''' <summary>
    ''' Zero lengths go with the NUMERIC EditDate and the TEXT fields Full_Address and Comments.
    ''' Contacts_ID allows 255 to hold the joined name and company.
    ''' </summary>
    Dim _fldLengthsEx As String = "100|4|4|4|50|0|" & _
"255|50|50|50|100|" & _
"255|50|50|20|50|0|" & _
"30|100|50|50|50|0"

    Dim _fldFormatsEx As String = "sys|sys|sys|sys|sys|sys|" & _
"|||||" & _
"|||||nogrid|" & _
"|||||nogrid"

    ''' <summary>
    ''' Only Contact_Type (position 7) and Last_Name (position 9) are marked. A new contact
    ''' therefore needs a type and a last name, though Contact_Type defaults to "Customer" through
    ''' its calc.
    ''' </summary>
    Dim _fldRequiredEx As String = "||||||" & _
"|xnh||xnh||" & _
"||||||" & _
"|||||"

    ''' <summary>
    ''' Full_Address at position 16 is the only business field left blank; KeyID, IsEdited, Editor
    ''' and EditDate are hidden as well.
    ''' </summary>
    Dim _fldVisibleEx As String = "|x|x||||" & _
"x|x|x|x|x|" & _
"x|x|x|x|x||" & _
"x|x|x|x|x|x"

    ''' <summary>
    ''' Contacts_ID reads "First Last - Company", so objAppraisal's @LEFTDASH([Contacts_ID]) gives
    ''' the person's name ("Ann Lee - Lee Ltd" gives "Ann Lee"). Full_Address is the address
    ''' fields joined into the text the appraisals copy as the customer or insurer address.
    ''' </summary>
    Dim _fldCalcsEx As String = "|@DEFAULT(Yes)|@DEFAULT(No)|@DEFAULT(Yes)|@EDITOR|@EDITDATENUM|" & _
"@TEXT([First_Name] [Last_Name] - [Company_Name])|@DEFAULT(Customer)||||" & _
"|||||@TEXT([Address], [City], [County] [Postal_Code], [Country])|" & _
"|||||"

    Dim _fldControlsEx As String = "txt|chktxt|chktxt|txt|txt|txt|" & _
"txt-ro|cbo-add|txt|txt|txt|" & _
"txt-mm|txt|cbo-as|txt|cbo-as|txt-ro|" & _
"txt|txt|cbo-as|cbo-as|cbo-as|txt-m"

    Dim _fldButtonsEx As String = "||||||||||||||||||||||"

    ''' <summary>
    ''' EditDate and both members of each grouped pair, First_Name with Last_Name and County with
    ''' Postal_Code, get 0.5.
    ''' </summary>
    Dim _fldWidthsEx As String = "1|1|1|1|1|0.5|" & _
"1|1|0.5|0.5|1|" & _
"1|1|0.5|0.5|1|1|" & _
"1|1|1|1|1|1"

    ''' <summary>
    ''' "1+" pairs First_Name and County with the blank-labelled field that follows each.
    ''' </summary>
    Dim _fldGroupsEx As String = "||||||" & _
"||1+|||" & _
"||1+||||" & _
"|||||"

    ''' <summary>
    ''' The "Account Information" section starts at Finance_Terms (entry 20).
    ''' </summary>
    Dim _fldSectionsEx As String = "||||||" & _
"|||||" & _
"||||||" & _
"||Account Information-@byg|||"

    Dim _column2FieldEx As String = "Phone"
    Dim _restartColumn1FieldEx As String = ""
    Dim _defaultColumnWidthEx As Integer = 320
    Dim _defaultColumnWidthEx2 As Integer = 280
    Dim _navigatorFldEx As String = "Contacts_ID"
    Dim _copyFieldEx As String = "Company_Name"
    ''' <summary>
    ''' Two contacts with the same name and company are treated as duplicates.
    ''' </summary>
    Dim _dupCheckFldEx As String = "Contacts_ID"
    Dim _colorFldEx As String = "IsActive"
    Dim _colorFieldsEx As String = "IsActive|Contact_Type|Classification"
    Dim _autoNumFieldEx As String = ""
    Dim _autoNumStartEx As Integer = 0

    Dim _crossLinkFldEx As String = ""
    Dim _condFmtValueFieldEX As String = ""
    ''' <summary>
    ''' Sorting is on the computed name-and-company text, which is also the navigator field.
    ''' </summary>
    Dim _defSortEx As String = "Contacts_ID ASC"

    Dim _formTitleEx As String = "Contacts"
    Dim _filterFieldsEx As String = "IsActive|Contact_Type|City|County|Country|Finance_Terms|Industry_Type|Classification"
    Dim _typeAheadFieldsEx As String = ""

    Dim _storageFolderSettingEx As String = ""
    Dim _storageFieldEx As String = ""
    Friend _usingCustomOptions As Boolean = True
    Dim _autoNumIncrementOnCopyEx As Boolean = False
    Dim _allowEnterToTabDownEx As Boolean = False
    Dim _enableSectionAddButtonEX As Boolean = True
    Dim _parentTableEx As String = ""
    ''' <summary>
    ''' The names the child Contact_Notes rows use to point at their contact.
    ''' </summary>
    Dim _parentKeyFldEx As String = "Contacts_KeyID"
    Dim _parentNavFldEx As String = "Contacts_ID"
    ''' <summary>
    ''' Contact_Notes is the only child. Its design names "Contacts" as parent and uses the
    ''' Contacts_KeyID and Contacts_ID names given above.
    ''' </summary>
    Dim _childTablesEx As String = "Contact_Notes"
    ''' <summary>
    ''' The text begins with "Sticky Notes", the value RunToolsOption matches in its buttonText
    ''' switch. The next line copies this string because it is initialised after this field.
    ''' </summary>
    Dim _optionBtnsEx As String = "Sticky Notes//"
    Dim _optionSheetBtnsEx As String = _optionBtnsEx
    Dim _newItemOptionsEx As String = ""

    ''' <summary>
    ''' The contact types the Contact_Type list always offers; objAppraisal picks customers and
    ''' insurers by these words.
    ''' </summary>
    Private _contactTypesEx As String = "Customer|Insurer"

    Friend Overrides Sub InitializeDesign()
        Try
            ' Contacts has no parent table, so edits go ahead without a parent key, unlike
            ' Contact_Notes.
            _allowEditWithoutParentKey = True

            _autoNumIncrementOnCopy = _autoNumIncrementOnCopyEx
            _enableSectionAddButton = _enableSectionAddButtonEX

            ' The unmodified labels, visibility and required flags are kept here before custom
            ' options can replace the working copies.
            _fldLabelsDef = _fldLabelsEx
            _fldVisibleDef = _fldVisibleEx
            _fldRequiredXNH = _fldRequiredEx

            ' These locals are handed to ReadCustomOptions and then become the working _fldLabels
            ' and _fldVisible.
            Dim fldLabels As String = _fldLabelsEx
            Dim fldVisible As String = _fldVisibleEx

            If _usingCustomOptions Then
                ' For example, Contact_Type's "xnh" becomes "x" here, while _fldRequiredXNH still
                ' holds "xnh".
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
            _storageFolderSetting = _storageFolderSettingEx
            _storageField = _storageFieldEx
            _typeAheadFields = _typeAheadFieldsEx
            _condFmtValueField = _condFmtValueFieldEX
            _restartColumn1Field = _restartColumn1FieldEx

            ' Built only while missing, so calling InitializeDesign again keeps the existing
            ' _newTbl. An exception anywhere above is logged and leaves the later fields
            ' unassigned.
            If _newTbl Is Nothing Then _newTbl = mData.CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)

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
        ' fVisible and fNames are indexed by control position, so all three lists need the same 23
        ' entries. A shorter custom visibility list throws; the exception is logged and
        ' FillListBoxes is skipped.
        Dim listListBoxList As New ArrayList
        Dim fNames() As String = _fldNames.Split(New Char() {"|"c})
        Dim fControls() As String = _fldControls.Split(New Char() {"|"c})
        Dim fVisible() As String = _fldVisible.Split(New Char() {"|"c})
        Try
            For i As Integer = 0 To fControls.GetUpperBound(0)
                ' Contact_Type gets its list here (the fixed types plus those in use), so it is
                ' kept out of FillListBoxes like the refresh combos.
                If fVisible(i) = "x" AndAlso (fControls(i).StartsWith("cbo-refresh") OrElse fNames(i) = "Contact_Type") Then
                    ' buttonText is passed as "" so the call gets past the button switch and
                    ' reaches COMBO_REFRESH. If custom options hide Contact_Type, it is neither
                    ' refreshed nor added to listListBoxList.
                    RunToolsOption(fNames(i), "", "", CtrlActions.COMBO_REFRESH, "")
                    listListBoxList.Add(fNames(i))
                End If
            Next
            FillListBoxes(cFlds, listListBoxList)

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            listListBoxList.Clear()
            listListBoxList = Nothing
            fNames = Nothing
            fControls = Nothing
            fVisible = Nothing
        End Try
    End Sub
    Friend Overrides Function RunToolsOption(ByVal fieldName As String, Optional ByVal buttonText As String = "", Optional ByVal fieldValue As String = "", Optional ByVal ctrlAction As Integer = 0, Optional ByVal currentKeyID As String = "") As Boolean
        Dim bSuccess As Boolean = False
        Try
            ' The "Sticky Notes" button is handled before the action codes, as in objAppraisal.
            Select Case buttonText
                Case "Sticky Notes"
                    ' The key is read from whichever field gApp.StickyNoteKeyFld names on the
                    ' current form. An empty value shows nothing, and the button path always
                    ' returns False.
                    Dim iID As String = _cFlds.GetFieldValue(gApp.StickyNoteKeyFld)
                    If iID.Length > 0 Then
                        gBase.ShowSystemNote(_fPage, iID, gApp.StickyNoteTable, True, True)
                    End If
                    Exit Try
            End Select

            Select Case ctrlAction
                Case CtrlActions.COMBO_REFRESH
                    Select Case fieldName
                        Case "Contact_Type"
                            ' The fixed types come first, then every other type already in use.
                            Dim typeList As New ArrayList(_contactTypesEx.Split("|"c))
                            ' Read from this same table with mData.FILTER_ACTIVE. A Nothing result
                            ' leaves only the fixed types.
                            Dim inUse As ArrayList = gBase.ReadFieldList(_tableName, fieldName, mData.FILTER_ACTIVE, "", False, False)
                            If inUse IsNot Nothing Then
                                For Each s As Object In inUse
                                    If s IsNot Nothing AndAlso s.ToString.Length > 0 AndAlso Not typeList.Contains(s.ToString) Then typeList.Add(s.ToString)
                                Next
                            End If
                            _cFlds.FillComboListBox(typeList, fieldName, True, True)
                            bSuccess = True
                        Case Else
                            ' No other field has a list built here, so any other field returns
                            ' False.
                            Exit Try
                    End Select

                Case CtrlActions.POPUP_COLOR_CHOOSER
                    ' bSuccess stays False after the dialog, as it does for any action not listed.
                    gBase.ShowColorDialog(_cFlds, fieldName, fieldValue)

            End Select

        Catch ex As Exception
            ' Logged without rethrowing, so a failed refresh returns False and FillLists goes on
            ' to the next field.
            gLogs.WriteToLog(ex, False, "")
            bSuccess = False
        End Try
        Return bSuccess
    End Function
    Friend Overrides Function ValidateDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean) As Boolean
        Dim isValid As Boolean = False
        Try
            ' Validation uses the working copies, so Last_Name and Contact_Type are checked
            ' against "x" or "xnh" according to custom options. Any exception gives False.
            isValid = gBase.ValidateInput(dRow, _fldNames, _fldTypes, _fldLabels, _fldFormats, _fldLengths, _fldRequired, _fldCalcs, _fldControls, isNewRecord, promptUser)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            isValid = False
        End Try
        Return isValid
    End Function

End Class
