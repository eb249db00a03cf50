''' <summary>
''' Report settings: the company info lines and logos printed in report headers, and whether
''' reports print today's date. Kept per database through objSysReports.
''' </summary>
Friend Class dlgRptInfo
    Inherits baseDlg

    ''' <summary>
    ''' Created anew by LoadReportInfo and then read by SaveReportInfo, so SaveReportInfo only works
    ''' after LoadReportInfo has run. UpdateReportInfo keeps that order.
    ''' </summary>
    Private _sysRpts As objSysReports = Nothing
    ''' <summary>
    ''' Holds one box per company info line, in order. List position idx - 1 holds info line idx,
    ''' which is the index SaveReportInfo passes to CompanyInfoByIndexSave.
    ''' </summary>
    Friend _infoBoxes As New List(Of TextBox)
    ''' <summary>
    ''' Runs in step with _logoFiles: the same position in both lists is the same logo. The Tag of
    ''' each logo button indexes both lists.
    ''' </summary>
    Friend _logoBoxes As New List(Of PictureBox)
    ''' <summary>New logo file per logo box: "" = unchanged, "-" = cleared.</summary>
    Friend _logoFiles As New List(Of String)
    Friend chkUseDate As New CheckBox With {.Text = "Print today's date on reports", .AutoSize = True}

    ''' <summary>Shows the settings; OK saves them. showMenuOption False hides the print-date option.</summary>
    Friend Sub UpdateReportInfo(ByVal showMenuOption As Boolean)
        Try
            ' LoadReportInfo builds the controls and reads the stored values before the window
            ' shows. Any exception from loading, showing or saving is logged.
            Me.LoadReportInfo()
            chkUseDate.Visible = showMenuOption
            ' Only OK saves, so Cancel or closing the window leaves every stored setting as it
            ' was.
            If Me.ShowDialog() = DialogResult.OK Then Me.SaveReportInfo()
        Catch ex As Exception
            gLogs.WriteToLog(ex, True)
        End Try
    End Sub

    ''' <summary>Builds the window and fills it from the stored settings.</summary>
    Friend Sub LoadReportInfo()
        _sysRpts = New objSysReports
        Me.Text = "Report Designer Options"
        Me.Size = New Size(520, 470)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(8), .WrapContents = False}
        flow.Controls.Add(New Label With {.Text = "Company information printed in report headers:", .AutoSize = True})
        For idx As Integer = 1 To dbATReport.COMPANY_INFO_LINES
            Dim txt As New TextBox With {.Width = 470, .Text = _sysRpts.CompanyInfoByIndex(idx)}
            _infoBoxes.Add(txt)
            flow.Controls.Add(txt)
        Next
        Dim logos As New FlowLayoutPanel With {.AutoSize = True}
        For idx As Integer = 1 To dbATReport.COMPANY_LOGOS
            Dim pic As New PictureBox With {.Size = New Size(160, 80), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
            Dim logoFile As String = _sysRpts.CompanyLogoByIndex(idx)
            ' An empty stored name means there is no logo, and the box stays blank.
            If logoFile.Length > 0 Then pic.Image = Image.FromFile(logoFile)
            _logoBoxes.Add(pic)
            ' Starts as "" so that saving without touching a logo keeps the one already stored.
            _logoFiles.Add("")
            ' The Tag is the zero-based position. Logo 2 gets Tag 1 and so addresses _logoBoxes(1)
            ' and _logoFiles(1). Both buttons share Logo_Click, which tells them apart by their
            ' Text.
            Dim btnBrowse As New Button With {.Text = "Logo " & idx & "...", .Tag = idx - 1}
            Dim btnClear As New Button With {.Text = "Clear", .Tag = idx - 1}
            AddHandler btnBrowse.Click, AddressOf Logo_Click
            AddHandler btnClear.Click, AddressOf Logo_Click
            logos.Controls.AddRange(New Control() {pic, btnBrowse, btnClear})
        Next
        flow.Controls.Add(logos)
        ' Only a stored value of exactly "1" ticks the box. Any other value leaves it clear.
        chkUseDate.Checked = (_sysRpts.CompanyUseDate = "1")
        flow.Controls.Add(chkUseDate)
        ' With RightToLeft flow, Cancel is added first and sits at the right edge, with OK to its
        ' left.
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 38, .FlowDirection = FlowDirection.RightToLeft}
        Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        pnl.Controls.AddRange(New Control() {btnCancel, btnOK})
        Me.Controls.Add(flow)
        Me.Controls.Add(pnl)
        ' The buttons' DialogResult values close the window with that result. Enter clicks OK and
        ' Esc clicks Cancel.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Friend Sub SaveReportInfo()
        For idx As Integer = 1 To _infoBoxes.Count
            ' The trimmed text is saved even when it is empty, so an emptied box clears that info
            ' line.
            _sysRpts.CompanyInfoByIndexSave(idx, _infoBoxes(idx - 1).Text.Trim)
        Next
        For idx As Integer = 1 To _logoFiles.Count
            ' "-" saves an empty name, which removes the logo. "" saves nothing and keeps the
            ' stored logo. Anything else is the newly chosen file.
            If _logoFiles(idx - 1) = "-" Then
                _sysRpts.CompanyLogoByIndexSave(idx, "")
            ElseIf _logoFiles(idx - 1).Length > 0 Then
                _sysRpts.CompanyLogoByIndexSave(idx, _logoFiles(idx - 1))
            End If
        Next
        _sysRpts.CompanyUseDateSave(If(chkUseDate.Checked, "1", "0"))
    End Sub

    Private Sub Logo_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim idx As Integer = CInt(CType(sender, Button).Tag)
        ' Clear is recognised by its caption. A different caption would send that button into the
        ' browse branch.
        If CType(sender, Button).Text = "Clear" Then
            ' A later browse on the same logo overwrites this mark with the chosen file.
            _logoFiles(idx) = "-"
            _logoBoxes(idx).Image = Nothing
        Else
            Dim imgFile As String = gDialogs.ShowOpenDialog("Select Logo", "*.png|*.jpg|*.jpeg|*.bmp|*.gif")
            ' An empty result, as from a cancelled dialog, leaves the earlier choice and picture
            ' in place.
            If imgFile.Length > 0 Then
                _logoFiles(idx) = imgFile
                _logoBoxes(idx).Image = Image.FromFile(imgFile)
            End If
        End If
    End Sub

End Class
