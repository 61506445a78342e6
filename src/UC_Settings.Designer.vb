Partial Class UC_Settings
    Inherits System.Windows.Forms.UserControl

    Private _boxes As New Dictionary(Of String, TextBox)
    Private btnSave As Button
    Private btnTestWhatsApp As Button
End Class
