''' <summary>
''' Common dialogs: open/save, font, colour and list pickers.
''' </summary>
Friend Module gDialogs

    ''' <summary>Turns ".mdb|.sdb" or "*.html" into a dialog filter.</summary>
    Private Function DialogFilter(ByVal filter As String) As String
        ' A string that already contains "(" and "|" is taken as a finished dialog filter and
        ' passed through unchanged.
        If filter.Contains("(") AndAlso filter.Contains("|") Then Return filter
        Dim parts As New List(Of String)
        ' Example: ".mdb|.sdb" gives "Files (*.mdb;*.sdb)|*.mdb;*.sdb|All Files (*.*)|*.*". A
        ' leading "*" is trimmed and a missing dot is added, so "*.html", ".html" and "html" all
        ' become "*.html".
        For Each ext As String In filter.Split("|"c, ";"c)
            ext = ext.Trim.TrimStart("*"c)
            If ext.Length = 0 Then Continue For
            If Not ext.StartsWith(".") Then ext = "." & ext
            parts.Add("*" & ext)
        Next
        ' An empty or all-blank filter leaves only the All Files choice.
        If parts.Count = 0 Then Return "All Files (*.*)|*.*"
        Return "Files (" & String.Join(";", parts) & ")|" & String.Join(";", parts) & "|All Files (*.*)|*.*"
    End Function

    Friend Function ShowOpenDialog(ByVal title As String, ByVal filter As String, Optional ByVal startPath As String = "", Optional ByVal multiSelect As Boolean = False) As String
        ' CheckFileExists makes the dialog refuse a typed name that is not an existing file.
        Using dlg As New OpenFileDialog With {.Title = title, .Filter = DialogFilter(filter), .CheckFileExists = True}
            ' A startPath that is empty or not an existing folder is ignored, and the dialog opens
            ' in its own default folder.
            If startPath.Length > 0 AndAlso System.IO.Directory.Exists(startPath) Then dlg.InitialDirectory = startPath
            ' Only FileName is returned, and "" after Cancel.
            If dlg.ShowDialog = DialogResult.OK Then Return dlg.FileName
        End Using
        Return ""
    End Function

    Friend Function ShowSaveDialog(ByVal title As String, ByVal ext As String, Optional ByVal startPath As String = "", Optional ByVal defaultName As String = "") As String
        ' OverwritePrompt asks the user to confirm before an existing file can be chosen.
        Using dlg As New SaveFileDialog With {.Title = title, .Filter = DialogFilter(ext), .FileName = defaultName, .OverwritePrompt = True}
            If startPath.Length > 0 AndAlso System.IO.Directory.Exists(startPath) Then dlg.InitialDirectory = startPath
            If dlg.ShowDialog = DialogResult.OK Then Return dlg.FileName
        End Using
        Return ""
    End Function

    ''' <summary>Font and colour dialog; when OK, the control takes the font and colour.</summary>
    Friend Function ShowFontDialog(ByVal ctrl As Control) As Boolean
        ' The dialog opens with the control's current font and colour, and the control is only
        ' changed on OK.
        Using dlg As New FontDialog With {.ShowColor = True, .Font = ctrl.Font, .Color = ctrl.ForeColor}
            If dlg.ShowDialog = DialogResult.OK Then
                ctrl.Font = dlg.Font
                ctrl.ForeColor = dlg.Color
                Return True
            End If
        End Using
        Return False
    End Function

    Friend Function ShowColorDialog(ByVal start As Color, ByVal fullOpen As Boolean) As Color
        Using dlg As New ColorDialog With {.Color = start, .FullOpen = fullOpen}
            ' Cancel returns the start colour, so the caller sees no change.
            If dlg.ShowDialog = DialogResult.OK Then Return dlg.Color
        End Using
        Return start
    End Function

    Friend Function ShowCheckListBox(ByVal items As ArrayList, ByVal checkedItems As ArrayList, ByVal title As String,
                                     ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean) As ArrayList
        Using dlg As New dlgCheckList(items, checkedItems, title)
            ' Returns Nothing on cancel; otherwise it returns dlgCheckList's CheckedValues.
            If dlg.ShowDialog = DialogResult.OK Then Return dlg.CheckedValues
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user pick one item: items is a DataTable (the column at displayColIdx is shown and
    ''' returned), a pipe-delimited string or an ArrayList. Returns "" when cancelled.
    ''' </summary>
    Friend Function ShowListBox(ByVal items As Object, ByVal selected As String, ByVal prompt As String, Optional ByVal displayColIdx As Integer = 0) As String
        Dim texts As New List(Of String)
        If TypeOf items Is DataTable Then
            For Each rw As DataRow In CType(items, DataTable).Rows
                ' A DBNull cell shows as an empty string, because DBNull.ToString returns "".
                texts.Add(rw(displayColIdx).ToString)
            Next
        ElseIf TypeOf items Is String Then
            texts.AddRange(CStr(items).Split("|"c))
        ElseIf items IsNot Nothing Then
            ' Any other non-Nothing object is enumerated item by item, and each item is shown as
            ' its ToString.
            For Each item As Object In items
                texts.Add(item.ToString)
            Next
        End If
        Using frm As New Form With {.Text = prompt, .Size = New Size(380, 420), .StartPosition = FormStartPosition.CenterParent,
                                    .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
            Dim lst As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
            lst.Items.AddRange(texts.ToArray)
            ' IndexOf returns -1 when selected is not in the list, which leaves nothing selected.
            ' When texts repeat, the first match is selected.
            lst.SelectedIndex = texts.IndexOf(selected)
            ' RightToLeft flow places Cancel, which is added first, at the right edge, with OK to
            ' its left.
            Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            pnl.Controls.AddRange(New Control() {btnCancel, btnOK})
            ' The Fill list is added before the bottom panel and the top label. The docked
            ' controls therefore claim their strips first, and the list takes only the space left
            ' between them.
            frm.Controls.Add(lst)
            frm.Controls.Add(pnl)
            frm.Controls.Add(New Label With {.Text = prompt, .Dock = DockStyle.Top, .Height = 24})
            frm.AcceptButton = btnOK
            frm.CancelButton = btnCancel
            ' A double-click on an item closes the form with OK, the same as the OK button. A
            ' double-click on empty space does nothing.
            AddHandler lst.DoubleClick, Sub() If lst.SelectedIndex >= 0 Then frm.DialogResult = DialogResult.OK
            ' OK with nothing selected returns "", the same as Cancel.
            If frm.ShowDialog = DialogResult.OK AndAlso lst.SelectedIndex >= 0 Then Return lst.SelectedItem.ToString
        End Using
        Return ""
    End Function

End Module
