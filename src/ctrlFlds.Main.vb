''' <summary>
''' The field panel of a record page: builds one label and control per visible field from a
''' table's design strings, and reads and writes the field values.
''' </summary>
Partial Class ctrlFlds

    ''' <summary>
    ''' The check-box event and the combo selection-commit event are held back while _isLoading is
    ''' set. Text-leave, list double-click, button events and combo changes found on leaving a combo
    ''' are raised either way. Each event carries the field name, which is the control's Name.
    ''' </summary>
    Friend Event _ButtonClickBrowse As _ButtonClickBrowseEventHandler
    Friend Event _ButtonClickColor As _ButtonClickColorEventHandler
    Friend Event _ButtonClickCustom As _ButtonClickCustomEventHandler
    Friend Event _CheckBoxValueChanged As _CheckBoxValueChangedEventHandler
    Friend Event _ComboBoxValueChanged As _ComboBoxValueChangedEventHandler
    Friend Event _ListBoxDoubleClick As _ListBoxDoubleClickEventHandler
    Friend Event _RequestRefreshAddEditItem As _RequestRefreshAddEditItemEventHandler
    Friend Event _TextBoxLostFocus As _TextBoxLostFocusEventHandler

    ''' <summary>
    ''' The label column's width also places column 2: it starts at 8 + 130 + _defaultColumnWidth +
    ''' 16, so a default width of 300 puts column 2 at x = 454.
    ''' </summary>
    Private Const LABEL_WIDTH As Integer = 130
    Private Const ROW_GAP As Integer = 6
    ''' <summary>
    ''' The pixel height of one text line, used to size multi-line controls. For example, code lst-8
    ''' gives 8 * 15 + 6 = 126 pixels.
    ''' </summary>
    Private Const LINE_HEIGHT As Integer = 15

    ''' <summary>Values of the fields the panel holds without a control (hidden fields such as KeyID).</summary>
    Private _hiddenValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>Control code of every field that has a control.</summary>
    Private _fieldCodes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>The value last reported for each combo, so leaving it unchanged reports nothing.</summary>
    Private _comboValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>True while values are put in by code: no change events are raised then.</summary>
    Private _isLoading As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' The defaults-menu items are wired here, once, so they work for every field control the
        ' panel builds later.
        AddHandler miDefaultSet.Click, AddressOf miDefaultSet_Click
        AddHandler miDefaultClear.Click, AddressOf miDefaultClear_Click
        AddHandler miRefreshList.Click, AddressOf miRefreshList_Click
        AddHandler miSearchList.Click, AddressOf miSearchList_Click
    End Sub

