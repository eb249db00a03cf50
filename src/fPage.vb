''' <summary>
''' The page window of a table: the record list (ctrlGridSimple) beside the field panel
''' (ctrlFlds), with New, Save, Delete, Close, the table's option buttons and one button per
''' child table. Other parts add their own buttons with AddPageButton.
''' </summary>
Friend Class fPage
    Inherits System.Windows.Forms.Form

    Friend WithEvents tsButtons As ToolStrip
    Friend WithEvents ctrlGrid As ctrlGridSimple
    Friend WithEvents cFlds As ctrlFlds
    Friend lblStatus As ToolStripStatusLabel
    Private _split As SplitContainer
    Private _tbl As objTbl
    Private _rows As DataTable = Nothing
    Private _isDialog As Boolean = False
    Private Const GRID_WIDTH As Integer = 320

    ''' <summary>The navigator value of the record last saved (what AddEditRecord hands back).</summary>
    Friend SavedNavigatorValue As String = ""

    ''' <summary>
    ''' Builds the page for the table object (InitializeDesign must have run): the panel from its
    ''' design, its lists (FillLists) and the record list. A dialog page closes with OK after a save.
    ''' </summary>
    Friend Sub New(ByVal tbl As objTbl, Optional ByVal isDialog As Boolean = False)
        _tbl = tbl
        _isDialog = isDialog
        Me.Name = "fPage"
        Me.Text = If(tbl._formTitle.Length > 0, tbl._formTitle, tbl._tableName.Replace("_", " "))
        Me.Size = New Size(1180, 720)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.ShowInTaskbar = Not isDialog
        If Application.OpenForms.Count > 0 Then Me.Icon = Application.OpenForms(0).Icon

        _split = New SplitContainer With {.Dock = DockStyle.Fill, .FixedPanel = FixedPanel.Panel1}
        ctrlGrid = New ctrlGridSimple With {.Dock = DockStyle.Fill}
        cFlds = New ctrlFlds With {.Dock = DockStyle.Fill}
        _split.Panel1.Controls.Add(ctrlGrid)
        _split.Panel2.Controls.Add(cFlds)
        tsButtons = New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.Top, .ShowItemToolTips = False}
        Dim status As New StatusStrip
        lblStatus = New ToolStripStatusLabel
        status.Items.Add(lblStatus)
        Me.Controls.Add(_split)
        Me.Controls.Add(tsButtons)
        Me.Controls.Add(status)

        AddPageButton("New", AddressOf btnNew_Click)
        AddPageButton("Save", AddressOf btnSave_Click)
        AddPageButton("Delete", AddressOf btnDelete_Click)
        AddPageButton(If(isDialog, "Cancel", "Close"), AddressOf btnClose_Click)
        If (tbl._optionBtns & tbl._childTables).Trim.Length > 0 Then tsButtons.Items.Add(New ToolStripSeparator)
        For Each opt As String In tbl._optionBtns.Split("|"c)
            If opt.Trim = "-" Then
                tsButtons.Items.Add(New ToolStripSeparator)
            ElseIf OptionCaption(opt).Length > 0 Then
                AddPageButton(OptionCaption(opt), AddressOf OptionButton_Click)
            End If
        Next
        If Not isDialog Then
            For Each child As String In tbl._childTables.Split("|"c)
                If child.Trim.Length > 0 Then AddPageButton(child.Trim.Replace("_", " "), AddressOf ChildButton_Click).Tag = child.Trim
            Next
            AddPageButton("Chart", AddressOf btnChart_Click)
        End If
        ' The chart window and the reports menu add their buttons here with AddPageButton.
        ' Reports menu: the reports filed under this table, single-record ones for the record shown.
        Dim sngRpts As ArrayList = Nothing, fullRpts As ArrayList = Nothing
        If Not isDialog AndAlso gBase.ActiveReports(sngRpts, fullRpts, tbl._tableName) Then
            Dim mnuReports As New ToolStripDropDownButton("Reports") With {.Name = "btnReports"}
            For Each title As String In sngRpts
                mnuReports.DropDownItems.Add(title & " (this record)", Nothing, Sub() gBase.NewSysReports().RunReports(New ArrayList From {title}, Nothing, CurrentKeyID, tbl._tableName, True, False, "", False))
            Next
            For Each title As String In fullRpts
                mnuReports.DropDownItems.Add(title, Nothing, Sub() gBase.NewSysReports().RunReports(Nothing, New ArrayList From {title}, "", tbl._tableName, True, False, "", False))
            Next
            mnuReports.DropDownItems.Add(New ToolStripSeparator)
            mnuReports.DropDownItems.Add("E-mail Subject Template...", Nothing, Sub() gBase.NewSysReports().EditEmailSubjectTemplate(tbl.ReadDataRow(CurrentKeyID), tbl._tableName, tbl._fldNames, tbl._fldTypes))
            mnuReports.DropDownItems.Add("E-mail File Name Template...", Nothing, Sub() gBase.NewSysReports().EditEmailFileNameTemplate(tbl.ReadDataRow(CurrentKeyID), tbl._tableName, tbl._fldNames, tbl._fldTypes))
            tsButtons.Items.Add(mnuReports)
        End If

        tbl._fPage = Me
        tbl._cFlds = cFlds
        tbl._connString = tbl.ActiveConnection()
        cFlds.LoadFieldControls(tbl)
        ' Wide enough for the record list and both columns of the panel, within the screen.
        Me.Width = Math.Min(GRID_WIDTH + cFlds.LastCtrlRight + 60, Screen.PrimaryScreen.WorkingArea.Width)
        tbl.FillLists(cFlds)
        ctrlGrid.InitializeSimpleGrid()
    End Sub

    ''' <summary>Adds a button at the end of the page's button bar.</summary>
    Friend Function AddPageButton(ByVal caption As String, ByVal onClick As EventHandler) As ToolStripButton
        Dim btn As New ToolStripButton(caption) With {.DisplayStyle = ToolStripItemDisplayStyle.Text, .Name = "btn" & caption.Replace(" ", "")}
        AddHandler btn.Click, onClick
        tsButtons.Items.Add(btn)
        Return btn
    End Function

    ''' <summary>The caption of an option button: the text before "/", "//" or "+".</summary>
    Private Function OptionCaption(ByVal opt As String) As String
        Dim s As String = opt.Trim
        If s.Contains("/") Then s = s.Substring(0, s.IndexOf("/"))
        Return s.TrimEnd("+"c).Trim
    End Function

    Friend ReadOnly Property TableObject As objTbl
        Get
            Return _tbl
        End Get
    End Property

    ''' <summary>The active rows the record list shows (every column of the table).</summary>
    Friend ReadOnly Property CurrentRows As DataTable
        Get
            Return _rows
        End Get
    End Property

    ''' <summary>KeyID of the record on the panel ("" for a new, unsaved record).</summary>
    Friend ReadOnly Property CurrentKeyID As String
        Get
            Return cFlds.GetFieldValue(_tbl._keyFld)
        End Get
    End Property

    Private Sub fPage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gForms.LocateMe(Me, True, _tbl._tableName, False, False)
        Try
            _split.SplitterDistance = Math.Min(GRID_WIDTH, Math.Max(50, Me.ClientSize.Width \ 3))
        Catch
        End Try
        ' Mono binds the grid only once its window exists; the list loaded in New shows no rows.
        ReloadGrid()
    End Sub

    Private Sub fPage_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            gForms.LocateMeSave(Me, _tbl._tableName)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
        If _tbl._fPage Is Me Then
            _tbl._fPage = Nothing
            _tbl._cFlds = Nothing
        End If
    End Sub

