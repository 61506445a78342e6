Partial Class frmCameraUrlBuilder
    Inherits System.Windows.Forms.Form

    Private cmbBrand As ComboBox
    Private txtIP As TextBox
    Private txtPort As TextBox
    Private txtUser As TextBox
    Private txtPass As TextBox
    Private txtPath As TextBox
    Private lblPreview As Label
    Private btnUse As Button
End Class
