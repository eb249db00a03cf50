' Shows a web browser field on the panel with a column of action buttons under its label, and
' sends those buttons and a right-click menu to per-field actions. AddWebBrowserControl names each
' action button btnCustom plus the field name plus an index. WebBrowserButtonClick strips that
' prefix and suffix to get the field name back, then acts on the button text. Each browser keeps
' its zoom level as text in its Tag and shows it in its label. DefaultValueAdd records the
' right-clicked control's name in _ctrlClicked, which the menu handlers read afterwards, so the
' menu must be opened there before they run.
Partial Class ctrlFlds
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rightmost edge, in panel pixels, of the fields added so far; AddWebBrowserControl only
    ''' raises it and never lowers it.
    ''' </summary>
    Friend LastCtrlRight As Int32
    ''' <summary>
    ''' When True, DefaultValueAdd opens no context menu.
    ''' </summary>
    Private _isPageModeNone As Boolean
    ''' <summary>
    ''' Name of the control last right-clicked; DefaultValueAdd sets it, the menu handlers read it,
    ''' and DefaultValueUpdate empties it.
    ''' </summary>
    Private _ctrlClicked As String

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCustom As System.Windows.Forms.Button
    Friend WithEvents mnuDefaults As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miSearchList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepList As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miRefreshList As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' called to build a WebBrowser control on the panel
    ''' </summary>
    ''' <param name="fldName"></param>
    ''' <param name="rowHeight"></param>
    ''' <param name="fldWidth"></param>
    ''' <param name="topPosition"></param>
    ''' <param name="leftPosition"></param>
    ''' <param name="tabCtr"></param>
    ''' <param name="customButtons">pipe-delim: Text1|Text2|Text3</param>
    Private Sub AddWebBrowserControl(fldName As String, rowHeight As Int32, fldWidth As Int32, topPosition As Int32,
                                     leftPosition As Int32, tabCtr As Int32, Optional customButtons As String = "")

        Dim ctrlNew As New System.Windows.Forms.WebBrowser
        Dim ii As Int32 = 0

        Try
            ' The browser joins Panel1 before its properties are set, so it stays on the panel
            ' even if a later step throws.
            Panel1.Controls.Add(ctrlNew)

            With ctrlNew
                .Name = fldName
                ' Leaves a two-pixel gap below the browser within its row.
                .Height = rowHeight - 2
                .Width = fldWidth
                .Top = topPosition
                .Left = leftPosition
                .TabStop = True
                .TabIndex = tabCtr
                .ForeColor = Color.Black
                .BackColor = Color.White
                .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                ' Tag starts empty, which PerformZoom reads as 100 percent, so the first zoom step
                ' gives 110 or 90.
                .Tag = ""
                .Visible = True
                ' Example: Left 120 and Width 400 give 520, which replaces LastCtrlRight only if
                ' that was smaller.
                Dim rightEdge As Int32 = .Left + .Width
                If rightEdge > Me.LastCtrlRight Then Me.LastCtrlRight = rightEdge
            End With

            Dim lblWebBrowser As Control = Nothing
            Dim myLabel As Label = Nothing
            ' Buttons are placed relative to the field's label, named lbl plus the field name;
            ' without that label the browser stays but gets no buttons.
            lblWebBrowser = Me.FindMyControl("lbl" & fldName)
            If lblWebBrowser IsNot Nothing Then
                myLabel = lblWebBrowser
            Else
                Exit Sub
            End If
            ' intTop starts 4 pixels below the label top and grows before each button is placed,
            ' so the first button sits one button height plus 10 pixels below the label top.
            Dim intTop As Int32 = myLabel.Top + 4
            Dim btnLeft As Int32 = myLabel.Left
            Dim btnWidth As Int32 = 0

            Dim myfont As New Drawing.Font(Font.Name, 8.25, FontStyle.Regular)
            ' The six fixed actions; their lower-cased texts must match the cases in
            ' WebBrowserButtonClick.
            Dim arrBtnTxt As String() = "Import|Clear|View|Print|Zoom In|Zoom Out".Split("|")
            ' Finds the widest text that still fits the label: each width is the measured text
            ' plus 24 pixels, kept only if below the label width minus 4. Example: with a label
            ' 100 wide, a text measuring 60 gives 84 and counts, while one measuring 80 gives 104
            ' and is ignored.
            For ii = 0 To arrBtnTxt.GetUpperBound(0)
                Dim btnWid As Int32 = gText.MeasureTextLength(arrBtnTxt(ii).Trim, myfont)
                btnWid += 24
                If btnWid < myLabel.Width - 4 Then
                    If btnWid > btnWidth Then
                        btnWidth = btnWid
                    End If
                End If
            Next
            ' If no text fits, the buttons fall back to the label width less one pixel.
            If btnWidth = 0 Then
                btnWidth = myLabel.Width - 1
                btnLeft = myLabel.Left
            End If

            For ii = 0 To arrBtnTxt.GetUpperBound(0)
                Const customBtnName As String = "btnCustom"
                Dim btnTxt As String = arrBtnTxt(ii).Trim
                Dim btnAdd As New Button
                Panel1.Controls.Add(btnAdd)
                With btnAdd
                    ' Example: the View button, index 2, of field Notes is named btnCustomNotes_2;
                    ' WebBrowserButtonClick depends on this pattern.
                    .Name = customBtnName & fldName & "_" & ii.ToString
                    .UseMnemonic = True
                    .Text = btnTxt
                    .TabStop = False
                    .Tag = ""
                    ' Both sizes come from the btnCustom template, but Width is replaced below by
                    ' btnWidth, so only the template height is kept.
                    .Height = btnCustom.Height
                    .Width = btnCustom.Width
                    .Font = myfont
                    .Left = btnLeft
                    .Width = btnWidth
                    ' Each button sits its own height plus 6 pixels below the previous one.
                    intTop += (.Height + 6)
                    .Top = intTop
                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                    .FlatStyle = FlatStyle.Flat
                    .BackColor = Color.WhiteSmoke
                    .BringToFront()
                    .Visible = True
                End With
                ' All six buttons share one handler, which tells them apart by their text.
                AddHandler btnAdd.Click, AddressOf WebBrowserButtonClick
            Next
            Erase arrBtnTxt
            'Now, do any custom buttons
            If customButtons.Length > 0 Then
                intTop = intTop + 4
                AddCustomButton(customButtons, fldName, False, intTop, btnLeft, btnWidth)
            End If

        Catch ex As Exception
            ' Failures are logged, not raised, so a partly built field can stay on the panel.
            gLogs.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub WebBrowserButtonClick(sender As Object, e As System.EventArgs)
        Dim btn As Windows.Forms.Button = DirectCast(sender, Button)
        Dim btnTxt As String = btn.Text.ToLower
        ' Gets the field name back: btnCustomNotes_2 becomes Notes_2, then is cut at the last
        ' underscore to Notes, so underscores inside the field name survive.
        Dim btnName As String = btn.Name.Replace("btnCustom", "")
        If btnName.Contains("_") Then
            btnName = btnName.Substring(0, btnName.LastIndexOf("_"))
        End If
        ' Compares against the lower-cased text, so it depends on the fixed texts set in
        ' AddWebBrowserControl.
        Select Case btnTxt
            Case "import"
                ' An empty path means no file was chosen, and the field is left unchanged.
                Dim fl As String = gDialogs.ShowOpenDialog("Select an HTML File", "*.html", "", False)
                If fl.Length > 0 Then
                    ' The whole file is read as text and passed to SetFieldValue for this field.
                    Dim s As String = System.IO.File.ReadAllText(fl)
                    SetFieldValue(s, btnName, "")
                End If
                Exit Select
            Case "clear"
                ' The field is emptied only after the user confirms.
                If MessageBox.Show("Are you sure you want to clear the data?", "Clear All?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    SetFieldValue("", btnName, "")
                End If
                Exit Select
            Case "view"
                ' The field's content is written to a new temporary .html file, which is then
                ' launched; an empty field or an empty temp path does nothing.
                Dim s As String = GetFieldValue(btnName)
                If s.Length > 0 Then
                    Dim fileTo As String = gFiles.CreateTempDirTempFile(".html", "", "")
                    If fileTo.Length > 0 Then
                        System.IO.File.WriteAllText(fileTo, s)
                        If System.IO.File.Exists(fileTo) Then
                            Call gFiles.LaunchFile(fileTo, 0, False)
                        End If
                    End If
                End If
                Exit Select
            Case "print"
                Dim ctrl As Control = Me.FindMyControl(btnName)
                If ctrl IsNot Nothing Then
                    ' Only a WebBrowser is printed; any other control with that name is ignored.
                    If TypeOf ctrl Is WebBrowser Then
                        Dim s As WebBrowser = DirectCast(ctrl, WebBrowser)
                        s.ShowPrintPreviewDialog()
                    End If
                End If
                Exit Select
            Case "zoom in"
                PerformZoom(btnName, True)
                Exit Select
            Case "zoom out"
                PerformZoom(btnName, False)
                Exit Select
        End Select
    End Sub

    Private Sub PerformZoom(fieldName As String, zoomIn As Boolean)
        Try
            Dim ctrl As Control = Me.FindMyControl(fieldName)
            If ctrl IsNot Nothing Then
                If TypeOf ctrl Is WebBrowser Then
                    ' Zoom is a percentage held as text in the control's Tag; a missing or
                    ' non-numeric Tag counts as 100.
                    Dim zoom As Int32 = 100
                    If ctrl.Tag IsNot Nothing Then
                        If IsNumeric(ctrl.Tag.ToString) Then
                            zoom = CInt(ctrl.Tag.ToString)
                        End If
                    End If
                    ' Moves in steps of 10; zooming out happens only above 10, so from 20 it goes
                    ' to 10 and then stays there.
                    If zoomIn Then
                        zoom += 10
                    ElseIf zoom > 10 Then
                        zoom -= 10
                    End If
                    ctrl.Tag = zoom.ToString '.Tag is being used to store the updated zoom amount
                    Dim wb As WebBrowser = DirectCast(ctrl, WebBrowser)
                    ' Sends the optical zoom command with the new percentage to the browser's
                    ' ActiveX object.
                    wb.ActiveXInstance.ExecWB(Exec.OLECMDID_OPTICAL_ZOOM, execOpt.OLECMDEXECOPT_PROMPTUSER, zoom,
                                              IntPtr.Zero)

                    Dim lblZoom As Control = Me.FindMyControl("lbl" & fieldName)
                    If lblZoom IsNot Nothing Then
                        Dim lblText As String = lblZoom.Text
                        ' The old suffix from " : " onward is removed first so zooms don't pile
                        ' up, e.g. "Notes : 110%" becomes "Notes : 120%".
                        If lblText.Contains(" : ") Then
                            lblText = lblText.Substring(0, lblText.IndexOf(" : ")).Trim
                        End If
                        lblZoom.Text = lblText & " : " & zoom.ToString & "%"
                    End If
                End If
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Called from external module to perform a select all for that browser control
    ''' </summary>
    ''' <param name="fieldName"></param>
    ''' <returns></returns>
    Friend Function WebBrowserCopyToClipboard(fieldName As String) As Boolean
        ' True only when both commands ran on a WebBrowser; a missing control, another control
        ' type or an exception gives False.
        Dim success As Boolean = False
        Try
            Dim ctrl As Control = Me.FindMyControl(fieldName)
            If ctrl IsNot Nothing Then
                If TypeOf ctrl Is WebBrowser Then
                    Dim wb As WebBrowser = DirectCast(ctrl, WebBrowser)
                    wb.Document.ExecCommand("SelectAll", False, Nothing)
                    wb.Document.ExecCommand("Copy", False, Nothing)
                    success = True
                End If
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
            success = False
        End Try
        Return success
    End Function


    ''' <summary>
    ''' On a right click, remembers the sender's name and opens mnuDefaults at the click point,
    ''' showing the list items only when that control is a ComboBox.
    ''' </summary>
    Private Sub DefaultValueAdd(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        ' A failing statement is skipped and the next one runs.
        On Error Resume Next
        If Not _isPageModeNone Then
            If e.Button = MouseButtons.Right Then
                _ctrlClicked = sender.Name
                Dim ctrl As Control = Me.FindMyControl(_ctrlClicked)
                Dim showListOptions As Boolean = False
                If ctrl IsNot Nothing Then
                    If TypeOf ctrl Is ComboBox Then
                        showListOptions = True
                    End If
                End If
                Me.sepList.Visible = showListOptions
                Me.miSearchList.Visible = showListOptions
                Me.miRefreshList.Visible = showListOptions
                Me.mnuDefaults.Show(sender, e.X, e.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the clicked field's current value as its new default.
    ''' </summary>
    Private Sub miDefaultSet_Click(sender As Object, e As System.EventArgs)
        On Error Resume Next
        Me.mnuDefaults.Close()
        ' _ctrlClicked is emptied after each update, so an empty name means no field is waiting.
        If _ctrlClicked.Length > 0 Then
            Dim s As String = GetFieldValue(_ctrlClicked)
            DefaultValueUpdate(s)
        End If
    End Sub

    ''' <summary>
    ''' Clears the clicked field's default by sending an empty value.
    ''' </summary>
    Private Sub miDefaultClear_Click(sender As Object, e As System.EventArgs)
        If _ctrlClicked.Length > 0 Then
            DefaultValueUpdate("")
        End If
    End Sub

    ''' <summary>
    ''' Reports the new default for the remembered field, then forgets that field.
    ''' </summary>
    Private Sub DefaultValueUpdate(setting As String)
        On Error Resume Next
        UpdateDefaultValueByField(_ctrlClicked, setting)
        _ctrlClicked = ""
    End Sub

    ''' <summary>
    ''' Default changes leave this control only as the _DefaultValueChanged event; nothing is stored
    ''' here.
    ''' </summary>
    Friend Sub UpdateDefaultValueByField(fieldName As String, newDefaultValue As String)
        RaiseEvent _DefaultValueChanged(fieldName, newDefaultValue)
    End Sub

    Private Sub miRefreshList_Click(sender As Object, e As EventArgs)
        Me.mnuDefaults.Close()
        ' Raises _RequestRefreshList only for a ComboBox; the list itself is not touched here.
        Dim ctrl As Control = Me.FindMyControl(_ctrlClicked)
        If ctrl IsNot Nothing Then
            If TypeOf ctrl Is ComboBox Then
                RaiseEvent _RequestRefreshList(_ctrlClicked)
            End If
        End If
    End Sub

    Private Sub miSearchList_Click(sender As Object, e As EventArgs)
        Me.mnuDefaults.Close()
        Dim ctrl As Control = Me.FindMyControl(_ctrlClicked)
        If ctrl IsNot Nothing Then
            Dim cbo As ComboBox = DirectCast(ctrl, ComboBox)
            If cbo IsNot Nothing Then
                ' InputBox returns an empty string on cancel, which ends the search.
                Dim searchTxt As String = InputBox("Search For...", "Enter Text To Find (NOT Case-Sensitive)")
                If searchTxt.Length > 0 Then
                    Dim ii As Int32 = 0
                    searchTxt = searchTxt.ToLower
                    With cbo
                        ' Selects the first item whose text contains the search text, ignoring
                        ' case because both sides are lower-cased; with no match the selection
                        ' stays as it was.
                        For ii = 0 To .Items.Count - 1
                            If .Items(ii).ToString.ToLower.Contains(searchTxt) Then
                                .Text = .Items(ii).ToString
                                .SelectedIndex = ii
                                Exit For
                            End If
                        Next
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Command id that PerformZoom passes to ExecWB.
    ''' </summary>
    Friend Enum Exec As Integer
        OLECMDID_OPTICAL_ZOOM = 63
    End Enum

    ''' <summary>
    ''' Execution options for ExecWB; PerformZoom uses the prompt-user option.
    ''' </summary>
    Private Enum execOpt As Integer
        OLECMDEXECOPT_DODEFAULT = 0 'The object should define the default behavior.
        OLECMDEXECOPT_PROMPTUSER = 1 'A dialog should be shown to the user for input.
        OLECMDEXECOPT_DONTPROMPTUSER = 2 'The command should take place without prompting the user.
        OLECMDEXECOPT_SHOWHELP =
            3 'This option is intended to be used when a Help action is requested by the Help command or button.
    End Enum

#Region "AutoQuote Documents Support"
    ''' <summary>
    ''' Raised by miRefreshList_Click with the name of a ComboBox field.
    ''' </summary>
    Friend Event _RequestRefreshList As _RequestRefreshListEventHandler
#End Region

#Region "DefaultValueEvents"
    ''' <summary>
    ''' Raised by UpdateDefaultValueByField with a field name and its new default, which is empty
    ''' when cleared.
    ''' </summary>
    Friend Event _DefaultValueChanged As _DefaultValueChangedEventHandler
#End Region

#Region "Event Delegates"
    ''' <summary>
    ''' Handler signatures for the control's events; ByRef parameters let a handler pass a value
    ''' back to the code that raised the event.
    ''' </summary>
    Friend Delegate Sub _ButtonClickBrowseEventHandler(fieldName As String)
    Friend Delegate Sub _ButtonClickColorEventHandler(fieldName As String, fieldValue As String)
    Friend Delegate Sub _ButtonClickCustomEventHandler(fieldName As String, buttonText As String)
    Friend Delegate Sub _CheckBoxValueChangedEventHandler(fieldName As String, isChecked As Boolean)
    Friend Delegate Sub _CheckedListBoxClickEventHandler(fieldName As String)
    Friend Delegate Sub _ComboBoxValueChangedEventHandler(fieldName As String, selectedValue As String)
    Friend Delegate Sub _DefaultValueChangedEventHandler(fieldName As String, newValue As String)
    Friend Delegate Sub _ImageChangedEventHandler(imageCleared As Boolean, fieldName As String)
    Friend Delegate Sub _ImageMarkerUpdatedEventHandler(ByRef markerNumber As String, newMarker As Boolean, markerDeleted As Boolean, fieldName As String)
    Friend Delegate Sub _ListBoxDoubleClickEventHandler(fieldName As String, isEnabled As Boolean)
    Friend Delegate Sub _RequestAddAttachmentsEventHandler(ByRef documentsAdded As Boolean, parentKeyID As String, parentTable As String)
    Friend Delegate Sub _RequestAppSettingsActionEventHandler(fieldName As String, actionType As String)
    Friend Delegate Sub _RequestDefaultValueEventHandler(ByRef defaultValue As String, fieldName As String)
    Friend Delegate Sub _RequestLinkListButtonClickEventHandler(fieldName As String, buttonText As String, selectedValue As String)
    Friend Delegate Sub _RequestOpenWebsiteEventHandler(fieldName As String, fieldValue As String)
    Friend Delegate Sub _RequestRTFEditEventHandler(fieldName As String, allowEdit As Boolean)
    Friend Delegate Sub _RequestRefreshAddEditItemEventHandler(ByRef navigatorValue As String, fieldName As String)
    Friend Delegate Sub _RequestRefreshListEventHandler(fieldName As String)
    Friend Delegate Sub _RequestSendEmailEventHandler(fieldName As String, fieldValue As String)
    Friend Delegate Sub _RequestTableListLoadDataEventHandler(ByRef tableName As String, ByRef parentKeyID As String, ByRef parentName As String, fieldName As String)
    Friend Delegate Sub _ScannerTXTFileInfoChangedEventHandler(fileInfo As String)
    Friend Delegate Sub _TextBoxLookupTypeaheadValueEventHandler(ByRef txtBox As System.Windows.Forms.TextBox, fieldName As String, keyCode As Int32)
    Friend Delegate Sub _TextBoxLostFocusEventHandler(fieldName As String, selectedValue As String)
#End Region

End Class
