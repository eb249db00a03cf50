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
            Dim opened As Boolean = False
            Using dlg As New dlgOpenDatabase
                opened = dlg.ShowOpenDatabase()
            End Using
            If opened Then
                If previous.Length > 0 AndAlso previous <> mData.CurrentDatabase Then
                    Try
                        gApp.CloseAllAppObjects(False)
                    Catch ex As Exception
                        gLogs.WriteToLog(ex, False, "")
                    End Try
                End If
                _isLoggedIn = True
            End If
            _curDatabase = mData.CurrentDatabase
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

    Friend Sub SetBaseSecurity(ByVal securityExceptions As String)
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Sub

    Friend Sub PreferencesUpdated()
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Sub

    Friend Sub OpenTablePage(ByVal tableName As String, ByVal showModal As Boolean)
        gBase.OpenTablePageByName(tableName, "", showModal, "")
    End Sub

End Class
