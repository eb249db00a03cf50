''' <summary>
''' The Utilities window: open or create a database, the report catalogue and the custom lists.
''' </summary>
Friend Class dlgFeatures
    Inherits baseDlg

    Friend WithEvents btnOpenDB As New Button With {.Text = "Open Database"}
    Friend WithEvents btnNewDB As New Button With {.Text = "New Database"}
    Friend WithEvents btnReports As New Button With {.Text = "Reports Catalog"}
    Friend WithEvents btnLists As New Button With {.Text = "Custom Lists"}
    Friend WithEvents btnClose As New Button With {.Text = "Close"}

    Public Sub New()
        MyBase.New()
        Me.Text = "Utilities"
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(220, 250)
        Dim top As Integer = 15
        For Each btn As Button In New Button() {btnOpenDB, btnNewDB, btnReports, btnLists, btnClose}
            btn.SetBounds(20, top, 180, 34)
            btn.BackColor = SystemColors.Control
            Me.Controls.Add(btn)
            top += 45
        Next
    End Sub

    ''' <summary>Shows the window modeless; the main window brings it to the front on later clicks.</summary>
    Friend Sub ShowFeatures()
        Try
            _backcolorDark = gPrefs.PrefFormBackColor
            Me.BackColor = _backcolorDark
            EnableDisableOptions()
            _isLoaded = True
            Me.Show()
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opening and creating a database are always offered; the report catalogue needs a login with
    ''' the right on System_Reports, the custom lists an admin login.
    ''' </summary>
    Friend Sub EnableDisableOptions()
        Try
            Dim loggedIn As Boolean = gBase.UserIsLoggedIn()
            btnReports.Enabled = loggedIn AndAlso gBase.UserAccessByTable(False, False, True, gBase._tblSysReports, "")
            btnLists.Enabled = loggedIn AndAlso gBase.UserIsAdmin()
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
    End Sub

    ''' <summary>The program's main window, if it is open.</summary>
    Private Function MainForm() As fMain
        For Each frm As Form In Application.OpenForms
            If TypeOf frm Is fMain Then Return DirectCast(frm, fMain)
        Next
        Return Nothing
    End Function

    Private Sub btnOpenDB_Click(sender As Object, e As EventArgs) Handles btnOpenDB.Click
        Dim main As fMain = MainForm()
        If main Is Nothing Then Exit Sub
        main.OpenDBFromList()
        RefreshMainForm(main)
    End Sub

    Private Sub btnNewDB_Click(sender As Object, e As EventArgs) Handles btnNewDB.Click
        Dim main As fMain = MainForm()
        If main Is Nothing Then Exit Sub
        main.NewDatabase()
        RefreshMainForm(main)
    End Sub

    ''' <summary>After a database change the main window shows the new path and login state.</summary>
    Private Sub RefreshMainForm(ByVal main As fMain)
        main.ShowCurrentPath(mData.CurrentDatabase)
        main.SetSecurity()
        EnableDisableOptions()
    End Sub

    Private Sub btnReports_Click(sender As Object, e As EventArgs) Handles btnReports.Click
        OpenNextPage(gBase._tblSysReports, "", False, "")
    End Sub

    Private Sub btnLists_Click(sender As Object, e As EventArgs) Handles btnLists.Click
        Dim main As fMain = MainForm()
        If main IsNot Nothing Then main.OpenCustomSettings()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub dlgFeatures_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The main window makes a new Utilities window on the next click.
        Dim main As fMain = MainForm()
        If main IsNot Nothing Then main._featuresLoaded = False
    End Sub

End Class
