''' <summary>
''' Drives the login form by filling its username and password boxes and invoking DoLogin, then
''' judges the outcome by the status label, the users table, SessionManager and the open forms. The
''' first test stays on the failure paths and asserts that no frmMain ever opens. The second walks a
''' first login that must pass through frmChangePassword, then checks the stored password, the
''' session values, and that the login form is hidden and then disposed once the main window closes.
''' It then logs in again with the new password and with an older unsalted hash written straight
''' into the table. MainWindow only finds the first open frmMain, so every opened main window is
''' closed before the next login.
''' </summary>
Public Class LoginTests

    Private Shared Sub TryLogin(login As frmLogin, user As String, pass As String)
        Ui.Field(Of TextBox)(login, "txtUsername").Text = user
        Ui.Field(Of TextBox)(login, "txtPassword").Text = pass
        Ui.Call(login, "DoLogin")
    End Sub

    Private Shared Function MainWindow() As frmMain
        Return Application.OpenForms.OfType(Of frmMain)().FirstOrDefault()
    End Function

    <Fact>
    Public Sub WrongOrEmptyLoginStaysOnTheForm()
        Ui.Run(Sub()
                   Dim login As New frmLogin()
                   login.Show()
                   TryLogin(login, "admin", "")
                   Assert.Equal("Enter username and password", Ui.Field(Of Label)(login, "lblStatus").Text)
                   TryLogin(login, "admin", "wrong-pass")
                   Assert.Equal("Invalid username or password", Ui.Field(Of Label)(login, "lblStatus").Text)
                   ' An unknown user with the right default password gets the same message as a
                   ' wrong password, so the form doesn't tell which part failed.
                   TryLogin(login, "nobody", DatabaseHelper.DefaultAdminPassword)
                   Assert.Equal("Invalid username or password", Ui.Field(Of Label)(login, "lblStatus").Text)
                   Assert.Null(MainWindow())
                   login.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FirstLoginForcesAPasswordChangeThenOpensTheMainWindow()
        Ui.Run(Sub()
                   ' The session IDs start at 0, so the later checks for 1 prove that the login
                   ' set them.
                   SessionManager.UserId = 0 : SessionManager.BranchId = 0
                   DatabaseHelper.SaveSetting("Company_Name", "Acme Weighing")
                   Dim login As New frmLogin()
                   login.Show()
                   Dim changed = False
                   Dim tmr = Ui.AnswerDialogs(Sub(f)
                                                  ' Only the change-password form is filled in; any
                                                  ' other form handed to this callback is left alone.
                                                  If TypeOf f IsNot frmChangePassword Then Return
                                                  Ui.Field(Of TextBox)(f, "txtNewPassword").Text = "secret1"
                                                  Ui.Field(Of TextBox)(f, "txtConfirmPassword").Text = "secret1"
                                                  Ui.Call(f, "DoSave")
                                                  changed = True
                                              End Sub)
                   TryLogin(login, "admin", DatabaseHelper.DefaultAdminPassword)
                   tmr.Stop()
                   Assert.True(changed)
                   ' Saving the new password clears the must-change flag, so the next login skips
                   ' the change form.
                   Assert.Equal(0L, Ui.Scalar("SELECT must_change_password FROM users WHERE username='admin'"))
                   ' Salted: hashing the same password again gives another hash.
                   Assert.NotEqual(SecurityHelper.Instance.HashPassword("secret1"), Ui.Scalar("SELECT password FROM users WHERE username='admin'"))
                   Assert.Equal(1, SessionManager.UserId)
                   Assert.Equal(1, SessionManager.BranchId)
                   Assert.Equal("Acme Weighing", SessionManager.CompanyName)
                   Dim main = MainWindow()
                   Assert.NotNull(main)
                   ' The login form stays alive but hidden while the main window is open, and is
                   ' disposed only when the main window closes.
                   Assert.False(login.Visible)
                   main.Close()
                   Assert.True(login.IsDisposed)

                   ' The new password now logs in straight to the main window.
                   Dim again As New frmLogin()
                   again.Show()
                   TryLogin(again, "admin", "secret1")
                   Assert.NotNull(MainWindow())
                   MainWindow().Close()

                   ' A hash stored before salting, the plain SHA-256 digest of secret1, still logs in.
                   DatabaseHelper.ExecuteNonQuery("UPDATE users SET password='5b1d9d6a65bf51cfc5d39ab5f657c3f1ce7d285e69d61d65355dd8b9c017e26d'", Nothing)
                   Dim legacy As New frmLogin()
                   legacy.Show()
                   TryLogin(legacy, "admin", "secret1")
                   Assert.NotNull(MainWindow())
                   MainWindow().Close()
               End Sub)
    End Sub
End Class
