''' <summary>
''' The logged-in user's ids, filled by frmLogin and read by the screens and services.
''' </summary>
Public Class SessionManager
    Public Shared Property UserId As Integer
    Public Shared Property BranchId As Integer
    Public Shared Property CompanyId As Integer
    Public Shared Property CompanyName As String = ""
End Class
