''' <summary>
''' Window placement: size and position kept in the user preferences.
''' </summary>
Friend Module gForms

    Private Function PlacementName(ByVal frm As Form, ByVal placementKey As String) As String
        ' The key is the form's Name plus an optional "_" suffix. For example, frmMain with key
        ' "Orders" gives "frmMain_Orders", so one form can keep several saved placements.
        Return frm.Name & If(placementKey.Length > 0, "_" & placementKey, "")
    End Function

    Friend Sub LocateMe(ByVal frm As Form, ByVal resize As Boolean, ByVal placementKey As String, ByVal centerOnParent As Boolean, ByVal maximize As Boolean)
        Dim s As String = gPrefs.UserPrefRead("Placement", PlacementName(frm, placementKey))
        Dim parts() As String = s.Split(","c)
        ' The saved value must be exactly four numbers, "left,top,width,height". Anything else,
        ' including "" when nothing is saved, leaves the form's own start position.
        If parts.Length = 4 AndAlso parts.All(Function(p) IsNumeric(p)) Then
            Dim r As New Rectangle(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)), CInt(parts(3)))
            ' A saved place that is on no screen now is not used.
            If Screen.AllScreens.Any(Function(sc) sc.WorkingArea.IntersectsWith(r)) Then
                frm.StartPosition = FormStartPosition.Manual
                frm.Location = r.Location
                ' Size is restored only for resizable borders, so fixed dialogs keep their
                ' designed size.
                If frm.FormBorderStyle = FormBorderStyle.Sizable OrElse frm.FormBorderStyle = FormBorderStyle.SizableToolWindow Then frm.Size = r.Size
            End If
        End If
    End Sub

    Friend Sub LocateMeSave(ByVal frm As Form, ByVal placementKey As String)
        ' A minimized or maximized window is not saved, so the last normal bounds stay in the
        ' preferences.
        If frm.WindowState <> FormWindowState.Normal Then Exit Sub
        gPrefs.UserPrefSave("Placement", PlacementName(frm, placementKey),
                            String.Join(",", New String() {frm.Left.ToString, frm.Top.ToString, frm.Width.ToString, frm.Height.ToString}))
    End Sub

    ''' <summary>Moves every open window of the program back onto the primary screen.</summary>
    Friend Sub MoveWindowsHome()
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        For Each frm As Form In Application.OpenForms
            If frm.WindowState <> FormWindowState.Normal Then frm.WindowState = FormWindowState.Normal
            If Not area.Contains(frm.Bounds) Then
                ' The window is centred on the primary working area. Max(0, …) pins a window
                ' larger than the area to the area's left or top edge. Example: area width 1920
                ' and form width 800 give Left = area.Left + 560.
                frm.Left = area.Left + Math.Max(0, (area.Width - frm.Width) \ 2)
                frm.Top = area.Top + Math.Max(0, (area.Height - frm.Height) \ 2)
            End If
        Next
    End Sub

End Module
