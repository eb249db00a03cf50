''' <summary>
''' Batch print options: the output folder, the file name (fixed, or a [Field] template), today's
''' date appended or prepended, the duplicate-check query (one PDF per row), a folder of earlier
''' PDFs (each new PDF is combined with the one of its name), and the history file of rows
''' already printed. The choices are kept per report in the user preferences.
''' </summary>
Friend Class dlgReportBatch
    Inherits baseDlg

    Friend txtFolder As New TextBox With {.Width = 380}
    Friend cboFileName As New ComboBox With {.Width = 380}
    Friend chkAppendDate As New CheckBox With {.Text = "Append today's date to the file name", .AutoSize = True}
    Friend chkPrependDate As New CheckBox With {.Text = "Prepend today's date to the file name", .AutoSize = True}
    Friend txtQuery As New TextBox With {.Width = 460, .Height = 70, .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend txtDupFolder As New TextBox With {.Width = 380}
    Friend txtHistory As New TextBox With {.Width = 380}
    ''' <summary>
    ''' OK closes the dialog through its DialogResult. The checks on the entered values happen only
    ''' after ShowDialog returns.
    ''' </summary>
    Friend btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}

    ''' <summary>
    ''' The ByRef values are written only after OK with a folder and a query filled in. Otherwise
    ''' they are left unchanged and the function returns False.
    ''' </summary>
    Friend Function SelectBatchPDFOptions(ByRef outputFolder As String, ByRef fileNameFld As String, ByRef appendDateEnabled As Boolean,
                                          ByRef prependDateEnabled As Boolean, ByRef dupCheckQuery As String, ByRef dupFolder As String,
                                          ByRef historyFile As String, ByVal reportTitle As String, ByVal fldNames() As String,
                                          ByVal reportKeyID As String) As Boolean
        ' Each report has its own preferences section. For example, report key "12" reads and
        ' saves under "BatchPrint_12".
        Dim section As String = "BatchPrint_" & reportKeyID
        Try
            Me.Text = "Batch Print - " & reportTitle
            Me.Size = New Size(520, 520)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            ' Each report field is offered as a "[Field]" file-name template. A Nothing list
            ' offers none, and free text can still be typed.
            If fldNames IsNot Nothing Then
                For Each fld As String In fldNames
                    cboFileName.Items.Add("[" & fld & "]")
                Next
            End If
            txtFolder.Text = gPrefs.UserPrefRead(section, "OutputFolder")
            cboFileName.Text = gPrefs.UserPrefRead(section, "FileName")
            ' With no saved file name, the report title is used.
            If cboFileName.Text.Length = 0 Then cboFileName.Text = reportTitle
            ' Only a stored "Yes" checks the box; a missing value leaves it unchecked.
            chkAppendDate.Checked = (gPrefs.UserPrefRead(section, "AppendDate") = "Yes")
            chkPrependDate.Checked = (gPrefs.UserPrefRead(section, "PrependDate") = "Yes")
            txtQuery.Text = gPrefs.UserPrefRead(section, "DupCheckQuery")
            ' With no saved query, a default is built from the report's own query. It may be empty
            ' when the report's table cannot be read.
            If txtQuery.Text.Length = 0 Then txtQuery.Text = Me.DefaultDupCheckQuery(reportKeyID)
            txtDupFolder.Text = gPrefs.UserPrefRead(section, "DupFolder")
            txtHistory.Text = gPrefs.UserPrefRead(section, "HistoryFile")

            Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(8), .WrapContents = False}
            flow.Controls.Add(New Label With {.Text = "Output folder:", .AutoSize = True})
            ' WithBrowse returns a panel that holds the text box and its "..." button, so the
            ' panel is what goes into the flow.
            flow.Controls.Add(Me.WithBrowse(txtFolder, True))
            flow.Controls.Add(New Label With {.Text = "File name (text, or [Field] placeholders):", .AutoSize = True})
            flow.Controls.Add(cboFileName)
            flow.Controls.Add(chkAppendDate)
            flow.Controls.Add(chkPrependDate)
            flow.Controls.Add(New Label With {.Text = "One report per row of this query (its columns filter the report):", .AutoSize = True})
            flow.Controls.Add(txtQuery)
            flow.Controls.Add(New Label With {.Text = "Combine each report with its PDF of the same name in this folder (optional):", .AutoSize = True})
            flow.Controls.Add(Me.WithBrowse(txtDupFolder, True))
            flow.Controls.Add(New Label With {.Text = "History file; rows listed there are skipped (optional):", .AutoSize = True})
            ' The history box gets a file picker instead of a folder picker.
            flow.Controls.Add(Me.WithBrowse(txtHistory, False))
            Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 38, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            pnl.Controls.AddRange(New Control() {btnCancel, btnOK})
            Me.Controls.Add(flow)
            Me.Controls.Add(pnl)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel

            ' OK with an empty folder or query also returns False. Then nothing is saved and the
            ' ByRef values are not touched.
            If Me.ShowDialog() <> DialogResult.OK OrElse txtFolder.Text.Trim.Length = 0 OrElse txtQuery.Text.Trim.Length = 0 Then Return False
            outputFolder = txtFolder.Text.Trim
            ' A trailing separator is added so file names can be appended. For example,
            ' "D:\Reports" becomes "D:\Reports\", and a path ending in "/" is kept as it is.
            If Not (outputFolder.EndsWith("\") OrElse outputFolder.EndsWith("/")) Then outputFolder = outputFolder & "\"
            fileNameFld = cboFileName.Text.Trim
            appendDateEnabled = chkAppendDate.Checked
            prependDateEnabled = chkPrependDate.Checked
            dupCheckQuery = txtQuery.Text.Trim
            dupFolder = txtDupFolder.Text.Trim
            historyFile = txtHistory.Text.Trim
            ' The folder is saved as typed and trimmed, without the added backslash. Saving
            ' happens only on this success path.
            gPrefs.UserPrefSave(section, "OutputFolder", txtFolder.Text.Trim)
            gPrefs.UserPrefSave(section, "FileName", fileNameFld)
            gPrefs.UserPrefSave(section, "AppendDate", If(appendDateEnabled, "Yes", "No"))
            gPrefs.UserPrefSave(section, "PrependDate", If(prependDateEnabled, "Yes", "No"))
            gPrefs.UserPrefSave(section, "DupCheckQuery", dupCheckQuery)
            gPrefs.UserPrefSave(section, "DupFolder", dupFolder)
            gPrefs.UserPrefSave(section, "HistoryFile", historyFile)
            Return True
        Catch ex As Exception
            gLogs.WriteToLog(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>One row per active record of the report query's table, by its key field.</summary>
    Private Function DefaultDupCheckQuery(ByVal reportKeyID As String) As String
        Try
            ' The report's row gives its query, from which the table name is read, and its key
            ' field.
            Dim dRow As DataRow = gBase.NewSysReports().ReadDataRow(reportKeyID)
            Dim tbl As String = mData.ReadTableNameFromQuery(dRow("Data_Query").ToString)
            Dim keyFld As String = dRow("Data_Key_Field").ToString
            ' An empty key field falls back to KeyID.
            If keyFld.Length = 0 Then keyFld = "KeyID"
            ' Example: table Orders with key KeyID gives "SELECT [Orders].KeyID FROM [Orders]
            ' WHERE [Orders]." followed by the active-row filter. Without a table name the default
            ' is empty.
            If tbl.Length > 0 Then Return "SELECT [" & tbl & "]." & keyFld & " FROM [" & tbl & "] WHERE [" & tbl & "]." & mData.FILTER_ACTIVE
        Catch ex As Exception
            ' Any error is logged, and the default query stays empty.
            gLogs.WriteToLog(ex, False)
        End Try
        Return ""
    End Function

    ''' <summary>The text box with a "..." button that picks a folder or a file into it.</summary>
    Private Function WithBrowse(ByVal txt As TextBox, ByVal isFolder As Boolean) As Control
        ' The auto-sized panel with zero margin lets the text box and its button sit together in
        ' one row of the flow.
        Dim pnl As New FlowLayoutPanel With {.AutoSize = True, .Margin = New Padding(0)}
        Dim btn As New Button With {.Text = "...", .Width = 32}
        ' The lambda captures txt and isFolder, so each "..." button fills only its own text box.
        AddHandler btn.Click, Sub()
                                  If isFolder Then
                                      Using dlg As New FolderBrowserDialog With {.SelectedPath = txt.Text}
                                          If dlg.ShowDialog = DialogResult.OK Then txt.Text = dlg.SelectedPath
                                      End Using
                                  Else
                                      ' The history file is picked with a save dialog named
                                      ' BatchHistory.txt by default. A cancelled dialog returns an
                                      ' empty path, and the box keeps its text.
                                      Dim historyPath As String = gDialogs.ShowSaveDialog("History File", ".txt", "", "BatchHistory.txt")
                                      If historyPath.Length > 0 Then txt.Text = historyPath
                                  End If
                              End Sub
        ' Adding the text box here moves it into this panel, beside its button.
        pnl.Controls.AddRange(New Control() {txt, btn})
        Return pnl
    End Function

End Class
