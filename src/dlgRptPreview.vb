Imports System.IO

''' <summary>
''' Report output: the print preview window (page through, print, save as PDF, e-mail), direct
''' printing (into the report engine's print folder) and PDF export, optionally handed to the mail
''' program as an attachment.
''' </summary>
Friend Class dlgRptPreview
    Inherits baseDlg

    ''' <summary>
    ''' SendToMailbox escapes this text and puts it in the mailto subject. Set it before calling any
    ''' path that mails.
    ''' </summary>
    Friend EMailSubjectTemplate As String = ""
    ''' <summary>
    ''' When not empty, SendToMailbox copies the PDF under this name, passed through CleanupFileName
    ''' with ".pdf" added, in the PDF's own folder.
    ''' </summary>
    Friend EmailFileNameTemplate As String = ""

    ''' <summary>
    ''' ShowPage and the toolbar handlers all work on this prepared report. Each of the three public
    ''' entry methods replaces it with a fresh one.
    ''' </summary>
    Friend _report As dbATReport = Nothing
    Friend _reportTitle As String = ""
    Private WithEvents viewer As New DataReports.ReportViewer With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Shows "Page n of m". ShowReportPrintPreview inserts it into the toolbar.
    ''' </summary>
    Private lblPage As New ToolStripLabel

    ''' <summary>Writes the PDF; with sendToMailbox it is then handed to the mail program.</summary>
    Friend Sub SaveReportAsPDFFile(ByVal dtTbl As DataTable, ByVal layoutFile As String, ByVal fontColor As String, ByVal fontName As String,
                                   ByVal pdfFile As String, ByVal sendToMailbox As Boolean, ByVal reportID As String,
                                   ByVal promptText As String, ByVal resultsText As String)
        Try
            ' The print-date choice comes from the stored company setting ("1" means print), not
            ' from a parameter. The title is passed empty.
            _report = dbATReport.Prepare(dtTbl, layoutFile, fontColor, fontName, "", reportID, promptText, resultsText, gBase.CompanyUseDate = "1")
            _report.Layout.ExportPdf(pdfFile)
            If sendToMailbox Then Me.SendToMailbox(pdfFile)
        Catch ex As Exception
            ' The PDF path is logged with the error so the failed file can be identified.
            gLogs.WriteToLog(ex, True, pdfFile)
        End Try
    End Sub

    Friend Sub ShowReportPrintPreview(ByVal dtTbl As DataTable, ByVal layoutFile As String, ByVal fontColor As String, ByVal fontName As String,
                                      ByVal showModal As Boolean, ByVal reportTitle As String, ByVal reportID As String, ByVal recordKeyID As String,
                                      ByVal recordTableName As String, ByVal promptText As String, ByVal resultsText As String,
                                      ByVal b2 As Boolean, ByVal useTodayDate As Boolean)
        Try
            ' Here the caller supplies useTodayDate, unlike the PDF and direct-print paths, which
            ' read gBase.CompanyUseDate.
            _report = dbATReport.Prepare(dtTbl, layoutFile, fontColor, fontName, reportTitle, reportID, promptText, resultsText, useTodayDate)
            _reportTitle = _report.Layout.Title
            Me.Text = "Print Preview - " & _reportTitle
            Me.Size = New Size(760, 900)
            Me.StartPosition = FormStartPosition.CenterScreen
            Dim bar As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
            ' Each caption also becomes the button's Name, which ToolButton_Click switches on, so
            ' the two must match exactly. "|" becomes a separator.
            For Each caption As String In New String() {"< Previous", "Next >", "|", "Print", "Save as PDF", "E-mail", "|", "Close"}
                If caption = "|" Then
                    bar.Items.Add(New ToolStripSeparator)
                Else
                    bar.Items.Add(New ToolStripButton(caption, Nothing, AddressOf ToolButton_Click) With {.Name = caption})
                End If
            Next
            ' Position 2 places the page label just after "< Previous" and "Next >", before the
            ' first separator.
            bar.Items.Insert(2, lblPage)
            Me.Controls.Add(viewer)
            Me.Controls.Add(bar)
            ' Must come before ShowPage, which reads the viewer's page index and the layout's page
            ' count.
            viewer.Document = _report.Layout
            Me.ShowPage(0)
            ' Modal blocks until the window closes. Otherwise the method returns at once and the
            ' window keeps its own _report.
            If showModal Then
                Me.ShowDialog()
            Else
                Me.Show()
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, layoutFile)
        End Try
    End Sub

    ''' <summary>Prints straight away: there is no printer here, so the PDF goes into the print folder.</summary>
    Friend Sub PrintReport(ByVal dtTbl As DataTable, ByVal layoutFile As String, ByVal fontColor As String, ByVal fontName As String,
                           ByVal reportID As String, ByVal promptText As String, ByVal resultsText As String)
        Try
            _report = dbATReport.Prepare(dtTbl, layoutFile, fontColor, fontName, "", reportID, promptText, resultsText, gBase.CompanyUseDate = "1")
            ' Print returns text naming where the output went. WriteErrorLog records it as a plain
            ' log line.
            Dim printed As String = _report.Layout.Print()
            gLogs.WriteErrorLog("Report printed: " & printed)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, layoutFile)
        End Try
    End Sub

    Private Sub ShowPage(ByVal idx As Integer)
        viewer.PageIndex = idx
        ' The label reads PageIndex back from the viewer rather than using idx. With index 0 and
        ' five pages it shows "Page 1 of 5".
        lblPage.Text = "Page " & (viewer.PageIndex + 1) & " of " & _report.Layout.Pages.Count
    End Sub

    ''' <summary>
    ''' Opens a new message with the PDF attached (mailto with subject and attachment). With a file
    ''' name template the attachment is first copied under that name.
    ''' </summary>
    Friend Sub SendToMailbox(ByVal pdfFile As String)
        Dim attachment As String = pdfFile
        ' With no template, the PDF is attached under its own name.
        If EmailFileNameTemplate.Length > 0 Then
            attachment = gFiles.CheckSeparator(Path.GetDirectoryName(pdfFile)) & gText.CleanupFileName(EmailFileNameTemplate) & ".pdf"
            ' The copy overwrites any file of that name. It is skipped when the template yields
            ' the PDF's own path.
            If attachment <> pdfFile Then File.Copy(pdfFile, attachment, True)
        End If
        ' Both values go through Uri.EscapeDataString, so spaces or "&" in the subject or path do
        ' not split the query.
        gFiles.LaunchFile("mailto:?subject=" & Uri.EscapeDataString(EMailSubjectTemplate) & "&attachment=" & Uri.EscapeDataString(attachment))
    End Sub

    Private Sub ToolButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Select Case CType(sender, ToolStripItem).Name
                Case "< Previous"
                    Me.ShowPage(viewer.PageIndex - 1)
                Case "Next >"
                    Me.ShowPage(viewer.PageIndex + 1)
                Case "Print"
                    ' Prints through the same Print call as PrintReport and shows the user the
                    ' destination it returns.
                    MessageBox.Show("The report was printed to " & _report.Layout.Print(), "Printed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "Save as PDF"
                    ' The suggested name comes from the report title. An empty result means the
                    ' user cancelled, and nothing is written.
                    Dim pdfFile As String = gDialogs.ShowSaveDialog("Save Report as PDF", ".pdf", , gText.CleanupFileName(_reportTitle))
                    If pdfFile.Length > 0 Then _report.Layout.ExportPdf(pdfFile)
                Case "E-mail"
                    ' A temporary PDF named from the title is written first and then handed to
                    ' SendToMailbox, which applies any file name template.
                    Dim pdfFile As String = gFiles.CreateTempDirTempFile(".pdf", _reportTitle)
                    _report.Layout.ExportPdf(pdfFile)
                    Me.SendToMailbox(pdfFile)
                Case "Close"
                    Me.Close()
            End Select
        Catch ex As Exception
            gLogs.WriteToLog(ex, True)
        End Try
    End Sub

End Class
