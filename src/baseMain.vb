''' <summary>
''' Base of the main window: start-up, login state, security pass, window dragging and the
''' commands the main window shares with the framework.
''' </summary>
Friend Class baseMain
    Inherits System.Windows.Forms.Form

    Friend _isLoggedIn As Boolean = False
    Friend _curDatabase As String = ""
    Friend _isLoaded As Boolean = False
    Friend _userIsAdmin As Boolean = False
    Friend _backupToFolder As Boolean = False
    Friend _backupToCloud As Boolean = False

    Private _dragging As Boolean = False
    Private _dragStart As Point

    Public Sub New()
        MyBase.New()
        Me.KeyPreview = True
    End Sub

    Private Sub baseMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The backup-on-close choices come from the saved preferences.
        PreferencesUpdated()
        OpenPage()
    End Sub

    Friend Overridable Sub OpenPage()
    End Sub

    Friend Overridable Sub ShowLoginName(loginName As String)
    End Sub

    Friend Overridable Sub OpenCustomSettings()
    End Sub

    Friend Overridable Sub SetSecurity()
    End Sub

    Friend Sub FormMouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            _dragging = True
            _dragStart = e.Location
        End If
    End Sub

    Friend Sub FormMouseUp(sender As Object, e As MouseEventArgs)
        _dragging = False
    End Sub

    Friend Sub FormMouseMove(sender As Object, e As MouseEventArgs)
        If _dragging Then
            Me.Location = New Point(Me.Left + e.X - _dragStart.X, Me.Top + e.Y - _dragStart.Y)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user open a database from the recent list, browse for one or create a new one
    ''' (dlgOpenDatabase). When one opened, the open table objects of the previous database are
    ''' closed and _curDatabase and _isLoggedIn follow the new one; a cancel changes nothing.
    ''' </summary>
    Friend Sub OpenDBFromList()
        Try
            Dim previous As String = mData.CurrentDatabase
            Using dlg As New dlgOpenDatabase
                If Not dlg.ShowOpenDatabase() Then Exit Sub
            End Using
            DatabaseOpened(previous)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the open database file into the backup folder chosen in the preferences, or into
    ''' the cloud stand-in folder, as "name_yyyy-MM-dd_HHmmss.sdb". Nothing happens when there is
    ''' no open database or no folder is chosen.
    ''' </summary>
    Friend Sub BackupDatabase(ByVal toCloud As Boolean, ByVal showMessages As Boolean)
        Try
            Dim dbPath As String = mData.CurrentDatabase
            Dim folder As String = mData.BackupFolder(toCloud)
            If dbPath.Length = 0 OrElse folder.Length = 0 OrElse Not System.IO.File.Exists(dbPath) Then Exit Sub
            If Not System.IO.Directory.Exists(folder) Then System.IO.Directory.CreateDirectory(folder)
            Dim copyPath As String = System.IO.Path.Combine(folder, System.IO.Path.GetFileNameWithoutExtension(dbPath) & "_" &
                                                            Now.ToString("yyyy-MM-dd_HHmmss") & System.IO.Path.GetExtension(dbPath))
            System.IO.File.Copy(dbPath, copyPath, True)
            If showMessages Then MessageBox.Show("The database was copied to" & vbCrLf & copyPath, "Backup", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            gLogs.WriteToLog(ex, showMessages, "")
        End Try
    End Sub

    ''' <summary>
    ''' The security pass over the window: every button ("btn..." control) not named in the
    ''' pipe-delimited exceptions is enabled only while a user is logged in. Refreshes
    ''' _userIsAdmin and shows the logged-in user's name.
    ''' </summary>
    Friend Sub SetBaseSecurity(ByVal securityExceptions As String)
        Try
            Dim exceptions As New List(Of String)(securityExceptions.Split("|"c))
            _userIsAdmin = _isLoggedIn AndAlso gBase.UserIsAdmin()
            For Each ctrl As Control In Me.Controls
                If ctrl.Name.StartsWith("btn") AndAlso Not exceptions.Contains(ctrl.Name) Then ctrl.Enabled = _isLoggedIn
            Next
            If _isLoggedIn Then ShowLoginName(gBase.UserName)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the preferences: the back colour and grid colours to the other open windows, and
    ''' the backup-on-close choices to _backupToFolder/_backupToCloud.
    ''' </summary>
    Friend Sub PreferencesUpdated()
        Try
            _backupToFolder = (gPrefs.UserPrefRead("Backup", "BackupToFolder") = "Yes")
            _backupToCloud = (gPrefs.UserPrefRead("Backup", "BackupToCloud") = "Yes")
            For Each frm As Form In Application.OpenForms
                ' The main window's own colour is its skin's transparency key, so it stays.
                If frm Is Me Then Continue For
                If TypeOf frm Is baseDlg Then DirectCast(frm, baseDlg)._backcolorDark = gPrefs.PrefFormBackColor
                frm.BackColor = gPrefs.PrefFormBackColor
                ApplyGridColors(frm)
            Next
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
    End Sub

    Friend Sub OpenTablePage(ByVal tableName As String, ByVal showModal As Boolean)
        gBase.OpenTablePageByName(tableName, "", showModal, "")
    End Sub

    ''' <summary>
    ''' The Utilities window's New Database: asks for a file name, creates and opens the database
    ''' (as the Open Database dialog's New button does) and logs in to it.
    ''' </summary>
    Friend Sub NewDatabase()
        Try
            Dim previous As String = mData.CurrentDatabase
            Using dlg As New dlgOpenDatabase
                If Not dlg.AskAndCreate() Then Exit Sub
            End Using
            DatabaseOpened(previous)
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' After another database opened: the table objects of the previous one are closed, and
    ''' _isLoggedIn and _curDatabase follow the new one.
    ''' </summary>
    Private Sub DatabaseOpened(ByVal previous As String)
        If previous.Length > 0 AndAlso previous <> mData.CurrentDatabase Then gApp.CloseAllAppObjects(False)
        _isLoggedIn = gBase.LoginCurrentUser(True)
        _curDatabase = mData.CurrentDatabase
    End Sub

    ''' <summary>Gives every grid inside the control the preferred background and selection colours.</summary>
    Private Sub ApplyGridColors(ByVal parent As Control)
        For Each ctrl As Control In parent.Controls
            If TypeOf ctrl Is DataGridView Then
                DirectCast(ctrl, DataGridView).BackgroundColor = gPrefs.PrefFormBackColor
                DirectCast(ctrl, DataGridView).DefaultCellStyle.SelectionBackColor = gPrefs.PrefGridSelectionColor
            End If
            ApplyGridColors(ctrl)
        Next
    End Sub

    Private Sub baseMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' fMain.OpenPage puts the window back at this place on the next start (gForms.LocateMe).
        If _isLoaded Then gForms.LocateMeSave(Me, "")
    End Sub

End Class
