''' <summary>
''' Hosts one sticky-note text box whose text, font and color persist through gPrefs under the
''' "MainNote" section. InitializeControl loads the saved values into txtNote, copies them into the
''' Friend font fields, then raises _FontStyleChanged, so the container should call it before
''' reading those fields. Text is saved whenever the box loses focus. Font and color are saved only
''' after the font dialog is accepted. A non-right click on print writes the text to a temporary
''' .txt file and opens it, and hovering swaps the hint label.
''' </summary>
Friend Class ctrlMainNote
    Inherits System.Windows.Forms.UserControl
    ' ** Main Access Points and Documentation **
    ' SaveStickyNote - save note
    ' txtNote.Text = Text - assignment is filling note
    ' txtNote_LostFocus - force save
    ' *** CHANGES **********
    '  9/14/97 -Add comments
    ' 10/31/97 -add event to container for the backdoor open

    Dim _sectionKey As String = "MainNote"
    ''' <summary>
    ''' Stands in for each CRLF so the whole note fits in one stored value, and InitializeControl
    ''' swaps it back on load.
    ''' </summary>
    Dim _lineDelim As String = "###^$^###"
    Friend _TextFontName As String = "Arial"
    Friend _TextFontSize As Integer = 9
    Friend _TextForeColor As Integer = Drawing.Color.Black.ToArgb
    Friend Event _BackDoorOpen()
    Friend Event _FontStyleChanged()

    Friend Sub InitializeControl()
        On Error Resume Next
        Dim prefValue As String = ""
        Dim sNote As String = ""
        Dim sFontName As String = ""
        Dim iFontSize As Integer = 9
        prefValue = gPrefs.UserPrefRead(_sectionKey, "StickyNote", False)
        sNote = prefValue.Replace(_lineDelim, vbCrLf)
        txtNote.Text = sNote
        lblHelp.Text = "My Notes"
        sFontName = gPrefs.UserPrefRead(_sectionKey, "StickyNoteFontName", False)
        ' The size is read only when a font name was saved, so with no saved name the box uses
        ' Arial at size 9.
        If sFontName.Length = 0 Then
            sFontName = "Arial"
        Else
            prefValue = gPrefs.UserPrefRead(_sectionKey, "StickyNoteFontSize", False)
            If prefValue.Length > 0 Then
                ' A stored size such as "9.75" converts to Single 9.75 and rounds to 10 when
                ' assigned to the Integer.
                If IsNumeric(prefValue) = True Then iFontSize = CType(prefValue, Single)
            End If
        End If
        txtNote.Font = New Font(sFontName, iFontSize, FontStyle.Regular)
        prefValue = gPrefs.UserPrefRead(_sectionKey, "StickyNoteColor", False)
        If prefValue.Length > 0 Then
            If IsNumeric(prefValue) = True Then
                txtNote.ForeColor = Color.FromArgb(CType(prefValue, Integer))
            End If
        End If
        _TextFontName = sFontName
        _TextFontSize = iFontSize
        ' An empty or non-numeric color fails this conversion, and On Error Resume Next skips the
        ' assignment, so the field keeps its earlier value.
        _TextForeColor = CType(prefValue, Integer)
        RaiseEvent _FontStyleChanged()
    End Sub

    Private Sub txtNote_LostFocus(sender As Object, e As System.EventArgs) Handles txtNote.LostFocus
        SaveStickyNote()
    End Sub

    Friend Sub SaveStickyNote()
        Dim noteText As String = txtNote.Text
        ' For example, "a" CRLF "b" is stored as "a###^$^###b".
        noteText = noteText.Replace(vbCrLf, _lineDelim)
        gPrefs.UserPrefSave(_sectionKey, "StickyNote", noteText, False)
    End Sub

    Private Sub btnFont_Click(sender As Object, e As System.EventArgs) Handles btnFont.Click
        On Error Resume Next
        ' Nothing is saved or raised when the dialog returns False.
        If gDialogs.ShowFontDialog(txtNote) Then
            gPrefs.UserPrefSave(_sectionKey, "StickyNoteFontName", txtNote.Font.Name, False)
            gPrefs.UserPrefSave(_sectionKey, "StickyNoteFontSize", CStr(txtNote.Font.Size), False)
            gPrefs.UserPrefSave(_sectionKey, "StickyNoteColor", txtNote.ForeColor.ToArgb().ToString, False)
            RaiseEvent _FontStyleChanged()
        End If
    End Sub

    Private Sub btnPrint_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnPrint.MouseUp
        On Error Resume Next
        ' A right click only notifies the container and never prints.
        If e.Button = MouseButtons.Right Then
            ' backdoor
            RaiseEvent _BackDoorOpen() ' notify container
            Return
        End If
        Dim strFullText As String = txtNote.Text
        ' Empty text creates no file.
        If strFullText.Length > 0 Then
            Dim tempPath As String = ""
            tempPath = gFiles.CreateTempDirTempFile(".txt", "", "")
            System.IO.File.WriteAllText(tempPath, strFullText)

            If System.IO.File.Exists(tempPath) = True Then
                gFiles.LaunchFile(tempPath, 0, False)
            End If
        End If
    End Sub

    Private Sub MessageOnFont(sender As Object, e As System.EventArgs) Handles btnFont.MouseEnter
        lblHelp.Text = "Click To Change the Font and Text Color"
    End Sub

    Private Sub MessageOnPrint(sender As Object, e As System.EventArgs) Handles btnPrint.MouseEnter
        lblHelp.Text = "Click To Copy Text to Notepad to Print"
    End Sub

    ''' <summary>
    ''' Also runs when the pointer enters the label, restoring the default hint.
    ''' </summary>
    Private Sub btnPrint_MouseLeave(sender As Object, e As System.EventArgs) Handles btnPrint.MouseLeave, lblHelp.MouseEnter, btnFont.MouseLeave
        lblHelp.Text = "My Notes"
    End Sub
End Class
