''' <summary>
''' The layout designer window: the report engine's designer control on a layout file, with the
''' report's sample data offering the fields. Save writes the layout back into the file.
''' </summary>
Friend Class dlgRptLayout
    Inherits baseDlg

    Friend WithEvents designer As New DataReports.Design.UserDesigner.EndUserDesigner With {.Dock = DockStyle.Fill}
    Private _data As DataTable = Nothing

    ''' <summary>
    ''' Shows the designer on layoutFile. Save writes the layout into the same file; Cancel (or
    ''' closing the window) sets layoutFile to "", so the caller keeps the stored layout.
    ''' </summary>
    Friend Sub ShowReportDesigner(ByVal data As DataTable, ByRef layoutFile As String, ByVal useSampleData As Boolean)
        Try
            _data = data
            designer.LoadLayout(layoutFile)
            If useSampleData Then designer.DataSource = data
            Me.Text = "Report Layout Designer - " & System.IO.Path.GetFileNameWithoutExtension(layoutFile)
            Me.Size = New Size(720, 560)
            Me.StartPosition = FormStartPosition.CenterScreen
            Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 38, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim btnSave As New Button With {.Text = "Save", .DialogResult = DialogResult.OK}
            Dim btnPreview As New Button With {.Text = "Preview"}
            AddHandler btnPreview.Click, AddressOf Preview_Click
            pnl.Controls.AddRange(New Control() {btnCancel, btnSave, btnPreview})
            Me.Controls.Add(designer)
            Me.Controls.Add(pnl)
            Me.CancelButton = btnCancel
            If Me.ShowDialog() = DialogResult.OK Then
                designer.SaveLayout(layoutFile)
            Else
                layoutFile = ""
            End If
        Catch ex As Exception
            layoutFile = ""
            gLogs.WriteToLog(ex, True)
        End Try
    End Sub

    ''' <summary>Previews the layout as it stands with the sample data.</summary>
    Private Sub Preview_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim tmpFile As String = gFiles.CreateTempDirTempFile(".xml", "preview")
            designer.SaveLayout(tmpFile)
            Dim frmPrev As New dlgRptPreview
            frmPrev.ShowReportPrintPreview(_data, tmpFile, Color.Blue.ToArgb.ToString, "Arial", True, "", "", "", "", "", "", False, True)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True)
        End Try
    End Sub

End Class
