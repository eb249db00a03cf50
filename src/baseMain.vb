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

    Friend Sub OpenDBFromList()
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
    End Sub

    Friend Sub BackupDatabase(ByVal toCloud As Boolean, ByVal showMessages As Boolean)
        Throw New NotImplementedException("Database: new and open SQLite databases, tables from the table designs, recent list, backups")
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
