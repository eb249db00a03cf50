''' <summary>
''' A small modeless wait window that shows a progress message; an empty message hides it.
''' </summary>
Friend Module gWait

    ''' <summary>
    ''' These are kept between calls, so each later message updates the same window rather than
    ''' opening another.
    ''' </summary>
    Private _waitForm As Form = Nothing
    Private _waitLabel As Label = Nothing

    Friend Sub ShowProgressBar(ByVal message As String)
        If String.IsNullOrEmpty(message) Then
            If _waitForm IsNot Nothing Then _waitForm.Close()
            _waitForm = Nothing
            Exit Sub
        End If
        ' IsDisposed covers a window the user closed, so a new one is built.
        If _waitForm Is Nothing OrElse _waitForm.IsDisposed Then
            _waitForm = New Form With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .Text = "Please Wait",
                .Size = New Size(360, 90), .StartPosition = FormStartPosition.CenterScreen, .TopMost = True, .ShowInTaskbar = False}
            _waitLabel = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
            _waitForm.Controls.Add(_waitLabel)
            _waitForm.Show()
        End If
        _waitLabel.Text = message
        ' This lets the window paint the new text while the caller keeps the UI thread busy.
        Application.DoEvents()
    End Sub

End Module
