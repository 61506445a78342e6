''' <summary>
''' Login window. A right username and password fills SessionManager and opens the main window;
''' closing the main window ends the program.
''' </summary>
Public Class frmLogin

    Public Sub New()
        SetupUI()
    End Sub

    Private Sub SetupUI()
        Me.Text = "WeighDATA Login"
        Me.Size = New Size(400, 330)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        Me.BackColor = Color.White

        Dim padX As Integer = 30
        Dim fieldW As Integer = 320

        Controls.Add(New Label() With {
            .Text = "WeighDATA Login", .Font = New Font("Segoe UI", 14, FontStyle.Bold),
            .Location = New Point(padX, 20), .AutoSize = True})

        Controls.Add(New Label() With {.Text = "Username", .Location = New Point(padX, 70)})
        txtUsername = New TextBox() With {.Location = New Point(padX, 93), .Width = fieldW}
        Controls.Add(txtUsername)

        Controls.Add(New Label() With {.Text = "Password", .Location = New Point(padX, 130)})
        txtPassword = New TextBox() With {.Location = New Point(padX, 153), .Width = fieldW, .UseSystemPasswordChar = True}
        Controls.Add(txtPassword)

        lblStatus = New Label() With {.Location = New Point(padX, 187), .Size = New Size(fieldW, 30), .ForeColor = Color.Red}
        Controls.Add(lblStatus)

        btnLogin = New Button() With {
            .Text = "Login", .Location = New Point(padX, 223), .Size = New Size(fieldW, 42),
            .BackColor = Color.FromArgb(26, 100, 255), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
        btnLogin.FlatAppearance.BorderSize = 0
        AddHandler btnLogin.Click, AddressOf DoLogin
        Controls.Add(btnLogin)

        ' Pressing Enter in either box triggers DoLogin.
        AcceptButton = btnLogin
    End Sub

    Private Sub DoLogin(sender As Object, e As EventArgs)
        Dim username As String = txtUsername.Text.Trim()
        ' The username is trimmed but the password is not, so spaces in a password count.
        If username = "" OrElse txtPassword.Text = "" Then
            lblStatus.Text = "Enter username and password"
            Return
        End If

        Try
            Dim dt = DatabaseHelper.ExecuteQuery("SELECT * FROM users WHERE username=@u",
                New Dictionary(Of String, Object) From {{"@u", username}})
            ' A missing user and a wrong password give the same message.
            If dt.Rows.Count = 0 OrElse Not SecurityHelper.Instance.VerifyPassword(txtPassword.Text, dt.Rows(0)("password").ToString()) Then
                lblStatus.Text = "Invalid username or password"
                Return
            End If

            Dim user = dt.Rows(0)
            Dim userId = Convert.ToInt32(user("id"))
            If Convert.ToInt32(user("must_change_password")) = 1 Then
                ' The dialog is modal, so the session is filled and the main window opens only
                ' after it closes.
                Using frm As New frmChangePassword(userId, username)
                    frm.ShowDialog(Me)
                End Using
            End If

            ' The session is filled before frmMain is created, so its screens can read these ids
            ' as they build.
            SessionManager.UserId = userId
            SessionManager.CompanyId = Convert.ToInt32(user("company_id"))
            SessionManager.BranchId = Convert.ToInt32(user("branch_id"))
            SessionManager.CompanyName = DatabaseHelper.GetSetting("Company_Name", "WeighDATA")

            ' The password is cleared because this form stays alive, hidden, for the rest of the
            ' run.
            txtPassword.Clear()
            lblStatus.Text = ""
            Dim main As New frmMain()
            ' Hide is used instead of Close because this form must outlive frmMain. Its own Close
            ' is run from frmMain's FormClosed.
            AddHandler main.FormClosed, Sub(s, ev) Close()
            Hide()
            main.Show()
        Catch ex As Exception
            Logger.LogError(ex, "frmLogin.DoLogin")
            lblStatus.Text = "Login failed: " & ex.Message
        End Try
    End Sub
End Class
