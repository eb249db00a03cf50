''' <summary>
''' The login dialog: user name and password, checked by gBase.LoginUser. A wrong password is
''' refused and the dialog stays open; Cancel leaves nobody logged in.
''' </summary>
Friend Class dlgLogin
    Inherits baseDlg

    Friend WithEvents txtUser As New TextBox
    Friend WithEvents txtPassword As New TextBox With {.UseSystemPasswordChar = True}
    Friend WithEvents btnOK As New Button With {.Text = "Login", .BackColor = SystemColors.Control}
    ''' <summary>
    ''' Only Cancel carries a DialogResult. The Login button has none, so the dialog stays open
    ''' until btnOK_Click sets OK after a successful login.
    ''' </summary>
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .BackColor = SystemColors.Control}
    ''' <summary>
    ''' A fixed two-line label holds the refusal text, wrapped inside its 290 by 36 box.
    ''' </summary>
    Friend lblMessage As New Label With {.AutoSize = False, .ForeColor = Color.Yellow}

    Public Sub New()
        MyBase.New()
        Me.Text = "Login"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(320, 170)
        _backcolorDark = gPrefs.PrefFormBackColor
        Me.BackColor = _backcolorDark
        Me.Controls.Add(New Label With {.Text = "User Name", .ForeColor = Color.White, .Location = New Point(15, 20), .Size = New Size(90, 20)})
        Me.Controls.Add(New Label With {.Text = "Password", .ForeColor = Color.White, .Location = New Point(15, 55), .Size = New Size(90, 20)})
        txtUser.SetBounds(110, 18, 190, 22)
        txtPassword.SetBounds(110, 53, 190, 22)
        lblMessage.SetBounds(15, 85, 290, 36)
        btnOK.SetBounds(130, 130, 80, 28)
        btnCancel.SetBounds(220, 130, 80, 28)
        Me.Controls.AddRange(New Control() {txtUser, txtPassword, lblMessage, btnOK, btnCancel})
        ' AcceptButton makes Enter in either text box run btnOK_Click.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>Shows the dialog (modal); True when a user logged in.</summary>
    Friend Function ShowLogin() As Boolean
        Try
            ' The user name starts as the Windows account name, and the password box starts empty.
            txtUser.Text = Environment.UserName
            _isLoaded = True
            ' OK comes only from btnOK_Click. Cancel, Escape or closing the window give a non-OK
            ' result, so the function returns False.
            Return Me.ShowDialog() = DialogResult.OK
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
        ' This line is reached only when showing the dialog threw and the error was logged.
        Return False
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If gBase.LoginUser(txtUser.Text, txtPassword.Text, False) Then
            ' _isClosing is set before DialogResult, because assigning DialogResult closes the
            ' modal form.
            _isClosing = True
            Me.DialogResult = DialogResult.OK
        Else
            lblMessage.Text = "The user name or password is wrong. Please try again."
            ' After a refused attempt only the password is cleared. The user name stays, and focus
            ' goes back to the password for retyping.
            txtPassword.Text = ""
            txtPassword.Focus()
        End If
    End Sub

End Class
