Imports System.Security.Cryptography
Imports System.Text

Public Class SecurityHelper
    Private Shared _instance As SecurityHelper
    Public Shared ReadOnly Property Instance As SecurityHelper
        Get
            If _instance Is Nothing Then _instance = New SecurityHelper()
            Return _instance
        End Get
    End Property

    Public Function HashPassword(password As String) As String
        If String.IsNullOrEmpty(password) Then Return ""
        Using hasher As SHA256 = SHA256.Create()
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(password)
            Dim hash As Byte() = hasher.ComputeHash(bytes)
            Dim builder As New StringBuilder()
            For Each b As Byte In hash
                builder.Append(b.ToString("x2"))
            Next
            Return builder.ToString()
        End Using
    End Function

    Public Function VerifyPassword(inputPassword As String, hashedPassword As String) As Boolean
        Return HashPassword(inputPassword) = hashedPassword
    End Function
End Class
