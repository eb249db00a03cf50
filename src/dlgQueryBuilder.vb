''' <summary>
''' The report query builder: pick a table or view of the data source and its fields to build the
''' SELECT, then edit the SELECT, the calculated-fields part and the group part, choose the key
''' field and test the query. Only SQLite sources can be read here.
''' </summary>
Friend Class dlgQueryBuilder
    Inherits baseDlg

    ''' <summary>
    ''' DropDownList allows only the tables and views that were loaded.
    ''' </summary>
    Friend cboTable As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 300}
    Friend lstFields As New CheckedListBox With {.Width = 300, .Height = 150, .CheckOnClick = True}
    Friend txtQuery As New TextBox With {.Width = 640, .Height = 70, .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend txtCalc As New TextBox With {.Width = 640, .Height = 50, .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend txtGroup As New TextBox With {.Width = 640, .Height = 34, .Multiline = True}
    ''' <summary>
    ''' The key field box keeps the editable DropDown style, so a name not in the list can be typed.
    ''' </summary>
    Friend cboKeyField As New ComboBox With {.Width = 200}
    ''' <summary>
    ''' The connection string is kept for the event handlers that read a table's columns and run the
    ''' test query.
    ''' </summary>
    Private _connStr As String = ""

    ''' <summary>
    ''' The ByRef values are written only when the dialog closes with OK. On Cancel or an error, the
    ''' caller keeps its own values.
    ''' </summary>
    Friend Function ShowQueryBuilder(ByRef query As String, ByRef calcQuery As String, ByRef groupQuery As String, ByVal dbType As String,
                                     ByRef keyField As String, ByVal connStr As String) As Boolean
        Try
            ' An empty dbType counts as SQLite. Any other type is explained, and the window still
            ' opens with an empty table list.
            If dbType.Length > 0 AndAlso dbType <> mData.FileTypeSQLite Then
                MessageBox.Show("Only SQLite data sources can be read on this computer; the query can be edited as text only.", "Query Builder", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            _connStr = connStr
            ' The controls and event handlers are created at show time. Calling BuildWindow again
            ' on the same instance would add them a second time.
            Me.BuildWindow()
            ' The texts are filled before a table is selected. Selecting one runs
            ' cboTable_SelectedIndexChanged, which reads txtQuery to pre-check fields and
            ' cboKeyField to decide on the KeyID default.
            txtQuery.Text = query
            txtCalc.Text = calcQuery
            txtGroup.Text = groupQuery
            cboKeyField.Text = keyField
            If dbType.Length = 0 OrElse dbType = mData.FileTypeSQLite Then
                Dim tbls As String = mData.ReadTableList(connStr, True)
                ' The table list arrives as one "|"-separated string. The length test keeps an
                ' empty result from adding one blank item.
                If tbls.Length > 0 Then cboTable.Items.AddRange(tbls.Split("|"c))
            End If
            If query.Length > 0 Then
                Dim tbl As String = mData.ReadTableNameFromQuery(query)
                ' Selecting the query's table fills the field and key lists. A table that is not
                ' in the list leaves both empty.
                If cboTable.Items.Contains(tbl) Then cboTable.SelectedItem = tbl
            End If
            If Me.ShowDialog() <> DialogResult.OK Then Return False
            ' OK comes from the OK button's DialogResult. The values are handed back trimmed.
            query = txtQuery.Text.Trim
            calcQuery = txtCalc.Text.Trim
            groupQuery = txtGroup.Text.Trim
            keyField = cboKeyField.Text.Trim
            Return True
        Catch ex As Exception
            gLogs.WriteToLog(ex, True)
            Return False
        End Try
    End Function

    Private Sub BuildWindow()
        Me.Text = "Query Builder"
        Me.Size = New Size(690, 620)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' With TopDown flow and WrapContents off, the labels and boxes stay in one column.
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(8), .WrapContents = False}
        Dim btnBuild As New Button With {.Text = "Build SELECT", .Width = 120}
        Dim btnTest As New Button With {.Text = "Test Query", .Width = 120}
        AddHandler cboTable.SelectedIndexChanged, AddressOf cboTable_SelectedIndexChanged
        ' Build SELECT replaces whatever is in the query box with the generated statement.
        AddHandler btnBuild.Click, Sub() txtQuery.Text = Me.BuildSelect()
        AddHandler btnTest.Click, AddressOf Test_Click
        flow.Controls.Add(New Label With {.Text = "Table or view:", .AutoSize = True})
        flow.Controls.Add(cboTable)
        flow.Controls.Add(New Label With {.Text = "Fields (none checked = all):", .AutoSize = True})
        flow.Controls.Add(lstFields)
        flow.Controls.Add(btnBuild)
        flow.Controls.Add(New Label With {.Text = "SELECT query (@PROMPT(question) asks the user for a value when the report runs):", .AutoSize = True})
        flow.Controls.Add(txtQuery)
        flow.Controls.Add(New Label With {.Text = "Calculated fields (e.g. SUM([Table].Field) AS Total):", .AutoSize = True})
        flow.Controls.Add(txtCalc)
        flow.Controls.Add(New Label With {.Text = "Group by:", .AutoSize = True})
        flow.Controls.Add(txtGroup)
        flow.Controls.Add(New Label With {.Text = "Key field:", .AutoSize = True})
        flow.Controls.Add(cboKeyField)
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 38, .FlowDirection = FlowDirection.RightToLeft}
        Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        ' In the RightToLeft panel, Cancel is rightmost, then OK, then Test Query.
        pnl.Controls.AddRange(New Control() {btnCancel, btnOK, btnTest})
        Me.Controls.Add(flow)
        Me.Controls.Add(pnl)
        Me.CancelButton = btnCancel
    End Sub

    Private Sub cboTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        lstFields.Items.Clear()
        cboKeyField.Items.Clear()
        Dim cols As DataTable = gData.ReadDataTable(_connStr, "PRAGMA table_info([" & cboTable.Text & "])")
        If cols Is Nothing Then Exit Sub
        For Each rw As DataRow In cols.Rows
            ' Fields already named in the query start checked.
            lstFields.Items.Add(rw("name").ToString, txtQuery.Text.Contains("]." & rw("name").ToString))
            ' Each column is also offered as a possible key field.
            cboKeyField.Items.Add(rw("name").ToString)
        Next
        ' KeyID is chosen only when no key field is set yet and the table has a KeyID column.
        If cboKeyField.Text.Length = 0 AndAlso cboKeyField.Items.Contains("KeyID") Then cboKeyField.Text = "KeyID"
    End Sub

    ''' <summary>SELECT of the checked fields (all when none), active rows only when the table has IsDeleted.</summary>
    Friend Function BuildSelect() As String
        Dim tbl As String = "[" & cboTable.Text & "]"
        ' With no table chosen, the current query text is returned unchanged.
        If cboTable.Text.Length = 0 Then Return txtQuery.Text
        Dim flds As New List(Of String)
        For Each item As Object In lstFields.CheckedItems
            flds.Add(tbl & "." & item.ToString)
        Next
        ' Example: table Orders with Date and Total checked gives "SELECT [Orders].Date,
        ' [Orders].Total FROM [Orders]". With none checked it gives "SELECT [Orders].* FROM
        ' [Orders]".
        Dim sql As String = "SELECT " & If(flds.Count > 0, String.Join(", ", flds), tbl & ".*") & " FROM " & tbl
        ' The IsDeleted test looks at all of the table's columns, not only the checked ones. When
        ' present, the active-row filter is appended with the table prefix.
        If lstFields.Items.Contains("IsDeleted") Then sql = sql & " WHERE " & tbl & "." & mData.FILTER_ACTIVE
        Return sql
    End Function

    Private Sub Test_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim sql As String = txtQuery.Text.Trim
        ' The calculated-fields and group parts are merged into the SELECT before testing, so the
        ' test runs the combined statement.
        If txtCalc.Text.Trim.Length > 0 Then sql = mData.InsertCalculatedFields(sql, txtCalc.Text.Trim)
        If txtGroup.Text.Trim.Length > 0 Then sql = mData.InsertGroupByText(sql, txtGroup.Text.Trim)
        ' When ShowQueryPrompt returns False, the test stops without reading any data.
        If mData.ShowQueryPrompt(sql, _connStr, "") = False Then Exit Sub
        Dim dTbl As DataTable = gData.ReadDataTable(_connStr, sql, "", "", "", "", "", "", "", 0, True)
        ' A Nothing result shows no count message.
        If dTbl IsNot Nothing Then
            MessageBox.Show("The query returns " & dTbl.Rows.Count & " rows with " & dTbl.Columns.Count & " columns.", "Test Query", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Class
