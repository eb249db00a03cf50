''' <summary>
''' Chooses the database to work in: a recent one, one found by browsing for an .sdb file, or a
''' new one. Closes with OK once a database opened; a file that does not open is refused with
''' the reason and the list is shown again.
''' </summary>
Friend Class dlgOpenDatabase
    Inherits baseDlg

    Friend WithEvents lstRecent As New ListBox
    Friend WithEvents cboType As New ComboBox
    Friend WithEvents btnOpen As New Button
    Friend WithEvents btnBrowse As New Button
    Friend WithEvents btnNew As New Button
    Friend WithEvents btnCancel As New Button
    Private lblPrompt As New Label
    Private lblType As New Label

    Public Sub New()
        MyBase.New()
        Me.Text = "Open Database"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = True
        Me.ClientSize = New Size(560, 320)

        lblPrompt.SetBounds(12, 10, 536, 20)
        lblPrompt.Text = "Recent databases:"
        lstRecent.SetBounds(12, 32, 536, 200)
        lstRecent.HorizontalScrollbar = True
        lblType.SetBounds(12, 244, 110, 20)
        lblType.Text = "Database type:"
        cboType.SetBounds(124, 240, 200, 24)
        cboType.DropDownStyle = ComboBoxStyle.DropDownList
        cboType.Items.AddRange(mData.ImportTypesAll.Split("|"c))
        cboType.SelectedItem = mData.FileTypeSQLite

        Dim x As Integer = 12
        For Each b As Button In New Button() {btnOpen, btnBrowse, btnNew, btnCancel}
            b.SetBounds(x, 280, 128, 28)
            x += 136
        Next
        btnOpen.Text = "Open"
        btnBrowse.Text = "Browse..."
        btnNew.Text = "New Database..."
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = btnOpen
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblPrompt, lstRecent, lblType, cboType, btnOpen, btnBrowse, btnNew, btnCancel})
    End Sub

    ''' <summary>Shows the dialog; True when a database was opened.</summary>
    Friend Function ShowOpenDatabase() As Boolean
        LoadRecentList()
        Return Me.ShowDialog() = DialogResult.OK
    End Function

    Friend Sub LoadRecentList()
        lstRecent.Items.Clear()
        For Each p As String In mData.RecentDatabases()
            lstRecent.Items.Add(p)
        Next
        If lstRecent.Items.Count > 0 Then lstRecent.SelectedIndex = 0
        btnOpen.Enabled = lstRecent.Items.Count > 0
    End Sub

    ''' <summary>Opens the file; on success the dialog closes with OK, otherwise the list is shown again.</summary>
    Friend Function OpenFile(ByVal path As String) As Boolean
        If mData.OpenDatabase(path, True) Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
            Return True
        End If
        LoadRecentList()
        Return False
    End Function

    ''' <summary>
    ''' Creates a new database at the path (an existing file other than the open database is
    ''' replaced: the save dialog asked first) and opens it.
    ''' </summary>
    Friend Function CreateAndOpen(ByVal path As String) As Boolean
        Try
            If path.Length = 0 Then Return False
            If System.IO.File.Exists(path) Then
                If System.IO.Path.GetFullPath(path) = mData.CurrentDatabase Then
                    MessageBox.Show("This database is open; choose another file name.", "New Database", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
                System.IO.File.Delete(path)
            End If
            If Not mData.CreateNewDatabase(path) Then
                MessageBox.Show("The database could not be created:" & vbCrLf & path, "New Database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Return OpenFile(path)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, path)
            Return False
        End Try
    End Function

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click, lstRecent.DoubleClick
        If lstRecent.SelectedItem IsNot Nothing Then OpenFile(lstRecent.SelectedItem.ToString)
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim path As String = gDialogs.ShowOpenDialog("Open Database", "SQLite Database (*.sdb)|*.sdb|Access Database (*.mdb)|*.mdb|All Files (*.*)|*.*")
        If path.Length > 0 Then OpenFile(path)
    End Sub

    ''' <summary>Asks for the new database's file name (.sdb added when it has no extension) and CreateAndOpen's it.</summary>
    Friend Function AskAndCreate() As Boolean
        Dim path As String = gDialogs.ShowSaveDialog("New Database", "SQLite Database (*.sdb)|*.sdb", "", "Company" & mData.DatabaseFileExtension)
        If path.Length = 0 Then Return False
        If System.IO.Path.GetExtension(path).Length = 0 Then path &= mData.DatabaseFileExtension
        Return CreateAndOpen(path)
    End Function

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        AskAndCreate()
    End Sub

    ''' <summary>Only SQLite has an engine here: any other type is explained and the choice goes back.</summary>
    Private Sub cboType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboType.SelectedIndexChanged
        If cboType.SelectedItem Is Nothing OrElse cboType.SelectedItem.ToString = mData.FileTypeSQLite Then Exit Sub
        MessageBox.Show(mData.NoEngineMessage(cboType.SelectedItem.ToString), "Open Database", MessageBoxButtons.OK, MessageBoxIcon.Information)
        cboType.SelectedItem = mData.FileTypeSQLite
    End Sub

End Class
