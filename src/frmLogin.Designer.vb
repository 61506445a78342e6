Partial Class frmLogin
    Inherits System.Windows.Forms.Form

    Private txtUsername As TextBox
    Private txtPassword As TextBox
    Private lblStatus As Label
    Private btnLogin As Button
End Class
