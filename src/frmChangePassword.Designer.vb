Partial Class frmChangePassword
    Inherits System.Windows.Forms.Form

    Private txtNewPassword As TextBox
    Private txtConfirmPassword As TextBox
    Private lblStatus As Label
    Private btnSave As Button
End Class
