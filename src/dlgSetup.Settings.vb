' Loads the setup dialog's lookup-value list boxes and security check boxes from stored settings,
' lets the user edit those lists, and saves them back through gBase. It also hosts the per-table
' form customization editor. ReadSettings fills each list box named in a table's pipe-separated
' field list and wires the handlers that remove, copy and paste values. Edits set one changed flag
' per table (_contactsChanged, _contactNotesChanged, _appraisalsChanged, _appraisalItmsChanged).
' EnableDisableButtons turns those flags into the two Save buttons' state, and SaveSettings clears
' a table's flag only after that table saved. Choosing a form in cboFormName reads that table's
' custom field names, labels and visibility into arrays before loading them into CtrlCustomOpts1,
' whose change events lock OK and closing until its edits are resolved.
Partial Friend Class dlgSetup
    Inherits baseDlg

    ''' <summary>
    ''' Fills the security controls, the previous-version chooser and every lookup list box from
    ''' stored settings, then attaches the list-box mouse handlers. Any exception is logged, and the
    ''' cursor and Save button states are still restored in Finally.
    ''' </summary>
    Private Sub ReadSettings()
        Dim listFieldNames() As String = Nothing
        Dim tblName As String = ""
        Dim sysTable As String = ""
        Dim fldList As String = ""
        Dim isAdmin As Boolean = gBase.UserIsAdmin()
        Dim isEnabled As Boolean = False
        Dim ndx As Integer = 0
        Dim fldNdx As Integer = 0

        Try
            Cursor = Cursors.WaitCursor

            isEnabled = gBase.SecurityEnabled()
            ' The security controls are only checked or enabled when security is on and the
            ' current user is an admin. A non-admin therefore sees the security box cleared and
            ' the Windows-login box and security button disabled.
            chkSecurityEnable.Checked = (isEnabled And isAdmin)
            chkSecurityWinLogin.Enabled = (isEnabled And isAdmin)
            ' The Windows-login box is only assigned when that setting is on; otherwise its
            ' Checked state is left as it already was.
            If gBase.SecurityWindowsLoginEnabled() = True Then chkSecurityWinLogin.Checked = (isEnabled And isAdmin)
            btnSecurity.Enabled = (isEnabled And isAdmin)

            ' The panel is shown only when gApp reports an enterprise license.
            pnlSQLServer.Visible = gApp.LicenseIsEnterprise

            'get previous versions if any
            With cboVersion
                .Items.Clear()
                ' The list is left unsorted so the entries keep the order they are added in, with
                ' the first entry preselected; btnVersion starts disabled and lstVersion empty.
                .Sorted = False
                .Items.Add("No Previous Database")
                .Items.Add("1-Step Appraisals Version 5.03")
                .Items.Add("basic Appraisals Version 6.01")
                .Items.Add("basic Appraisals Version 7.01")
                .Text = "No Previous Database"
            End With
            btnVersion.Enabled = False
            lstVersion.Items.Clear()


            ' All list values are read from this one lookup table, keyed by table name and field
            ' name.
            sysTable = gBase.LKUP_FILLIST

            Dim currCtrl As Control = Nothing
            Dim parenCtrl As TableLayoutPanel = Nothing
            Dim listBx As ListBox
            Dim items As ArrayList

            ' Each entry in _listTables picks a field list and the panel holding its list boxes.
            ' Names outside the four known tables are blanked so the length check below skips
            ' them.
            For ndx = 0 To _listTables.Count - 1
                tblName = _listTables.Item(ndx)

                'determine which fields are lists and what table they belong to
                Select Case tblName
                    Case _contactsTblName
                        fldList = _contactListFields
                        parenCtrl = pnlContacts
                    Case _contactNotesTblName
                        fldList = _contactNotesListFields
                        parenCtrl = pnlContacts
                    Case _appraisalsTblName
                        fldList = _appraisalListFields
                        parenCtrl = pnlAppraisals
                    Case _appraisalItmsTblName
                        fldList = _appraisalItmsListFields
                        parenCtrl = pnlAppraisals
                    Case Else
                        tblName = ""
                End Select

                If tblName.Length > 0 Then
                    ' Example: a field list of "Country|County" splits into two names and
                    ' GetUpperBound(0) is 1, so indexes 0 and 1 are visited. Each name must equal
                    ' a list box's Name inside the chosen panel.
                    listFieldNames = fldList.Split("|")
                    For fldNdx = 0 To listFieldNames.GetUpperBound(0)

                        currCtrl = Nothing
                        ' Looking up a child control by name returns Nothing when no child has
                        ' that name, so a field without a list box is skipped rather than failing.
                        currCtrl = parenCtrl.Controls.Item(listFieldNames(fldNdx))
                        If currCtrl IsNot Nothing Then

                            'configure listbox for the table and field
                            listBx = CType(currCtrl, ListBox)
                            With listBx
                                .Items.Clear()
                                ' Sorting is switched on before items are added, so values show
                                ' alphabetically whatever order they were stored in.
                                .Sorted = True

                                items = gBase.SysLookupsCustomSetting(sysTable, tblName, listFieldNames(fldNdx))
                                If items IsNot Nothing Then
                                    For Each itm As String In items
                                        ' Empty strings from the stored setting are dropped, so
                                        ' blank entries never appear in the list and are not
                                        ' written back on save.
                                        If itm.Length > 0 Then
                                            .Items.Add(itm)
                                        End If
                                    Next
                                    items = Nothing
                                End If
                            End With

                            'add a handler for each listbox for when the text is double clicked
                            AddHandler listBx.DoubleClick, AddressOf ListBoxDoubleClick
                            'and to show the context menu when right-clicked
                            AddHandler listBx.MouseUp, AddressOf ListBoxShowMenu

                        End If

                    Next
                    listFieldNames = Nothing

                End If

            Next


        Catch ex As Exception
            ' A failure here leaves the remaining tables unloaded, since the loop sits inside the
            ' Try.
            gLogs.WriteToLog(ex, True, "")

        Finally
            listFieldNames = Nothing
            Cursor = Cursors.Default
            ' This runs even after an error, so the Save buttons always reflect the current
            ' changed flags.
            EnableDisableButtons()
        End Try

    End Sub

    ''' <summary>
    ''' Saves either the two security flags (when tblName is "General") or one table's list values.
    ''' It clears that section's changed flag only on success, and the result tells the Save button
    ''' handlers whether to go on to the next table.
    ''' </summary>
    Private Function SaveSettings(tblName As String) As Boolean
        Dim bRes As Boolean = True
        Dim value As String = ""

        Try
            Cursor = Cursors.WaitCursor

            If tblName = "General" Then
                ' Each check box is stored as the string "1" or "0".
                value = "0"
                If chkSecurityEnable.Checked = True Then value = "1"
                bRes = gBase.SaveSystemSetting("NetBIOS", value, False, "", False)
                value = "0"
                If chkSecurityWinLogin.Checked = True Then value = "1"
                ' The second save call runs before And combines it with the first result, and VB's
                ' And does not short-circuit anyway. Both settings are therefore written even if
                ' the first failed, and bRes is True only if both succeeded.
                bRes = gBase.SaveSystemSetting("WinBIOS", value, False, "", False) And bRes

                If bRes Then _generalChanged = False

            Else
                ' An unknown table name makes SaveListValues return True without saving, and then
                ' no case below matches.
                bRes = SaveListValues(tblName)

                Select Case tblName
                    Case _contactsTblName
                        If bRes Then _contactsChanged = False
                    Case _contactNotesTblName
                        If bRes Then _contactNotesChanged = False
                    Case _appraisalsTblName
                        If bRes Then _appraisalsChanged = False
                    Case _appraisalItmsTblName
                        If bRes Then _appraisalItmsChanged = False
                End Select

            End If

            ' Refreshing here lets a Save button turn off once both of its tables have cleared
            ' their flags.
            EnableDisableButtons()

        Catch ex As Exception
            ' An exception is logged without changing bRes, so the caller gets whatever value bRes
            ' held when it was raised.
            gLogs.WriteToLog(ex, True, "")
        Finally
            Cursor = Cursors.Default
        End Try

        Return bRes
    End Function

    ''' <summary>
    ''' Writes each list box of one table to the lookup table, one SysSaveCustomSetting call per
    ''' field, passing the box's items as strings.
    ''' </summary>
    Private Function SaveListValues(tblName As String) As Boolean
        '-----------------------------------------------------------------------------------------------
        ' This needs to save both the dependency/relationship list AND the listbox values
        '-----------------------------------------------------------------------------------------------
        Dim bRes As Boolean = True
        Dim sysTable As String = gBase.LKUP_FILLIST
        Dim fldList As String = ""
        Dim listFieldNames() As String = Nothing
        Dim parenCtrl As TableLayoutPanel = Nothing
        Dim k As Integer = 0


        Try
            Select Case tblName
                Case _contactsTblName
                    fldList = _contactListFields
                    parenCtrl = pnlContacts
                Case _contactNotesTblName
                    fldList = _contactNotesListFields
                    parenCtrl = pnlContacts
                Case _appraisalsTblName
                    fldList = _appraisalListFields
                    parenCtrl = pnlAppraisals
                Case _appraisalItmsTblName
                    fldList = _appraisalItmsListFields
                    parenCtrl = pnlAppraisals
                Case Else
                    tblName = ""
            End Select
            ' Table names outside the four known ones count as nothing to save and succeed.
            If tblName.Length = 0 Then Return True

            listFieldNames = fldList.Split("|")
            For k = 0 To listFieldNames.GetUpperBound(0)

                Dim currCtrl As Control
                currCtrl = Nothing
                currCtrl = parenCtrl.Controls.Item(listFieldNames(k))
                ' A field with no matching list box in the panel is skipped without affecting the
                ' result.
                If currCtrl Is Nothing Then Continue For

                'get the items from the list and save them
                With CType(currCtrl, ListBox)
                    Dim listItems As New ArrayList

                    ' Items are saved in display order, which is alphabetical because ReadSettings
                    ' set Sorted.
                    If .Items.Count > 0 Then
                        For i As Integer = 0 To .Items.Count - 1
                            listItems.Add(.Items.Item(i).ToString)
                        Next
                    Else
                        'marker that the row should be deleted
                        listItems.Add("DELETE")
                    End If

                    ' A failed field is reported and the remaining fields are still saved. The
                    ' result is False if any field failed. The message turns "Item_Type" into
                    ' "Item Type".
                    If gBase.SysSaveCustomSetting(sysTable, tblName, listFieldNames(k), "", listItems) = False Then
                        MessageBox.Show("The data for the list of " & listFieldNames(k).Replace("_", " ") & " values was not successfully saved.", "Unknown Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        bRes = False
                    End If

                    listItems = Nothing
                End With

            Next
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            ' Any exception makes the whole save report failure, and the fields after the failing
            ' one are not saved.
            bRes = False
        Finally
            listFieldNames = Nothing
        End Try

        Return bRes
    End Function

    ''' <summary>
    ''' Removes the selected value from the double-clicked list and marks the table named in the
    ''' list's Tag as changed. Nothing is removed when no item is selected, and On Error Resume Next
    ''' keeps any error from reaching the user.
    ''' </summary>
    Private Sub ListBoxDoubleClick(sender As Object, e As System.EventArgs)
        On Error Resume Next

        Dim listBx As ListBox = CType(sender, ListBox)

        With listBx
            If .SelectedIndex > -1 Then
                .Items.RemoveAt(.SelectedIndex)
                ' The Tag, not the control name, decides which table is flagged, so each list
                ' box's Tag must hold its table name for the removal to enable a Save button.
                Select Case listBx.Tag.ToString
                    Case _contactsTblName
                        _contactsChanged = True
                    Case _contactNotesTblName
                        _contactNotesChanged = True
                    Case _appraisalsTblName
                        _appraisalsChanged = True
                    Case _appraisalItmsTblName
                        _appraisalItmsChanged = True
                End Select
            End If
        End With

        ' Runs whether or not anything was removed, so the Save buttons match the flags.
        EnableDisableButtons()
    End Sub

    ''' <summary>
    ''' Each Save button covers two tables, so it is enabled while either of its tables has unsaved
    ''' list changes.
    ''' </summary>
    Private Sub EnableDisableButtons()
        On Error Resume Next
        btnSaveContacts.Enabled = _contactsChanged Or _contactNotesChanged
        btnSaveAppraisals.Enabled = _appraisalsChanged Or _appraisalItmsChanged
    End Sub

    ''' <summary>
    ''' Gives enabled Save buttons a light background and disabled ones a dark one. The colour
    ''' follows every Enabled change, whether made by EnableDisableButtons or by the Save click
    ''' handlers.
    ''' </summary>
    Private Sub SaveButtons_EnabledChanged(sender As Object, e As System.EventArgs) Handles btnSaveContacts.EnabledChanged, btnSaveAppraisals.EnabledChanged
        Dim btn As Button = CType(sender, Button)

        If btn.Enabled Then
            btn.BackColor = Color.WhiteSmoke
        Else
            btn.BackColor = Color.DarkGray
        End If

    End Sub

    ''' <summary>
    ''' Only a right-button release opens the menu, placed at the mouse point relative to the list
    ''' box. The list is remembered in _selectedList so the Copy and Paste items know which box to
    ''' act on.
    ''' </summary>
    Private Sub ListBoxShowMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim listBx As ListBox = CType(sender, ListBox)
            _selectedList = listBx
            mnuLists.Show(listBx, e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Copies the remembered list's items into a new _listItems snapshot, replacing any earlier
    ''' copy. The snapshot holds strings, so later edits to that list box don't change it.
    ''' </summary>
    Private Sub miListCopy_Click(sender As Object, e As System.EventArgs) Handles miListCopy.Click
        On Error Resume Next

        If _selectedList IsNot Nothing Then
            With _selectedList
                _listItems = New List(Of String)
                For i As Integer = 0 To .Items.Count - 1
                    _listItems.Add(.Items.Item(i).ToString)
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Adds each copied value not already in the target list, so pasting into the same list changes
    ''' nothing. Example: copying A and B, then pasting into a list holding B and C, adds only A and
    ''' sets one flag.
    ''' </summary>
    Private Sub miListPaste_Click(sender As Object, e As System.EventArgs) Handles miListPaste.Click
        On Error Resume Next

        If _selectedList IsNot Nothing Then
            If _listItems IsNot Nothing Then
                If _listItems.Count > 0 Then

                    With _selectedList
                        For i As Integer = 0 To _listItems.Count - 1
                            If .Items.Contains(_listItems.Item(i)) = False Then
                                .Items.Add(_listItems.Item(i))

                                ' The flag is chosen by searching for the list's Name as a
                                ' substring of each pipe-separated field list, checked in the
                                ' order contacts, contact notes, appraisals, appraisal items. The
                                ' first field list that contains the name wins.
                                Dim listName As String = _selectedList.Name
                                If _contactListFields.Contains(listName) Then
                                    _contactsChanged = True
                                ElseIf _contactNotesListFields.Contains(listName) Then
                                    _contactNotesChanged = True
                                ElseIf _appraisalListFields.Contains(listName) Then
                                    _appraisalsChanged = True
                                ElseIf _appraisalItmsListFields.Contains(listName) Then
                                    _appraisalItmsChanged = True
                                End If
                            End If
                        Next
                    End With

                    ' Only reached when there was something to paste, so the Save buttons refresh
                    ' after the additions.
                    EnableDisableButtons()

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The editor reports True while it holds unsaved changes, and that value locks the dialog.
    ''' </summary>
    Private Sub CtrlCustomOpts1__IsChanged(hasChanges As Boolean) Handles CtrlCustomOpts1._IsChanged
        UpdateUIIsChanged(hasChanges)
    End Sub

    ''' <summary>
    ''' While disableUI is True the dialog can't close; OK, the form choice, preview and clear are
    ''' disabled; and the three change labels are shown. False reverses all of it.
    ''' </summary>
    Private Sub UpdateUIIsChanged(disableUI As Boolean)
        On Error Resume Next

        _allowClose = (Not disableUI)
        btnOK.Enabled = Not disableUI
        cboFormName.Enabled = Not disableUI
        lblChg1.Visible = disableUI
        lblChg2.Visible = disableUI
        lblChg3.Visible = disableUI
        btnPreview.Enabled = Not disableUI
        btnClearSettings.Enabled = Not disableUI
    End Sub

    ''' <summary>
    ''' Closing is cancelled while _allowClose is False, which UpdateUIIsChanged sets while the
    ''' custom field editor has pending changes.
    ''' </summary>
    Private Sub dlgSetup_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        On Error Resume Next

        If Not _allowClose Then
            'prevent the closing
            e.Cancel = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Hides the editor while it is refilled from one table's object and shows it again in Finally,
    ''' even after an error or for an unknown table.
    ''' </summary>
    Private Sub LoadFormEditor(tableName As String, Optional sectionTag As String = "")
        Dim bAdded As Boolean = False

        Try
            CtrlCustomOpts1.Visible = False

            Select Case tableName
                Case _contactsTblName
                    ' Each branch gets the table object from gBase and calls InitializeDesign
                    ' before reading its field members. It then passes the default and custom
                    ' field settings plus the section tag to the editor and closes the object
                    ' through gApp.
                    Dim objMain As objContacts = gBase.ReferenceToTableObject(bAdded, tableName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        CtrlCustomOpts1.LoadFormEditorControls(objMain._fldNames, objMain._fldLabelsDef, objMain._fldVisibleDef, objMain._fldGroups, objMain._fldRequired, objMain._fldLabels, objMain._fldVisible, objMain._fldRequiredXNH, objMain._tableName, sectionTag, objMain._formTitle)
                        gApp.CloseAppObject(tableName)
                    End If
                Case _contactNotesTblName
                    Dim objMain As objContactNotes = gBase.ReferenceToTableObject(bAdded, tableName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        CtrlCustomOpts1.LoadFormEditorControls(objMain._fldNames, objMain._fldLabelsDef, objMain._fldVisibleDef, objMain._fldGroups, objMain._fldRequired, objMain._fldLabels, objMain._fldVisible, objMain._fldRequiredXNH, objMain._tableName, sectionTag, objMain._formTitle)
                        gApp.CloseAppObject(tableName)
                    End If
                Case _appraisalsTblName
                    Dim objMain As objAppraisal = gBase.ReferenceToTableObject(bAdded, tableName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        CtrlCustomOpts1.LoadFormEditorControls(objMain._fldNames, objMain._fldLabelsDef, objMain._fldVisibleDef, objMain._fldGroups, objMain._fldRequired, objMain._fldLabels, objMain._fldVisible, objMain._fldRequiredXNH, objMain._tableName, sectionTag, objMain._formTitle)
                        gApp.CloseAppObject(tableName)
                    End If
                Case _appraisalItmsTblName
                    Dim objMain As objAppraisalItems = gBase.ReferenceToTableObject(bAdded, tableName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        CtrlCustomOpts1.LoadFormEditorControls(objMain._fldNames, objMain._fldLabelsDef, objMain._fldVisibleDef, objMain._fldGroups, objMain._fldRequired, objMain._fldLabels, objMain._fldVisible, objMain._fldRequiredXNH, objMain._tableName, sectionTag, objMain._formTitle)
                        gApp.CloseAppObject(tableName)
                    End If
                Case Else
                    'not using custom fields
            End Select

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            CtrlCustomOpts1.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Clears _generalChanged before storing the editor's reported settings.
    ''' </summary>
    Private Sub CtrlCustomOpts1__OptionsUpdated(settingsWereUpdated As Boolean, tableName As String, sectionTag As String, fldNames As String, customLabels As String, customVisible As String) Handles CtrlCustomOpts1._OptionsUpdated
        _generalChanged = False
        FieldOptionsUpdated(settingsWereUpdated, tableName, sectionTag, fldNames, customLabels, customVisible)
    End Sub

    ''' <summary>
    ''' When the editor reports a save, splits its pipe-separated names, labels and visibility
    ''' strings into that table's three arrays and refreshes the list boxes. Example: fldNames "A|B"
    ''' and customLabels "X|Y" give two-element arrays.
    ''' </summary>
    Private Sub FieldOptionsUpdated(settingsWereUpdated As Boolean, tableName As String, sectionTag As String, fldNames As String, customLabels As String, customVisible As String)

        Try
            ' Nothing is stored or refreshed when settingsWereUpdated is False or the table name
            ' is unknown to the Select, apart from the list box refresh.
            If settingsWereUpdated Then
                'save this one
                Select Case tableName
                    Case _contactsTblName
                        _contactFields = fldNames.Split("|")
                        _contactLabels = customLabels.Split("|")
                        _contactVisible = customVisible.Split("|")
                    Case _contactNotesTblName
                        _contactNotesFields = fldNames.Split("|")
                        _contactNotesLabels = customLabels.Split("|")
                        _contactNotesVisible = customVisible.Split("|")
                    Case _appraisalsTblName
                        _appraisalFields = fldNames.Split("|")
                        _appraisalLabels = customLabels.Split("|")
                        _appraisalVisible = customVisible.Split("|")
                    Case _appraisalItmsTblName
                        _appraisalItmsFields = fldNames.Split("|")
                        _appraisalItmsLabels = customLabels.Split("|")
                        _appraisalItmsVisible = customVisible.Split("|")
                    Case Else
                        'do nothing
                End Select

                UpdateListBoxControls(tableName)
            End If

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub btnPreview_Click(sender As Object, e As System.EventArgs) Handles btnPreview.Click
        PreviewForm()
    End Sub

    ''' <summary>
    ''' Opens the chosen table's form after InitializeDesign, calling ViewRecord with an empty
    ''' string and Nothing. Unlike LoadFormEditor, it does not close the object here.
    ''' </summary>
    Private Sub PreviewForm()
        Dim bAdded As Boolean = False
        Dim tblName As String = cboFormName.Text
        ' Turns the combo text into a table name. Example: "Contact Notes Form" becomes "Contact
        ' Notes" and then "Contact_Notes"; a name that matches no known table does nothing.
        tblName = tblName.Replace(" Form", "").Trim
        tblName = tblName.Replace(" ", "_")

        Try
            Select Case tblName
                Case _contactsTblName
                    Dim objMain As objContacts = gBase.ReferenceToTableObject(bAdded, tblName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        objMain.ViewRecord("", Nothing)
                    End If
                Case _contactNotesTblName
                    Dim objMain As objContactNotes = gBase.ReferenceToTableObject(bAdded, tblName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        objMain.ViewRecord("", Nothing)
                    End If
                Case _appraisalsTblName
                    Dim objMain As objAppraisal = gBase.ReferenceToTableObject(bAdded, tblName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        objMain.ViewRecord("", Nothing)
                    End If
                Case _appraisalItmsTblName
                    Dim objMain As objAppraisalItems = gBase.ReferenceToTableObject(bAdded, tblName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        objMain.ViewRecord("", Nothing)
                    End If
                Case Else
                    'not using custom fields
            End Select

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' DropDownClosed fires whenever the list closes, so the help text and editor reload even when
    ''' the same form is chosen again.
    ''' </summary>
    Private Sub cboFormName_DropDownClosed(sender As Object, e As System.EventArgs) Handles cboFormName.DropDownClosed
        On Error Resume Next

        ShowHelpText()
    End Sub

    ''' <summary>
    ''' The title uses the raw combo text, and the table name is derived from it the same way as in
    ''' PreviewForm. Custom settings are read into the arrays before the editor is loaded.
    ''' </summary>
    Private Sub ShowHelpText()
        On Error Resume Next

        Dim tblName As String = cboFormName.Text
        lblFormTitle.Text = "About " & tblName
        tblName = tblName.Replace(" Form", "").Trim
        tblName = tblName.Replace(" ", "_")

        ReadCustomSettings(tblName, "")

        LoadFormEditor(tblName, "")

    End Sub

    ''' <summary>
    ''' Loads one table's current field names, labels and visibility from its table object into the
    ''' matching arrays, then refreshes the list boxes. UpdateListBoxControls runs even when the
    ''' name matches no table.
    ''' </summary>
    Private Sub ReadCustomSettings(tableName As String, Optional sectionTag As String = "")
        Dim bAdded As Boolean = False

        Try
            Select Case tableName
                Case _contactsTblName
                    Dim objMain As objContacts = gBase.ReferenceToTableObject(bAdded, tableName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        'custom settings
                        _contactFields = objMain._fldNames.Split("|")
                        _contactLabels = objMain._fldLabels.Split("|")
                        _contactVisible = objMain._fldVisible.Split("|")
                        gApp.CloseAppObject(tableName)
                    End If
                Case _contactNotesTblName
                    Dim objMain As objContactNotes = gBase.ReferenceToTableObject(bAdded, tableName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        _contactNotesFields = objMain._fldNames.Split("|")
                        _contactNotesLabels = objMain._fldLabels.Split("|")
                        _contactNotesVisible = objMain._fldVisible.Split("|")
                        gApp.CloseAppObject(tableName)
                    End If
                Case _appraisalsTblName
                    Dim objMain As objAppraisal = gBase.ReferenceToTableObject(bAdded, tableName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        _appraisalFields = objMain._fldNames.Split("|")
                        _appraisalLabels = objMain._fldLabels.Split("|")
                        _appraisalVisible = objMain._fldVisible.Split("|")
                        gApp.CloseAppObject(tableName)
                    End If
                Case _appraisalItmsTblName
                    Dim objMain As objAppraisalItems = gBase.ReferenceToTableObject(bAdded, tableName)
                    If objMain IsNot Nothing Then
                        objMain.InitializeDesign()
                        _appraisalItmsFields = objMain._fldNames.Split("|")
                        _appraisalItmsLabels = objMain._fldLabels.Split("|")
                        _appraisalItmsVisible = objMain._fldVisible.Split("|")
                        gApp.CloseAppObject(tableName)
                    End If
                Case Else
                    'not using custom fields
            End Select

            UpdateListBoxControls(tableName)

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' Saves contacts first and contact notes only if that worked. The button is forced off only
    ''' when both succeed; otherwise it keeps the state EnableDisableButtons gave it.
    ''' </summary>
    Private Sub btnSaveContacts_Click(sender As Object, e As System.EventArgs) Handles btnSaveContacts.Click
        On Error Resume Next

        If SaveSettings(_contactsTblName) Then
            If SaveSettings(_contactNotesTblName) Then
                btnSaveContacts.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds a user-typed value to the contacts panel list box named after the clicked button.
    ''' Example: btnCountry gives the field "Country", prompts with lblCountry's text if that label
    ''' exists or else "Country", and adds the value to the list box "Country".
    ''' </summary>
    Private Sub ContactsAddItem(sender As Object, e As System.EventArgs) Handles btnCommunication_Type.Click, btnClassification.Click, btnCountry.Click, btnCounty.Click, btnIndustry_Type.Click, btnFinance_Terms.Click
        Dim btn As Button = CType(sender, Button)

        Dim fieldName As String = btn.Name.Replace("btn", "")
        Dim labelname As String = fieldName.Replace("_", " ")
        Dim newItem As String = ""

        Try
            Dim lbl As Control = pnlContacts.Controls.Item("lbl" & fieldName)
            If lbl IsNot Nothing Then labelname = lbl.Text
            ' InputBox returns an empty string when cancelled or left blank, so nothing is added
            ' in either case.
            newItem = InputBox("Enter a new " & labelname & ":", "Add List Value", "")

            If newItem.Length > 0 Then
                Dim ctrl As Control = pnlContacts.Controls.Item(fieldName)
                If ctrl IsNot Nothing Then
                    With CType(ctrl, ListBox)
                        ' The duplicate check compares exact strings, so text differing only in
                        ' case is still added.
                        If .Items.Contains(newItem) = False Then
                            .Items.Add(newItem)

                            'flag that this table's settings have changed
                            Select Case fieldName
                                ' Communication_Type belongs to the contact notes table, so it
                                ' sets that flag; every other contacts-panel list flags the
                                ' contacts table.
                                Case "Communication_Type"
                                    _contactNotesChanged = True
                                Case Else
                                    _contactsChanged = True
                            End Select

                        End If
                    End With
                End If
            End If

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            ' Runs even after an error, so the Save buttons match the flags.
            EnableDisableButtons()
        End Try

    End Sub

    ''' <summary>
    ''' Saves appraisals first and appraisal items only if that worked, and forces the button off
    ''' only when both succeed.
    ''' </summary>
    Private Sub btnSaveAppraisals_Click(sender As Object, e As System.EventArgs) Handles btnSaveAppraisals.Click
        On Error Resume Next

        If SaveSettings(_appraisalsTblName) Then
            If SaveSettings(_appraisalItmsTblName) Then
                btnSaveAppraisals.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Works like ContactsAddItem on the appraisals panel. Appraisal_Status flags the appraisals
    ''' table, and the other three buttons' lists flag the appraisal items table.
    ''' </summary>
    Private Sub AppraisalsAddItem(sender As Object, e As System.EventArgs) Handles btnAppraisal_Status.Click, btnItem_Type.Click, btnItem_Condition.Click, btnItem_Unit.Click
        Dim btn As Button = CType(sender, Button)

        Dim fieldName As String = btn.Name.Replace("btn", "")
        Dim labelname As String = fieldName.Replace("_", " ")
        Dim newItem As String = ""

        Try
            Dim lbl As Control = pnlAppraisals.Controls.Item("lbl" & fieldName)
            If lbl IsNot Nothing Then labelname = lbl.Text
            newItem = InputBox("Enter a new " & labelname & ":", "Add List Value", "")

            If newItem.Length > 0 Then
                Dim ctrl As Control = pnlAppraisals.Controls.Item(fieldName)
                If ctrl IsNot Nothing Then
                    With CType(ctrl, ListBox)
                        If .Items.Contains(newItem) = False Then
                            .Items.Add(newItem)

                            'flag that this table's settings have changed
                            Select Case fieldName
                                Case "Appraisal_Status"
                                    _appraisalsChanged = True
                                Case Else
                                    _appraisalItmsChanged = True
                            End Select

                        End If
                    End With
                End If
            End If

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            EnableDisableButtons()
        End Try

    End Sub

End Class