#Region "Building"

    ''' <summary>
    ''' Builds the panel from the table's design strings: one label and one control per visible
    ''' field (control by its code, width by _fldWidths, grouped fields side by side on one row,
    ''' section captions, second column from _column2Field). Hidden fields are held as values.
    ''' </summary>
    Friend Sub LoadFieldControls(ByVal tbl As objTbl)
        ' The previous flag is saved and restored in Finally rather than cleared, so a call made
        ' while another load is running leaves that load's flag set.
        Dim wasLoading As Boolean = _isLoading
        Try
            _isLoading = True
            ' Layout is suspended while dozens of controls are added and resumed in Finally, even
            ' if building fails partway.
            Panel1.SuspendLayout()
            ' The old table's controls, held values and combo history are dropped first, so a
            ' rebuild never stacks two tables on the panel.
            ClearFieldControls()
            ' Each design string is pipe-delimited with one entry per field, matched by index.
            ' Part returns "" for entries past the end of a shorter string.
            Dim names() As String = tbl._fldNames.Split("|"c)
            Dim labels() As String = tbl._fldLabels.Split("|"c)
            Dim visible() As String = tbl._fldVisible.Split("|"c)
            Dim codes() As String = tbl._fldControls.Split("|"c)
            Dim widths() As String = tbl._fldWidths.Split("|"c)
            Dim groups() As String = tbl._fldGroups.Split("|"c)
            Dim sections() As String = tbl._fldSections.Split("|"c)
            Dim buttons() As String = tbl._fldButtons.Split("|"c)
            Dim required() As String = tbl._fldRequired.Split("|"c)
            Dim types() As String = tbl._fldTypes.Split("|"c)

            ' Rows of visible fields. "N+" (or "+N") puts the field and the next N on one row;
            ' column 2 starts at _column2Field, column 1 restarts (below both) at
            ' _restartColumn1Field (column 3 here).
            Dim rows As New List(Of List(Of Integer))
            Dim rowCols As New List(Of Integer)
            Dim rowSections As New List(Of String)
            ' groupOf(i) holds the index of the first field of the join run that field i belongs
            ' to, so fields of one run compare equal.
            Dim groupOf(names.GetUpperBound(0)) As Integer
            Dim joinNext As Integer = 0
            Dim col As Integer = 1
            Dim section As String = ""
            For i As Integer = 0 To names.GetUpperBound(0)
                Dim grp As String = Part(groups, i)
                ' The join count is consumed before this field's own group entry is read. For
                ' example, "2+" at index 3 sets joinNext = 2, so indexes 4 and 5 get groupOf = 3
                ' and index 6 starts its own group.
                groupOf(i) = If(i > 0 AndAlso joinNext > 0, groupOf(i - 1), i)
                If joinNext > 0 Then joinNext -= 1
                ' "g" and "+" are stripped before the numeric test. "g2+" and "+2" both give 2,
                ' while a bare "+" gives "", which is not numeric, and joins nothing.
                If grp.Contains("+") AndAlso IsNumeric(grp.Replace("+", "").Replace("g", "")) Then joinNext = CInt(grp.Replace("+", "").Replace("g", ""))
                ' The column switches are sticky: every later field stays in column 2 until the
                ' restart field sets col = 3, which the placing loop maps back to column 1.
                If names(i).Length > 0 AndAlso names(i) = tbl._column2Field Then col = 2
                If names(i).Length > 0 AndAlso names(i) = tbl._restartColumn1Field Then col = 3
                ' Only the text before "-@" is the caption. It stays pending until a visible field
                ' starts a new row, so a caption on a hidden or nameless entry is shown above the
                ' next visible field.
                If Part(sections, i).Length > 0 Then section = Part(sections, i).Split(New String() {"-@"}, StringSplitOptions.None)(0)
                ' Nameless entries are skipped only after the group, column and section state has
                ' been updated from them.
                If names(i).Length = 0 Then Continue For
                If Part(visible, i) <> "x" Then
                    ' Hidden non-image fields keep an empty value so HasField, GetFieldValue and
                    ' SetFieldValue can use them. Hidden IMAGE fields get neither a value nor a
                    ' control.
                    If Part(types, i).ToUpper <> "IMAGE" Then _hiddenValues(names(i)) = ""
                    Continue For
                End If
                Dim last As Integer = rows.Count - 1
                ' A field joins the previous row only with no caption pending, in the same column
                ' and in the same join group. A change of column or a caption always starts a new
                ' row.
                If last >= 0 AndAlso section.Length = 0 AndAlso rowCols(last) = col AndAlso groupOf(rows(last)(0)) = groupOf(i) Then
                    rows(last).Add(i)
                Else
                    rows.Add(New List(Of Integer) From {i})
                    rowCols.Add(col)
                    rowSections.Add(section)
                    ' The caption is consumed by the row it heads, so it is drawn once.
                    section = ""
                End If
            Next

            ' Index 0 is unused. Columns 1 and 2 are indexed directly, and column 3 rows use
            ' column 1's slot.
            Dim lefts() As Integer = {0, 8, 8 + LABEL_WIDTH + tbl._defaultColumnWidth + 16}
            Dim colWidths() As Integer = {0, tbl._defaultColumnWidth, tbl._defaultColumnWidth2}
            ' tops holds the next free y for each column, and the two columns grow independently.
            Dim tops() As Integer = {0, 8, 8}
            Dim tabCtr As Integer = 0
            For r As Integer = 0 To rows.Count - 1
                Dim c As Integer = rowCols(r)
                If c = 3 Then
                    ' On the first row of a column-3 run, column 1 jumps below the lower of the
                    ' two columns, so the restarted column clears column 2's bottom.
                    If r = 0 OrElse rowCols(r - 1) <> 3 Then tops(1) = Math.Max(tops(1), tops(2))
                    c = 1
                End If
                Dim left As Integer = lefts(c)
                Dim width As Integer = colWidths(c)
                Dim top As Integer = tops(c)
                If rowSections(r).Length > 0 Then
                    AddSectionLabel(rowSections(r), left, top, LABEL_WIDTH + width)
                    ' 28 pixels are left for the caption bar, which is 20 high and drawn at top +
                    ' 4.
                    top += 28
                End If
                Dim members As List(Of Integer) = rows(r)
                ' The sum of the width factors of the row's members, used to share the column
                ' width between them.
                Dim total As Double = 0
                For Each i As Integer In members
                    total += WidthFactor(Part(widths, i))
                Next
                Dim first As Integer = members(0)
                ' The row's visible label is bold if any member of the row is required.
                Dim anyRequired As Boolean = members.Exists(Function(m) Part(required, m).Contains("x"))
                ' A chktxt field shows its caption on the check box itself, so its row label stays
                ' empty.
                AddFieldLabel(names(first), If(Part(codes, first) = "chktxt", "", Part(labels, first)), left, top, anyRequired)
                Dim rowHeight As Integer = 22
                Dim x As Integer = left + LABEL_WIDTH
                For Each i As Integer In members
                    ' A lone field takes width times its factor, capped at 1. With width 300,
                    ' factor 0.5 gives 150, and factor 2 gives 300.
                    Dim w As Integer = CInt(width * Math.Min(WidthFactor(Part(widths, i)), 1.0))
                    ' Shared rows split the width by factor, less a 4-pixel gap. With factors 1
                    ' and 2 and width 300, the fields get 96 and 196 pixels.
                    If members.Count > 1 Then w = CInt(width * WidthFactor(Part(widths, i)) / total) - 4
                    ' Members after the first get a hidden label so that lookups of "lbl" + field,
                    ' as in UpdateRequiredFieldStatus, still find one.
                    If i <> first Then AddFieldLabel(names(i), Part(labels, i), 0, 0, Part(required, i).Contains("x")).Visible = False
                    ' The row is as tall as its tallest control, and never less than 22 pixels.
                    rowHeight = Math.Max(rowHeight, AddFieldControl(names(i), Part(codes, i), Part(labels, i), Part(types, i), x, top, w, tabCtr, Part(buttons, i)))
                    tabCtr += 1
                    x += w + 4
                    Dim btns As String = Part(buttons, i)
                    ' Web fields receive their custom buttons through AddWebBrowserControl, so
                    ' they are not stacked here as well.
                    If btns.Length > 0 AndAlso Not Part(codes, i).StartsWith("web") Then
                        AddCustomButton(btns.Replace(";", "|"), names(i), False, top + 20, left, LABEL_WIDTH - 12)
                        ' The row grows to fit the stacked buttons. With btnCustom 23 high, three
                        ' entries need 20 + 3 * 27 = 101 pixels. The count includes every
                        ' ";"-separated entry.
                        rowHeight = Math.Max(rowHeight, 20 + btns.Split(";"c).Length * (btnCustom.Height + 4))
                    End If
                Next
                ' The next row in this column starts below this row plus ROW_GAP. The other
                ' column's top is unaffected.
                tops(c) = top + rowHeight + ROW_GAP
            Next
        Catch ex As Exception
            ' On an error the controls built so far stay on the panel; the Finally block still
            ' resumes layout and restores the flag.
            gLogs.WriteToLog(ex, True, "")
        Finally
            Panel1.ResumeLayout()
            _isLoading = wasLoading
        End Try
    End Sub

    ''' <summary>Removes every field control, label and button the panel built.</summary>
    Private Sub ClearFieldControls()
        ' Controls are gathered first, because removing from Panel1.Controls while enumerating it
        ' would break the loop.
        Dim old As New List(Of Control)
        For Each c As Control In Panel1.Controls
            ' btnCustom stays on the panel, because its Height sizes every custom button and the
            ' row height reserved for them.
            If c IsNot btnCustom Then old.Add(c)
        Next
        For Each c As Control In old
            Panel1.Controls.Remove(c)
            ' Removed controls are disposed so their window handles and fonts are released, not
            ' just detached.
            c.Dispose()
        Next
        _hiddenValues.Clear()
        _fieldCodes.Clear()
        _comboValues.Clear()
        ' AddFieldControl raises this to the rightmost control edge, so it restarts at 0 for each
        ' build.
        LastCtrlRight = 0
    End Sub

    Private Function AddFieldLabel(ByVal fld As String, ByVal caption As String, ByVal left As Integer, ByVal top As Integer, ByVal isRequired As Boolean) As Label
        ' Top + 3 lines the text up with a 22-pixel control. UseMnemonic = False shows "&" in
        ' captions literally.
        Dim lbl As New Label With {.Name = "lbl" & fld, .Text = caption, .Left = left, .Top = top + 3,
                                   .Width = LABEL_WIDTH - 6, .Height = 17, .AutoEllipsis = True, .BackColor = Color.Transparent, .UseMnemonic = False}
        Panel1.Controls.Add(lbl)
        ' A bold font marks a required field; UpdateRequiredFieldStatus later swaps this font to
        ' change the status.
        If isRequired Then lbl.Font = New Font(lbl.Font, FontStyle.Bold)
        Return lbl
    End Function

    Private Sub AddSectionLabel(ByVal caption As String, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer)
        Dim lbl As New Label With {.Name = "lblSection" & caption, .Text = caption, .Left = left, .Top = top + 4, .Width = width,
                                   .Height = 20, .ForeColor = Color.White, .BackColor = Color.SteelBlue, .UseMnemonic = False}
        lbl.Font = New Font(lbl.Font, FontStyle.Bold)
        Panel1.Controls.Add(lbl)
    End Sub

    ''' <summary>
    ''' Adds the field's control for its code and returns the height it takes. A cbo-refresh combo
    ''' gets an add/edit button, txt-btn(-ro) a browse button, txt-clr a colour button beside it.
    ''' </summary>
    Private Function AddFieldControl(ByVal fld As String, ByVal code As String, ByVal caption As String, ByVal fldType As String,
                                     ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal tabCtr As Integer,
                                     ByVal customButtons As String) As Integer
        Dim height As Integer = 22
        Dim sideButton As String = ""
        Dim ctrl As Control
        ' The code is recorded before any control is made, so HasField and FieldControlCode know
        ' web fields too.
        _fieldCodes(fld) = code
        If code.StartsWith("web") Then
            AddWebBrowserControl(fld, 200, width, top, left, tabCtr, customButtons.Replace(";", "|"))
            ' Web fields are a fixed 200 pixels high. They return early and skip the shared
            ' settings, the MouseUp handler and LastCtrlRight below.
            Return 200
        ElseIf code = "chktxt" Then
            Dim chk As New CheckBox With {.Text = caption, .AutoSize = False, .UseMnemonic = False}
            AddHandler chk.CheckedChanged, AddressOf FieldCheckChanged
            ctrl = chk
        ElseIf code.StartsWith("cbo") Then
            ' The DropDown style lets the user type values that are not in the list;
            ' FieldComboLeave reports those.
            Dim cbo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown}
            AddHandler cbo.SelectionChangeCommitted, AddressOf FieldComboCommitted
            AddHandler cbo.Leave, AddressOf FieldComboLeave
            If code = "cbo-refresh" Then sideButton = "btnAdd"
            ctrl = cbo
        ElseIf code.StartsWith("lst") Then
            Dim lst As New ListBox With {.IntegralHeight = False}
            AddHandler lst.DoubleClick, AddressOf FieldListDoubleClick
            ' Plain "lst" has no "-", so LinesOf falls back to 4 lines: 4 * 15 + 6 = 66 pixels.
            height = LinesOf(code, 4) * LINE_HEIGHT + 6
            ctrl = lst
        Else
            Dim txt As New TextBox
            If code.StartsWith("txt-script") Then
                txt.Multiline = True : txt.WordWrap = False : txt.ScrollBars = ScrollBars.Both
                txt.AcceptsReturn = True : txt.AcceptsTab = True
                txt.Font = New Font(FontFamily.GenericMonospace, 9)
                ' txt-script-5 gives 5 * 15 + 8 = 83 pixels; without a number, 3 lines give 53.
                height = LinesOf(code, 3) * LINE_HEIGHT + 8
            ElseIf code.StartsWith("txt-m") Then
                txt.Multiline = True : txt.ScrollBars = ScrollBars.Vertical : txt.AcceptsReturn = True
                ' Every character after "txt" counts as one line. "txt-m" gives 2 lines (38
                ' pixels) and "txt-mmm" gives 4 lines (68 pixels).
                height = (code.Length - 3) * LINE_HEIGHT + 8
            End If
            ' IMAGE fields are always read-only, whatever their code.
            txt.ReadOnly = code.EndsWith("-ro") OrElse fldType.ToUpper = "IMAGE"
            If code.StartsWith("txt-btn") Then sideButton = "btnBrowse"
            If code = "txt-clr" Then sideButton = "btnColor"
            AddHandler txt.Leave, AddressOf FieldTextLeave
            ' An empty menu keeps Mono's own text menu from hiding the defaults menu of DefaultValueAdd.
            txt.ContextMenu = New ContextMenu
            ctrl = txt
        End If
        With ctrl
            .Name = fld
            .Tag = code
            .Left = left
            .Top = top
            ' A side button takes 30 pixels: the control is shortened, and the 28-pixel button
            ' sits at left + width - 28, leaving a 2-pixel gap.
            .Width = If(sideButton.Length > 0, width - 30, width)
            .Height = height
            .TabIndex = tabCtr
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top
        End With
        ' Every non-web field control, of any kind, gets the defaults menu on mouse-up.
        AddHandler ctrl.MouseUp, AddressOf DefaultValueAdd
        Panel1.Controls.Add(ctrl)
        If sideButton.Length > 0 Then
            ' The button's Tag carries the field name, which FieldButtonClick uses. Its Name
            ' prefix selects the action and lets EnableControl find it.
            Dim btn As New Button With {.Name = sideButton & fld, .Tag = fld, .Text = If(sideButton = "btnAdd", "+", "..."),
                                        .Left = left + width - 28, .Top = top, .Width = 28, .Height = 22, .TabStop = False}
            AddHandler btn.Click, AddressOf FieldButtonClick
            Panel1.Controls.Add(btn)
        End If
        ' The right edge includes the side button, since width is the full slot before it was
        ' shortened.
        LastCtrlRight = Math.Max(LastCtrlRight, left + width)
        Return height
    End Function

    ''' <summary>The number at the end of a code such as txt-script-5 or lst-8.</summary>
    Private Function LinesOf(ByVal code As String, ByVal defaultLines As Integer) As Integer
        ' With no "-", LastIndexOf gives -1, so the whole code is tested and is not numeric.
        Dim lastPart As String = code.Substring(code.LastIndexOf("-"c) + 1)
        ' A number below 1 is raised to 1, so "lst-0" still shows one line.
        Return If(IsNumeric(lastPart), Math.Max(1, CInt(lastPart)), defaultLines)
    End Function

    Private Function WidthFactor(ByVal s As String) As Double
        Dim d As Double
        ' The invariant culture parses "0.5" the same in every locale. Blank, zero, negative or
        ' non-numeric entries count as 1.
        If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) AndAlso d > 0 Then Return d
        Return 1
    End Function

    Private Function Part(ByVal arr() As String, ByVal idx As Integer) As String
        ' Shorter design strings are treated as blank entries, and every entry is trimmed.
        If arr Is Nothing OrElse idx > arr.GetUpperBound(0) Then Return ""
        Return arr(idx).Trim
    End Function

    ''' <summary>
    ''' Adds the pipe-delimited custom buttons below a field's label, one under the other; a click
    ''' raises _ButtonClickCustom with the field and the caption.
    ''' </summary>
    Private Sub AddCustomButton(ByVal customButtons As String, ByVal fldName As String, ByVal b As Boolean, ByVal topPosition As Int32, ByVal leftPosition As Int32, ByVal btnWidth As Int32)
        ' The counter makes button names unique per field; it advances only for captions that are
        ' kept.
        Dim ii As Integer = 0
        For Each caption As String In customButtons.Split("|"c)
            ' Blank entries, for example from ";;", make no button.
            If caption.Trim.Length = 0 Then Continue For
            Dim btn As New Button With {.Name = "btnCustom" & fldName & "_c" & ii.ToString, .Text = caption.Trim, .Tag = fldName,
                                        .Left = leftPosition, .Top = topPosition, .Width = btnWidth, .Height = btnCustom.Height,
                                        .TabStop = False, .FlatStyle = FlatStyle.Flat, .BackColor = Color.WhiteSmoke}
            AddHandler btn.Click, AddressOf CustomButtonClick
            Panel1.Controls.Add(btn)
            ' The buttons are brought to the front so they stay above any control overlapping the
            ' label column.
            btn.BringToFront()
            ' Buttons are stacked 4 pixels apart, the same spacing LoadFieldControls uses to size
            ' the row.
            topPosition += btn.Height + 4
            ii += 1
        Next
    End Sub

#End Region

#Region "Values"

    ''' <summary>A control of the panel by name (a field, or "lbl" + field for its label); Nothing if absent.</summary>
    Friend Function FindMyControl(ByVal controlName As String) As Control
        ' Child containers are searched too, and the first match is returned.
        Dim found() As Control = Panel1.Controls.Find(controlName, True)
        If found.Length > 0 Then Return found(0)
        Return Nothing
    End Function

    ''' <summary>True when the panel holds the field (as a control or as a hidden value).</summary>
    Friend Function HasField(ByVal fieldName As String) As Boolean
        ' Hidden IMAGE fields and names missing from the design give False.
        Return _fieldCodes.ContainsKey(fieldName) OrElse _hiddenValues.ContainsKey(fieldName)
    End Function

    ''' <summary>The control code of a field on the panel ("" when it has no control).</summary>
    Friend Function FieldControlCode(ByVal fieldName As String) As String
        Dim code As String = ""
        _fieldCodes.TryGetValue(fieldName, code)
        ' TryGetValue leaves Nothing on a miss, which becomes "".
        Return If(code, "")
    End Function

    Private Function FieldControl(ByVal fieldName As String) As Control
        ' Only names recorded as fields are looked up, so a label or button name never comes back
        ' as a field control.
        If Not _fieldCodes.ContainsKey(fieldName) Then Return Nothing
        Return FindMyControl(fieldName)
    End Function

    ''' <summary>The text value of a field: check boxes give Yes/No, list boxes their items joined by "; ".</summary>
    Friend Function GetFieldValue(ByVal fieldName As String) As String
        Try
            Dim ctrl As Control = FieldControl(fieldName)
            ' A field without a control gives its held value, and an unknown name gives "".
            If ctrl Is Nothing Then
                Dim v As String = ""
                _hiddenValues.TryGetValue(fieldName, v)
                Return If(v, "")
            End If
            If TypeOf ctrl Is CheckBox Then Return If(DirectCast(ctrl, CheckBox).Checked, "Yes", "No")
            If TypeOf ctrl Is ListBox Then
                Dim items As New List(Of String)
                For Each it As Object In DirectCast(ctrl, ListBox).Items
                    items.Add(it.ToString)
                Next
                ' Items joined with "; " split back into the same items in SetFieldValue, which
                ' splits on ";" and trims. For example, "a; b" becomes the items a and b.
                Return String.Join("; ", items)
            End If
            If TypeOf ctrl Is WebBrowser Then Return If(DirectCast(ctrl, WebBrowser).DocumentText, "")
            Return If(ctrl.Text, "")
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, fieldName)
            Return ""
        End Try
    End Function

    ''' <summary>Puts a value into a field, formatted by the code n0, n2 (numbers) or d (short date).</summary>
    Friend Sub SetFieldValue(ByVal value As String, ByVal fieldName As String, Optional ByVal formatCode As String = "")
        Dim wasLoading As Boolean = _isLoading
        Try
            ' The flag keeps CheckedChanged from reporting the change as the user's.
            _isLoading = True
            value = gText.FormatDisplayText(value, formatCode)
            Dim ctrl As Control = FieldControl(fieldName)
            If ctrl Is Nothing Then
                ' Only held fields are updated, so unknown names are ignored and no new hidden
                ' value is created here.
                If _hiddenValues.ContainsKey(fieldName) Then _hiddenValues(fieldName) = value
            ElseIf TypeOf ctrl Is CheckBox Then
                ' Only "Yes" or "True", in any case, check the box; every other value clears it.
                DirectCast(ctrl, CheckBox).Checked = value.Equals("Yes", StringComparison.OrdinalIgnoreCase) OrElse value.Equals("True", StringComparison.OrdinalIgnoreCase)
            ElseIf TypeOf ctrl Is ListBox Then
                Dim lst As ListBox = DirectCast(ctrl, ListBox)
                lst.Items.Clear()
                For Each s As String In value.Split(";"c)
                    If s.Trim.Length > 0 Then lst.Items.Add(s.Trim)
                Next
            ElseIf TypeOf ctrl Is WebBrowser Then
                DirectCast(ctrl, WebBrowser).DocumentText = value
            Else
                ' Mono keeps a combo's selection when its text is set, so picking that item again would not show it.
                If TypeOf ctrl Is ComboBox Then DirectCast(ctrl, ComboBox).SelectedIndex = -1
                ctrl.Text = value
                ' The value is recorded as already reported, so leaving the combo unchanged later
                ' raises no change event.
                If TypeOf ctrl Is ComboBox Then _comboValues(fieldName) = value
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, fieldName)
        Finally
            _isLoading = wasLoading
        End Try
    End Sub

    ''' <summary>Replaces the items of a combo or list-box field (the text of a combo is kept).</summary>
    Friend Sub FillComboListBox(ByVal list As IList, ByVal fieldName As String, ByVal b1 As Boolean, ByVal b2 As Boolean)
        Dim wasLoading As Boolean = _isLoading
        Try
            _isLoading = True
            Dim ctrl As Control = FieldControl(fieldName)
            If TypeOf ctrl Is ComboBox Then
                Dim cbo As ComboBox = DirectCast(ctrl, ComboBox)
                ' The text is saved first because clearing the items can clear it.
                Dim keep As String = cbo.Text
                cbo.BeginUpdate()
                cbo.Items.Clear()
                If list IsNot Nothing Then
                    For Each it As Object In list
                        Dim s As String = If(it Is Nothing, "", it.ToString)
                        ' The combo drops empty and repeated entries; the list box below drops
                        ' only empty ones.
                        If s.Length > 0 AndAlso Not cbo.Items.Contains(s) Then cbo.Items.Add(s)
                    Next
                End If
                cbo.EndUpdate()
                cbo.Text = keep
            ElseIf TypeOf ctrl Is ListBox Then
                Dim lst As ListBox = DirectCast(ctrl, ListBox)
                lst.Items.Clear()
                If list IsNot Nothing Then
                    For Each it As Object In list
                        If it IsNot Nothing AndAlso it.ToString.Length > 0 Then lst.Items.Add(it.ToString)
                    Next
                End If
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, fieldName)
        Finally
            _isLoading = wasLoading
        End Try
    End Sub

    ''' <summary>The items of a list-box (or combo) field; selectedIndex gets the selected item's index.</summary>
    Friend Function GetListBoxValues(ByRef selectedIndex As Integer, ByVal fieldName As String) As ArrayList
        Dim items As New ArrayList
        ' The index is -1 when the field is unknown or is neither a list nor a combo.
        selectedIndex = -1
        Dim ctrl As Control = FieldControl(fieldName)
        If TypeOf ctrl Is ListBox Then
            ' The items are copied, so changing the returned list does not change the control.
            items.AddRange(DirectCast(ctrl, ListBox).Items)
            selectedIndex = DirectCast(ctrl, ListBox).SelectedIndex
        ElseIf TypeOf ctrl Is ComboBox Then
            items.AddRange(DirectCast(ctrl, ComboBox).Items)
            selectedIndex = DirectCast(ctrl, ComboBox).SelectedIndex
        End If
        Return items
    End Function

    Friend Sub SetFieldTextColor(ByVal textColor As Color, ByVal fieldName As String, ByVal b As Boolean)
        Dim ctrl As Control = FieldControl(fieldName)
        ' Fields without a control are left unchanged.
        If ctrl IsNot Nothing Then ctrl.ForeColor = textColor
    End Sub

    ''' <summary>Shows the field as required (bold label) or not.</summary>
    Friend Sub UpdateRequiredFieldStatus(ByVal isRequired As Boolean, ByVal fieldName As String, ByVal b As Boolean)
        Dim lbl As Control = FindMyControl("lbl" & fieldName)
        ' This also works for row members after the first, whose hidden labels carry the same
        ' "lbl" + field name.
        If lbl IsNot Nothing Then lbl.Font = New Font(lbl.Font, If(isRequired, FontStyle.Bold, FontStyle.Regular))
    End Sub

    ''' <summary>Enables or disables a field's control and the button beside it.</summary>
    Friend Sub EnableControl(ByVal fieldName As String, ByVal fieldType As String, ByVal enabled As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean)
        Dim ctrl As Control = FieldControl(fieldName)
        If ctrl Is Nothing Then Exit Sub
        ctrl.Enabled = enabled
        ' Only the side buttons made by AddFieldControl are switched; custom buttons under the
        ' label keep their state.
        For Each prefix As String In New String() {"btnAdd", "btnBrowse", "btnColor"}
            Dim btn As Control = FindMyControl(prefix & fieldName)
            If btn IsNot Nothing Then btn.Enabled = enabled
        Next
    End Sub

