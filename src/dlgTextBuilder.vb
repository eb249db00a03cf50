''' <summary>
''' Edits a text template with [Field] placeholders (and @TITLE for the report title), such as a
''' table's e-mail subject or document file name, and keeps it in the user preferences under
''' (tableName, prefKey).
''' </summary>
Friend Class dlgTextBuilder
    Inherits baseDlg

    Friend txtTemplate As New TextBox With {.Dock = DockStyle.Top}
    Friend lstFields As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Friend lblSample As New Label With {.Dock = DockStyle.Bottom, .Height = 36}
    Private _row As DataRow = Nothing
    Private _names() As String = Nothing
    Private _types() As String = Nothing

    Friend Sub ShowTextBuilder(ByRef row As DataRow, ByVal fieldNames As String, ByVal fieldTypes As String, ByVal tableName As String,
                               ByVal prefKey As String, ByVal title As String)
        Try
            _row = row
            _names = fieldNames.Split("|")
            ' An empty fieldTypes gives Nothing instead of a one-item array holding "", and that
            ' Nothing is passed on as is to ReplaceFieldNamesWithValues.
            _types = If(fieldTypes.Length > 0, fieldTypes.Split("|"), Nothing)
            Me.Text = title
            Me.Size = New Size(460, 420)
            Me.StartPosition = FormStartPosition.CenterScreen
            lstFields.Items.AddRange(_names)
            ' @TITLE goes after the field names and is the one list item the double-click handler
            ' inserts without brackets.
            lstFields.Items.Add("@TITLE")
            ' The template is loaded before the TextChanged handler is attached, so this
            ' assignment computes no sample; the explicit call further down does that.
            txtTemplate.Text = gPrefs.UserPrefRead(tableName, prefKey)
            AddHandler lstFields.DoubleClick, AddressOf lstFields_DoubleClick
            AddHandler txtTemplate.TextChanged, AddressOf txtTemplate_TextChanged
            Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 38, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            pnl.Controls.AddRange(New Control() {btnCancel, btnOK})
            ' Docked controls are laid out from the last added to the first, so the button panel
            ' takes the very bottom with the sample label above it, "Template:" sits above the
            ' text box, and the list, added first, fills what remains.
            Me.Controls.Add(lstFields)
            Me.Controls.Add(New Label With {.Text = "Double-click a field to insert it:", .Dock = DockStyle.Top, .Height = 22})
            Me.Controls.Add(txtTemplate)
            Me.Controls.Add(New Label With {.Text = "Template:", .Dock = DockStyle.Top, .Height = 22})
            Me.Controls.Add(lblSample)
            Me.Controls.Add(pnl)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            txtTemplate_TextChanged(Nothing, Nothing)
            ' Only OK saves, and the text is trimmed first; Cancel or closing the window leaves
            ' the stored template unchanged.
            If Me.ShowDialog() = DialogResult.OK Then gPrefs.UserPrefSave(tableName, prefKey, txtTemplate.Text.Trim)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True)
        End Try
    End Sub

    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If lstFields.SelectedItem Is Nothing Then Exit Sub
        Dim item As String = lstFields.SelectedItem.ToString
        ' A field name such as City is inserted as [City], replacing any selected text or going in
        ' at the caret.
        If item <> "@TITLE" Then item = "[" & item & "]"
        txtTemplate.SelectedText = item
    End Sub

    ''' <summary>Shows the template filled from the current record.</summary>
    Private Sub txtTemplate_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Without a record the sample is just the raw template.
            lblSample.Text = "Sample: " & If(_row Is Nothing, txtTemplate.Text, gCalcs.ReplaceFieldNamesWithValues(_row, _names, _types, txtTemplate.Text))
        Catch ex As Exception
            ' Any error in the replacement leaves the raw template as the sample, so typing is
            ' never interrupted.
            lblSample.Text = "Sample: " & txtTemplate.Text
        End Try
    End Sub

End Class
