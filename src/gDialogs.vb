''' <summary>
''' Common dialogs: open/save, font, colour and list pickers.
''' </summary>
Friend Module gDialogs

    ''' <summary>Turns ".mdb|.sdb" or "*.html" into a dialog filter.</summary>
    Private Function DialogFilter(ByVal filter As String) As String
        If filter.Contains("(") AndAlso filter.Contains("|") Then Return filter
        Dim parts As New List(Of String)
        For Each ext As String In filter.Split("|"c, ";"c)
            ext = ext.Trim.TrimStart("*"c)
            If ext.Length = 0 Then Continue For
            If Not ext.StartsWith(".") Then ext = "." & ext
            parts.Add("*" & ext)
        Next
        If parts.Count = 0 Then Return "All Files (*.*)|*.*"
        Return "Files (" & String.Join(";", parts) & ")|" & String.Join(";", parts) & "|All Files (*.*)|*.*"
    End Function

    Friend Function ShowOpenDialog(ByVal title As String, ByVal filter As String, Optional ByVal startPath As String = "", Optional ByVal multiSelect As Boolean = False) As String
        Using dlg As New OpenFileDialog With {.Title = title, .Filter = DialogFilter(filter), .CheckFileExists = True}
            If startPath.Length > 0 AndAlso System.IO.Directory.Exists(startPath) Then dlg.InitialDirectory = startPath
            If dlg.ShowDialog = DialogResult.OK Then Return dlg.FileName
        End Using
        Return ""
    End Function

    Friend Function ShowSaveDialog(ByVal title As String, ByVal ext As String, Optional ByVal startPath As String = "", Optional ByVal defaultName As String = "") As String
        Using dlg As New SaveFileDialog With {.Title = title, .Filter = DialogFilter(ext), .FileName = defaultName, .OverwritePrompt = True}
            If startPath.Length > 0 AndAlso System.IO.Directory.Exists(startPath) Then dlg.InitialDirectory = startPath
            If dlg.ShowDialog = DialogResult.OK Then Return dlg.FileName
        End Using
        Return ""
    End Function

    ''' <summary>Font and colour dialog; when OK, the control takes the font and colour.</summary>
    Friend Function ShowFontDialog(ByVal ctrl As Control) As Boolean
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
            If dlg.ShowDialog = DialogResult.OK Then Return dlg.Color
        End Using
        Return start
    End Function

    Friend Function ShowCheckListBox(ByVal items As ArrayList, ByVal checkedItems As ArrayList, ByVal title As String,
                                     ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean) As ArrayList
        Using dlg As New dlgCheckList(items, checkedItems, title)
            If dlg.ShowDialog = DialogResult.OK Then Return dlg.CheckedValues
        End Using
        Return Nothing
    End Function

    Friend Function ShowListBox(ByVal items As Object, ByVal selected As String, ByVal prompt As String, Optional ByVal displayColIdx As Integer = 0) As String
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

End Module
