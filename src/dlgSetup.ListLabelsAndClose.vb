' Keeps the setup dialog's per-field labels, buttons and list boxes in step with parallel field,
' label and visibility arrays for four tables, and closes the dialog through OK or Cancel.
' UpdateListBoxControls walks each table's field array and keeps only the fields named in that
' table's pipe-delimited list-field string. Before it shows a label, it calls SplitMultipleLabels
' to divide a combined "A / B" entry across two adjacent slots. OK saves through ValidateInput and
' SaveAllSettings and closes only if the save succeeds. Cancel asks first if any change flag is
' set.
Imports System.Data.SQLite
Imports System.Windows.Forms.ListBox
Imports System.Drawing
Imports DataReports
Partial Friend Class dlgSetup
    Inherits baseDlg

    ''' <summary>
    ''' An empty tableName refreshes all four tables, and a matching name refreshes only its own
    ''' block. Any exception stops the blocks that remain and is logged once.
    ''' </summary>
    Private Sub UpdateListBoxControls(Optional ByVal tableName As String = "")
        Dim strListFields As String = ""
        Dim uBound As Integer = 0
        Dim nx As Integer = 0

        Try
            If tableName = _contactsTblName Or tableName.Length = 0 Then
                ' Wrapping the list in pipes makes the Contains test below match whole names only.
                ' For example, "|Name|City|" contains "|City|" but not "|Cit|", and the first and
                ' last entries still match.
                strListFields = "|" & _contactListFields & "|"
                ' _contactFields, _contactVisible and _contactLabels are read with the same index,
                ' so they must be parallel arrays at least as long as _contactFields.
                uBound = _contactFields.GetUpperBound(0)
                For nx = 0 To uBound
                    Dim strFld As String = _contactFields(nx)
                    If strListFields.Contains("|" & strFld & "|") Then
                        ' Controls are found by name: "lbl" plus the field for the label, "btn"
                        ' plus the field for the button, and the bare field name for the list box.
                        ' A field without a label control is skipped entirely.
                        Dim lbl As Control = pnlContacts.Controls("lbl" & strFld)
                        If lbl IsNot Nothing Then
                            ' Only a visibility entry of exactly "x" enables the field's controls.
                            ' Any other value, including an empty one, disables them.
                            Dim blnEnabled As Boolean = _contactVisible(nx) = "x"
                            ' All four blocks take the text colour from btnContacts. When the
                            ' dialog itself is disabled, the colour becomes gray whatever the
                            ' field's visibility.
                            Dim fColor As Color = btnContacts.ForeColor
                            If Not Me.Enabled Then
                                fColor = Color.Gray
                            End If
                            ' This runs before the label is read, so a combined "A / B" entry is
                            ' split first and this field shows only its own part. The call may
                            ' also rewrite the neighbouring slot in _contactLabels.
                            SplitMultipleLabels(_contactLabels, nx)
                            lbl.Text = _contactLabels(nx)
                            lbl.Enabled = blnEnabled
                            lbl.ForeColor = fColor
                            Dim btn As Control = pnlContacts.Controls("btn" & strFld)
                            If btn IsNot Nothing Then
                                btn.Enabled = blnEnabled
                                btn.ForeColor = fColor
                                If blnEnabled Then
                                    btn.BackColor = btnContacts.BackColor
                                Else
                                    ' A disabled button is shown light gray, and an enabled one
                                    ' copies btnContacts' background.
                                    btn.BackColor = Color.LightGray
                                End If
                            End If
                            Dim listBx As Control = pnlContacts.Controls(strFld)
                            If listBx IsNot Nothing Then
                                listBx.Enabled = blnEnabled
                                listBx.ForeColor = fColor
                            End If
                        End If
                    End If
                Next
            End If

            ' Contact notes controls are also looked up on pnlContacts. A field name shared with
            ' the contacts table would therefore resolve to the same controls and be set twice.
            If tableName = _contactNotesTblName Or tableName.Length = 0 Then
                strListFields = "|" & _contactNotesListFields & "|"
                uBound = _contactNotesFields.GetUpperBound(0)
                For nx = 0 To uBound
                    Dim strFld As String = _contactNotesFields(nx)
                    If strListFields.Contains("|" & strFld & "|") Then
                        Dim lbl As Control = pnlContacts.Controls("lbl" & strFld)
                        If lbl IsNot Nothing Then
                            Dim blnEnabled As Boolean = _contactNotesVisible(nx) = "x"
                            Dim fColor As Color = btnContacts.ForeColor
                            If Not Me.Enabled Then
                                fColor = Color.Gray
                            End If
                            SplitMultipleLabels(_contactNotesLabels, nx)
                            lbl.Text = _contactNotesLabels(nx)
                            lbl.Enabled = blnEnabled
                            lbl.ForeColor = fColor
                            Dim btn As Control = pnlContacts.Controls("btn" & strFld)
                            If btn IsNot Nothing Then
                                btn.Enabled = blnEnabled
                                btn.ForeColor = fColor
                                If blnEnabled Then
                                    btn.BackColor = btnContacts.BackColor
                                Else
                                    btn.BackColor = Color.LightGray
                                End If
                            End If
                            Dim listBx As Control = pnlContacts.Controls(strFld)
                            If listBx IsNot Nothing Then
                                listBx.Enabled = blnEnabled
                                listBx.ForeColor = fColor
                            End If
                        End If
                    End If
                Next
            End If

            ' Appraisals and appraisal items both use pnlAppraisals, but their colours still come
            ' from btnContacts.
            If tableName = _appraisalsTblName Or tableName.Length = 0 Then
                strListFields = "|" & _appraisalListFields & "|"
                uBound = _appraisalFields.GetUpperBound(0)
                For nx = 0 To uBound
                    Dim strFld As String = _appraisalFields(nx)
                    If strListFields.Contains("|" & strFld & "|") Then
                        Dim lbl As Control = pnlAppraisals.Controls("lbl" & strFld)
                        If lbl IsNot Nothing Then
                            Dim blnEnabled As Boolean = _appraisalVisible(nx) = "x"
                            Dim fColor As Color = btnContacts.ForeColor
                            If Not Me.Enabled Then
                                fColor = Color.Gray
                            End If
                            SplitMultipleLabels(_appraisalLabels, nx)
                            lbl.Text = _appraisalLabels(nx)
                            lbl.Enabled = blnEnabled
                            lbl.ForeColor = fColor
                            Dim btn As Control = pnlAppraisals.Controls("btn" & strFld)
                            If btn IsNot Nothing Then
                                btn.Enabled = blnEnabled
                                btn.ForeColor = fColor
                                If blnEnabled Then
                                    btn.BackColor = btnContacts.BackColor
                                Else
                                    btn.BackColor = Color.LightGray
                                End If
                            End If
                            Dim listBx As Control = pnlAppraisals.Controls(strFld)
                            If listBx IsNot Nothing Then
                                listBx.Enabled = blnEnabled
                                listBx.ForeColor = fColor
                            End If
                        End If
                    End If
                Next
            End If

            If tableName = _appraisalItmsTblName Or tableName.Length = 0 Then
                strListFields = "|" & _appraisalItmsListFields & "|"
                uBound = _appraisalItmsFields.GetUpperBound(0)
                For nx = 0 To uBound
                    Dim strFld As String = _appraisalItmsFields(nx)
                    If strListFields.Contains("|" & strFld & "|") Then
                        Dim lbl As Control = pnlAppraisals.Controls("lbl" & strFld)
                        If lbl IsNot Nothing Then
                            Dim blnEnabled As Boolean = _appraisalItmsVisible(nx) = "x"
                            Dim fColor As Color = btnContacts.ForeColor
                            If Not Me.Enabled Then
                                fColor = Color.Gray
                            End If
                            SplitMultipleLabels(_appraisalItmsLabels, nx)
                            lbl.Text = _appraisalItmsLabels(nx)
                            lbl.Enabled = blnEnabled
                            lbl.ForeColor = fColor
                            Dim btn As Control = pnlAppraisals.Controls("btn" & strFld)
                            If btn IsNot Nothing Then
                                btn.Enabled = blnEnabled
                                btn.ForeColor = fColor
                                If blnEnabled Then
                                    btn.BackColor = btnContacts.BackColor
                                Else
                                    btn.BackColor = Color.LightGray
                                End If
                            End If
                            Dim listBx As Control = pnlAppraisals.Controls(strFld)
                            If listBx IsNot Nothing Then
                                listBx.Enabled = blnEnabled
                                listBx.ForeColor = fColor
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try

    End Sub
    ''' <summary>
    ''' Changes lblArray in place. In the first case, a combined entry at idx is split into idx and
    ''' idx+1 when the next slot is empty or holds the same text. For example, ["Start / Notes", ""]
    ''' at idx 0 becomes ["Start", "Notes"]. In the second case, an empty slot at idx is filled from
    ''' a combined entry at idx-1. For example, the same array at idx 1 gives the same result.
    ''' </summary>
    Private Sub SplitMultipleLabels(ByRef lblArray() As String, ByVal idx As Integer)
        Try
            ' Checking idx against the upper bound first keeps idx+1 inside the array. The last
            ' index can therefore never take the first branch.
            If idx < lblArray.GetUpperBound(0) AndAlso lblArray(idx).Contains(" / ") AndAlso (lblArray(idx + 1).Length = 0 Or lblArray(idx) = lblArray(idx + 1)) Then
                'coming back from DateBoxChange or passed multiple labels (from form control changes in adjacent index fields)
                'these are generated when a datebox is changed back to isDate=False and a second label is required for it's text control
                If idx < lblArray.GetUpperBound(0) Then
                    Dim labels As String = lblArray(idx)
                    Dim lbl1 As String = labels.Substring(0, labels.IndexOf(" / ")).Trim
                    lblArray(idx) = lbl1
                    ' Adding 3 skips the " / " separator, and both parts are trimmed. Only the
                    ' first separator splits, so "A / B / C" becomes "A" and "B / C".
                    lblArray(idx + 1) = labels.Substring(labels.IndexOf(" / ") + 3).Trim
                End If
            End If
            ' This runs after the first case. A slot that case just filled is no longer empty, so
            ' it is not split again. An idx outside the array throws, and the exception is logged
            ' and swallowed.
            If lblArray(idx).Length = 0 Then ' use length=0 to fill in nextIndex label
                ' The idx > 0 test stops index 0 from reading slot -1.
                If idx > 0 AndAlso lblArray(idx - 1).Length > 0 Then
                    If lblArray(idx - 1).Contains(" / ") Then
                        'very first time a checkbox field has been changed s.b. datebox with date/text choice
                        Dim labels As String = lblArray(idx - 1)
                        Dim lbl1 As String = labels.Substring(0, labels.IndexOf(" / ")).Trim
                        lblArray(idx - 1) = lbl1
                        lblArray(idx) = labels.Substring(labels.IndexOf(" / ") + 3).Trim
                    End If
                End If
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        TryOKClick()
    End Sub
    ''' <summary>
    ''' Builds a list of the sections with unsaved changes from the five change flags. Cancel never
    ''' saves anything, with or without a prompt.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Dim blnClose As Boolean = True
        Dim strPrompt As String = ""
        Try
            If _generalChanged Then
                strPrompt = "General Settings" & vbCrLf
            End If
            If _contactsChanged Then
                strPrompt &= "Contacts Drop-Down Lists" & vbCrLf
            End If
            If _contactNotesChanged Then
                strPrompt &= "Contact Notes Drop-Down List" & vbCrLf
            End If
            If _appraisalsChanged Then
                strPrompt &= "Appraisals List" & vbCrLf
            End If
            If _appraisalItmsChanged Then
                ' This last entry has no trailing line break because the prompt line below adds
                ' one.
                strPrompt &= "Appraisal Items Lists"
            End If
            ' With no flags set, the dialog closes at once without asking.
            If strPrompt.Length > 0 Then
                strPrompt = "There are unsaved changes for: " & vbCrLf & vbCrLf & strPrompt & vbCrLf
                ' Answering No leaves blnClose False, so DialogResult stays untouched and the
                ' dialog remains open.
                If MessageBox.Show(strPrompt & "Do you want to close the Setup Wizard without saving these changes?", _
                                   "Close?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then _
                                          blnClose = False
            Else
                blnClose = True
            End If
            If blnClose Then
                ' _isClosing is set before DialogResult, so it is already true when the close
                ' begins.
                _isClosing = True
                ' Setting DialogResult on a dialog shown modally ends it and returns Cancel to the
                ' caller.
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
    End Sub

    Private Sub TryOKClick()
        Try
            ' DialogResult is set only when validation succeeds. On failure or an exception the
            ' dialog stays open, and exceptions are logged.
            If ValidateInput() Then
                _isClosing = True
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Saves "General" first, then each name in _listTables in list order. An exception returns
    ''' False without logging, and the caller sees only the failure.
    ''' </summary>
    Private Function SaveAllSettings() As Boolean
        Dim blnResult As Boolean = False
        Dim idx As Integer = 0
        Try
            ' A failed general save returns before any table is written.
            If Not SaveSettings("General") Then Return False
            'each table here has all settings (bldr background, #display lines, label[n], value[n], and visible)
            For idx = 0 To _listTables.Count - 1
                ' Saving stops at the first save (general or table) that reports failure, the
                ' tables after it are not written, and False is returned.
                If Not SaveSettings(_listTables(idx)) Then
                    Return False
                End If
            Next
            ' This is reached only when every save reported success, including the case where
            ' _listTables is empty.
            blnResult = True

        Catch ex As Exception
            blnResult = False
        End Try
        Return blnResult
    End Function

    Private Function ValidateInput() As Boolean
        Dim blnResult As Boolean = False
        Try
            ' Before the dialog finishes loading, nothing is saved and True is returned, so OK
            ' still closes it.
            If _isLoaded Then
                blnResult = SaveAllSettings()
            Else
                blnResult = True
            End If
        Catch ex As Exception
            blnResult = False
            ' The error log gets the method name and message, plus the full exception text.
            gLogs.WriteErrorLog("ValidateInput" & vbCrLf & ex.Message, _
                                 ex.ToString, False)
        End Try
        ValidateInput = blnResult
    End Function

End Class
