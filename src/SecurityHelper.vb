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

    ''' <summary>
    ''' Each password gets its own random salt and 100,000 rounds of PBKDF2 with SHA-256, stored as
    ''' "salt$hash", so equal passwords get different hashes. VerifyPassword passes the stored salt.
    ''' </summary>
    Public Function HashPassword(password As String, Optional salt As String = Nothing) As String
        If String.IsNullOrEmpty(password) Then Return ""
        If salt Is Nothing Then
            Dim saltBytes(15) As Byte
            Using rng As New RNGCryptoServiceProvider()
                rng.GetBytes(saltBytes)
            End Using
            salt = Convert.ToBase64String(saltBytes)
        End If
        Using hasher As New Rfc2898DeriveBytes(password, Convert.FromBase64String(salt), 100000, HashAlgorithmName.SHA256)
            Dim hash As Byte() = hasher.GetBytes(32)
            Dim builder As New StringBuilder(salt & "$")
            For Each b As Byte In hash
                builder.Append(b.ToString("x2"))
            Next
            Return builder.ToString()
        End Using
    End Function

    Public Function VerifyPassword(inputPassword As String, hashedPassword As String) As Boolean
        If hashedPassword.Contains("$") Then Return HashPassword(inputPassword, hashedPassword.Split("$"c)(0)) = hashedPassword
        ' A hash stored before salting is the plain SHA-256 hex digest, and is still checked as one.
        If String.IsNullOrEmpty(inputPassword) Then Return hashedPassword = ""
        Using hasher As SHA256 = SHA256.Create()
            Return BitConverter.ToString(hasher.ComputeHash(Encoding.UTF8.GetBytes(inputPassword))).Replace("-", "").ToLowerInvariant() = hashedPassword
        End Using
    End Function
End Class