#End Region

#Region "Field events"

    Private Sub FieldCheckChanged(sender As Object, e As EventArgs)
        If _isLoading Then Exit Sub
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        RaiseEvent _CheckBoxValueChanged(chk.Name, chk.Checked)
    End Sub

    Private Sub FieldComboCommitted(sender As Object, e As EventArgs)
        If _isLoading Then Exit Sub
        Dim cbo As ComboBox = DirectCast(sender, ComboBox)
        ' The picked item is preferred, and the typed text is used when no item is selected.
        ComboValueChosen(cbo.Name, If(cbo.SelectedItem IsNot Nothing, cbo.SelectedItem.ToString, cbo.Text))
    End Sub

    ''' <summary>Reports every combo whose text changed unreported (picked by keyboard or typed, then saved without leaving it).</summary>
    Friend Sub CommitComboValues()
        ' ComboValueChosen writes only _comboValues, so _fieldCodes can be enumerated safely while
        ' events are raised.
        For Each fld As String In _fieldCodes.Keys
            Dim cbo As ComboBox = TryCast(FieldControl(fld), ComboBox)
            If cbo IsNot Nothing Then FieldComboLeave(cbo, EventArgs.Empty)
        Next
    End Sub

    Private Sub FieldComboLeave(sender As Object, e As EventArgs)
        Dim cbo As ComboBox = DirectCast(sender, ComboBox)
        Dim last As String = ""
        _comboValues.TryGetValue(cbo.Name, last)
        ' A combo never reported counts as "", so an empty, untouched combo reports nothing.
        If cbo.Text <> If(last, "") Then ComboValueChosen(cbo.Name, cbo.Text)
    End Sub

    Private Sub ComboValueChosen(ByVal fieldName As String, ByVal value As String)
        ' The value is recorded before raising, so a handler that triggers CommitComboValues or a
        ' leave does not report it again.
        _comboValues(fieldName) = value
        RaiseEvent _ComboBoxValueChanged(fieldName, value)
    End Sub

    Private Sub FieldListDoubleClick(sender As Object, e As EventArgs)
        Dim lst As ListBox = DirectCast(sender, ListBox)
        ' The Enabled state is passed along so the handler can ignore double-clicks on a disabled
        ' list.
        RaiseEvent _ListBoxDoubleClick(lst.Name, lst.Enabled)
    End Sub

    Private Sub FieldTextLeave(sender As Object, e As EventArgs)
        Dim ctrl As Control = DirectCast(sender, Control)
        ' Raised on every leave, whether or not the text changed.
        RaiseEvent _TextBoxLostFocus(ctrl.Name, ctrl.Text)
    End Sub

    ''' <summary>
    ''' The button beside a field: add/edit (the host may hand back a new value, which is then
    ''' reported as a combo choice), browse, or colour.
    ''' </summary>
    Private Sub FieldButtonClick(sender As Object, e As EventArgs)
        Dim btn As Button = DirectCast(sender, Button)
        Dim fld As String = btn.Tag.ToString
        If btn.Name.StartsWith("btnAdd") Then
            ' navValue is read again after the event, so a value the handler hands back is written
            ' and reported. If it is left at the current non-empty value, that value is set again
            ' and reported; an empty one changes nothing.
            Dim navValue As String = GetFieldValue(fld)
            RaiseEvent _RequestRefreshAddEditItem(navValue, fld)
            If Not String.IsNullOrEmpty(navValue) Then
                SetFieldValue(navValue, fld)
                ComboValueChosen(fld, navValue)
            End If
        ElseIf btn.Name.StartsWith("btnColor") Then
            ' Any button name that is not btnAdd or btnColor is treated as the browse button.
            RaiseEvent _ButtonClickColor(fld, GetFieldValue(fld))
        Else
            RaiseEvent _ButtonClickBrowse(fld)
        End If
    End Sub

    Private Sub CustomButtonClick(sender As Object, e As EventArgs)
        Dim btn As Button = DirectCast(sender, Button)
        ' Tag holds the field name and Text the caption; both were set in AddCustomButton.
        RaiseEvent _ButtonClickCustom(btn.Tag.ToString, btn.Text)
    End Sub

#End Region

End Class