#Region "Records"

    ''' <summary>Reloads the record list: active rows (and the page's filter) in _defSort order.</summary>
    Friend Sub ReloadGrid()
        Try
            Dim filter As String = mData.FILTER_ACTIVE
            If _tbl._userFilter.Length > 0 Then filter &= " AND (" & _tbl._userFilter & ")"
            _rows = _tbl.ReadTableData(False, 0, filter, _tbl._defSort)
            If _rows Is Nothing Then Exit Sub
            Dim names() As String = _tbl._fldNames.Split("|"c)
            Dim labels() As String = _tbl._fldLabels.Split("|"c)
            Dim formats() As String = _tbl._fldFormats.Split("|"c)
            Dim types() As String = _tbl._fldTypes.Split("|"c)
            Dim visible() As String = _tbl._fldVisible.Split("|"c)
            ' Columns: the key (hidden), the navigator, then the fields the page shows (x) or lists (g).
            Dim cols As New List(Of Integer)
            For i As Integer = 0 To names.GetUpperBound(0)
                Dim fld As String = names(i)
                If fld.Length = 0 OrElse fld = _tbl._keyFld OrElse Not _rows.Columns.Contains(fld) Then Continue For
                Dim fmt As String = Item(formats, i)
                If fmt = "sys" OrElse fmt = "nogrid" OrElse fmt = "attach" OrElse Item(types, i).ToUpper = "IMAGE" Then Continue For
                If fld = _tbl._navigatorFld Then
                    cols.Insert(0, i)
                ElseIf Item(visible, i) = "x" OrElse Item(visible, i) = "g" Then
                    cols.Add(i)
                End If
            Next
            Dim view As New DataTable(_tbl._tableName)
            Dim headers As New List(Of String) From {""}
            view.Columns.Add("KeyID", GetType(String))
            For Each i As Integer In cols
                view.Columns.Add(names(i), GetType(String))
                headers.Add(If(Item(labels, i).Length > 0, Item(labels, i), names(i).Replace("_", " ")))
            Next
            For Each rw As DataRow In _rows.Rows
                Dim vals As New List(Of Object) From {rw(_tbl._keyFld).ToString}
                For Each i As Integer In cols
                    vals.Add(CellText(rw(names(i)), Item(formats, i), Item(types, i)))
                Next
                view.Rows.Add(vals.ToArray)
            Next
            ctrlGrid.LoadDataTable(view, String.Join("|", headers))
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Function CellText(ByVal v As Object, ByVal fmt As String, ByVal fldType As String) As String
        If v Is Nothing OrElse v Is DBNull.Value Then Return ""
        Dim s As String = v.ToString
        If fldType.ToUpper = "DATETIME" AndAlso IsDate(s) Then fmt = "d"
        Return gText.FormatDisplayText(s, fmt)
    End Function

    Private Function Item(ByVal arr() As String, ByVal idx As Integer) As String
        Return If(idx <= arr.GetUpperBound(0), arr(idx).Trim, "")
    End Function

    ''' <summary>Shows the stored record on the panel; False when there is no such record.</summary>
    Friend Function ShowRecord(ByVal keyID As String) As Boolean
        Dim dRow As DataRow = _tbl.ReadDataRow(keyID)
        If dRow Is Nothing Then Return False
        _tbl.ShowRowOnForm(cFlds, dRow)
        lblStatus.Text = If(_tbl._navigatorFld.Length > 0, cFlds.GetFieldValue(_tbl._navigatorFld), "")
        Return True
    End Function

    ''' <summary>
    ''' A blank new record: the design's @DEFAULT values, then the user's own defaults (set by
    ''' right-click on a field), then the parent record's key and navigator value for a child page.
    ''' </summary>
    Friend Sub NewRecord()
        _tbl.ShowRowOnForm(cFlds, Nothing)
        Dim names() As String = _tbl._fldNames.Split("|"c)
        Dim calcs() As String = _tbl._fldCalcs.Split("|"c)
        For i As Integer = 0 To names.GetUpperBound(0)
            Dim calc As String = Item(calcs, i)
            If calc.StartsWith("@DEFAULT(", StringComparison.OrdinalIgnoreCase) AndAlso calc.EndsWith(")") Then
                cFlds.SetFieldValue(calc.Substring(9, calc.Length - 10), names(i))
            End If
            Dim userDefault As String = gPrefs.UserPrefRead(DefaultsSection(), names(i))
            If userDefault.Length > 0 Then
                cFlds.SetFieldValue(userDefault, names(i))
                ' A default in a cbo-refresh field fills its key and address as a choice would.
                cFlds__ComboBoxValueChanged(names(i), userDefault)
            End If
        Next
        If _tbl._parentTable.Length > 0 AndAlso _tbl._parentRecordKeyID.Length > 0 Then
            cFlds.SetFieldValue(_tbl._parentRecordKeyID, _tbl._parentKeyFld)
            cFlds.SetFieldValue(gBase.ReadFieldValueByKey(_tbl._parentTable, _tbl._parentNavFld, _tbl._parentRecordKeyID, False), _tbl._parentNavFld)
        End If
        lblStatus.Text = "New record"
    End Sub

    ''' <summary>Saves the panel's record (new or changed) and shows it as stored.</summary>
    Friend Function SaveRecord(Optional ByVal promptUser As Boolean = True) As Boolean
        Dim dRow As DataRow = Nothing
        cFlds.CommitComboValues()
        If Not _tbl.ReadRowFromForm(cFlds, dRow) Then Return False
        Dim isNew As Boolean = CurrentKeyID.Length = 0
        If _tbl.SaveDataRow(dRow, isNew, promptUser, True) <= 0 Then Return False
        ShowRecord(dRow(_tbl._keyFld).ToString)
        SavedNavigatorValue = If(_tbl._navigatorFld.Length > 0, cFlds.GetFieldValue(_tbl._navigatorFld), "")
        Return True
    End Function

    ''' <summary>Marks the panel's record deleted (after asking, when confirm) and starts a new one.</summary>
    Friend Function DeleteRecord(Optional ByVal confirm As Boolean = True) As Boolean
        Dim keyID As String = CurrentKeyID
        If keyID.Length = 0 Then Return False
        If confirm AndAlso MessageBox.Show("Delete this record?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return False
        If Not _tbl.DeleteDataRow(keyID, confirm) Then Return False
        NewRecord()
        Return True
    End Function

    ''' <summary>Opens the child table's page for the panel's record (its rows only; new rows get this record's key).</summary>
    Friend Function OpenChildPage(ByVal childTable As String) As fPage
        Dim keyID As String = CurrentKeyID
        If keyID.Length = 0 Then
            MessageBox.Show("Save this record first.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End If
        Dim child As fPage = gBase.OpenTablePageByName(childTable, "", False, "", keyID)
        ' Owned by this page, so it stays in front of it (and closes with it).
        If child IsNot Nothing AndAlso child.Owner Is Nothing Then child.Owner = Me
        Return child
    End Function

    Private Function DefaultsSection() As String
        Return "FieldDefaults_" & _tbl._tableName
    End Function

#End Region

#Region "Buttons"

    Private Sub btnNew_Click(sender As Object, e As EventArgs)
        NewRecord()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs)
        If SaveRecord(True) AndAlso _isDialog Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs)
        DeleteRecord(True)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs)
        If _isDialog Then Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OptionButton_Click(sender As Object, e As EventArgs)
        _tbl.RunToolsOption("", DirectCast(sender, ToolStripItem).Text, "", 0, CurrentKeyID)
    End Sub

    Private Sub ChildButton_Click(sender As Object, e As EventArgs)
        OpenChildPage(DirectCast(sender, ToolStripItem).Tag.ToString)
    End Sub

#End Region

#Region "Grid and field events"

    Private Sub ctrlGrid__ReloadGrid() Handles ctrlGrid._ReloadGrid
        ReloadGrid()
    End Sub

    Private Sub ctrlGrid__OpenDataRow(ByRef dRow As DataRow) Handles ctrlGrid._OpenDataRow
        ShowRecord(dRow("KeyID").ToString)
    End Sub

    Private Sub cFlds__ComboBoxValueChanged(fieldName As String, selectedValue As String) Handles cFlds._ComboBoxValueChanged
        If cFlds.FieldControlCode(fieldName).StartsWith("cbo-refresh") Then
            _tbl.RunToolsOption(fieldName, "", selectedValue, CtrlActions.PARENT_CHECK, CurrentKeyID)
        End If
    End Sub

    ''' <summary>The add/edit button of a cbo-refresh field: edit (ADD_LOOKUP_VALUE), refill the list (COMBO_REFRESH), hand back the value.</summary>
    Private Sub cFlds__RequestRefreshAddEditItem(ByRef navigatorValue As String, fieldName As String) Handles cFlds._RequestRefreshAddEditItem
        _tbl.RunToolsOption(fieldName, "", navigatorValue, CtrlActions.ADD_LOOKUP_VALUE, CurrentKeyID)
        navigatorValue = cFlds.GetFieldValue(fieldName)
        _tbl.RunToolsOption(fieldName, "", "", CtrlActions.COMBO_REFRESH, CurrentKeyID)
    End Sub

    Private Sub cFlds__ButtonClickCustom(fieldName As String, buttonText As String) Handles cFlds._ButtonClickCustom
        _tbl.RunToolsOption(fieldName, buttonText, cFlds.GetFieldValue(fieldName), CtrlActions.AUTONUM, CurrentKeyID)
    End Sub

    Private Sub cFlds__ButtonClickBrowse(fieldName As String) Handles cFlds._ButtonClickBrowse
        _tbl.RunToolsOption(fieldName, "...", cFlds.GetFieldValue(fieldName), CtrlActions.AUTONUM, CurrentKeyID)
    End Sub

    Private Sub cFlds__ButtonClickColor(fieldName As String, fieldValue As String) Handles cFlds._ButtonClickColor
        _tbl.RunToolsOption(fieldName, "", fieldValue, CtrlActions.POPUP_COLOR_CHOOSER, CurrentKeyID)
    End Sub

    Private Sub cFlds__CheckBoxValueChanged(fieldName As String, isChecked As Boolean) Handles cFlds._CheckBoxValueChanged
        _tbl.RunToolsOption(fieldName, "", If(isChecked, "Yes", "No"), CtrlActions.OPEN_FILE_LOCATION, CurrentKeyID)
    End Sub

    Private Sub cFlds__RequestRefreshList(fieldName As String) Handles cFlds._RequestRefreshList
        _tbl.FillLists(cFlds)
    End Sub

    ''' <summary>A default set (or cleared) by right-click is kept per table and field for the next new record.</summary>
    Private Sub cFlds__DefaultValueChanged(fieldName As String, newValue As String) Handles cFlds._DefaultValueChanged
        gPrefs.UserPrefSave(DefaultsSection(), fieldName, newValue)
    End Sub

#End Region

    ''' <summary>Opens the chart window for the page's current rows.</summary>
    Private Sub btnChart_Click(sender As Object, e As EventArgs)
        Dim frm As New fChart
        frm.LoadTableChart(_tbl, _rows)
        frm.Show(Me)
    End Sub

End Class
