''' <summary>
''' Form that forces the user to set their own password.
''' Cannot be closed until a valid new password is saved.
''' </summary>
Public Class frmChangePassword

    ''' <summary>
    ''' Identifies the users row that DoSave updates. It is fixed for the life of the form.
    ''' </summary>
    Private ReadOnly _userId As Integer

    Public Sub New(userId As Integer, username As String)
        _userId = userId
        SetupUI(username)
    End Sub

    Private Sub SetupUI(username As String)
        Me.Text = "Change Password"
        Me.Size = New Size(420, 340)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        ControlBox = False          ' Can't be closed via X
        Me.BackColor = Color.White

        Dim padX As Integer = 30
        Dim fieldW As Integer = 340

        Controls.Add(New Label() With {
            .Text = "Set a New Password", .Font = New Font("Segoe UI", 14, FontStyle.Bold),
            .Location = New Point(padX, 20), .AutoSize = True})
        Controls.Add(New Label() With {
            .Text = $"This is a default password for '{username}'. Please set your own password to continue.",
            .Location = New Point(padX, 55), .Size = New Size(fieldW, 40),
            .ForeColor = Color.FromArgb(90, 90, 90)})

        Controls.Add(New Label() With {.Text = "New Password", .Location = New Point(padX, 105)})
        txtNewPassword = New TextBox() With {.Location = New Point(padX, 128), .Width = fieldW, .UseSystemPasswordChar = True}
        Controls.Add(txtNewPassword)

        Controls.Add(New Label() With {.Text = "Confirm Password", .Location = New Point(padX, 165)})
        txtConfirmPassword = New TextBox() With {.Location = New Point(padX, 188), .Width = fieldW, .UseSystemPasswordChar = True}
        Controls.Add(txtConfirmPassword)

        lblStatus = New Label() With {.Location = New Point(padX, 222), .Size = New Size(fieldW, 30), .ForeColor = Color.Red}
        Controls.Add(lblStatus)

        btnSave = New Button() With {
            .Text = "Save & Continue", .Location = New Point(padX, 258),
            .Size = New Size(fieldW, 42),
            .BackColor = Color.FromArgb(26, 100, 255), .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat}
        btnSave.FlatAppearance.BorderSize = 0
        AddHandler btnSave.Click, AddressOf DoSave
        Controls.Add(btnSave)

        AcceptButton = btnSave
    End Sub

    ''' <summary>
    ''' Every close attempt is cancelled while DialogResult is not OK. With the control box hidden
    ''' and no cancel button, only a successful DoSave lets the form close.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Prevent accidental close before setting a password
        If DialogResult <> System.Windows.Forms.DialogResult.OK Then e.Cancel = True
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Validation runs in a fixed order: length first, then the match check. Each failure shows its
    ''' message and returns with the form still open. The length is taken on the raw text, so spaces
    ''' count, and a five-character entry such as "abc12" is rejected before the confirmation is
    ''' even compared.
    ''' </summary>
    Private Sub DoSave(sender As Object, e As EventArgs)
        Dim newPass As String = txtNewPassword.Text
        Dim confirm As String = txtConfirmPassword.Text

        If newPass.Length < 6 Then
            lblStatus.Text = "Password must be at least 6 characters"
            Return
        End If
        If newPass <> confirm Then
            lblStatus.Text = "Passwords do not match"
            Return
        End If

        Try
            ' The hashed password is stored, and the same UPDATE clears must_change_password so
            ' that this prompt is not forced again. Both values are passed as parameters.
            Dim hashed As String = SecurityHelper.Instance.HashPassword(newPass)
            DatabaseHelper.ExecuteNonQuery(
                "UPDATE users SET password=@p, must_change_password=0 WHERE id=@id",
                New Dictionary(Of String, Object) From {
                    {"@p", hashed}, {"@id", _userId}})
            ' DialogResult is set to OK before Close() so that OnFormClosing lets the close go
            ' through.
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        Catch ex As Exception
            Logger.LogError(ex, "frmChangePassword.DoSave")
            lblStatus.Text = "Failed to save password: " & ex.Message
        End Try
    End Sub
End Class
