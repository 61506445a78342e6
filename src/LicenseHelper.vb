Imports System.IO

''' <summary>
''' Binds a license to this PC: Activate checks the entered key against one derived from the machine
''' fingerprint and writes a signed activation file, and ValidateLicense reads it back, checking
''' file existence, signature, fingerprint and expiry in that order.
''' </summary>
Public Class LicenseHelper

    Private Const SALT As String = "YOUR_LICENSE_SALT"
    Private Const SECRET As String = "YOUR_LICENSE_SECRET"

    ' ================= PATH =================
    Public Shared ReadOnly Property LicensePath As String
        Get
            ' The activation file lives beside the executable, so each install folder keeps its
            ' own activation.
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "activation.dat")
        End Get
    End Property

    ' ================= FINGERPRINT =================
    Public Shared ReadOnly Property MachineId As String
        Get
            Return HardwareHelper.GetMachineFingerprint()

        End Get
    End Property

    ' ================= GENERATE KEY =================
    Public Shared Function GenerateKey(machineId As String) As String

        ' The key is the first 16 characters of the hash of the machine id, a pipe and SECRET,
        ' uppercased, so the same PC always gets the same key.
        Dim keyMap As String = HardwareHelper.ComputeSha256(machineId & "|" & SECRET).Substring(0, 16).ToUpper
        ' Splitting at 0, 4, 8 and 12 turns the 16 characters into four dash-separated groups of
        ' four, 19 characters in all.
        Return $"{keyMap.Substring(0, 4)}-{keyMap.Substring(4, 4)}-{keyMap.Substring(8, 4)}-{keyMap.Substring(12, 4)}"
    End Function

    ' ================= VALIDATE =================
    Public Shared Function ValidateLicense() As ActivationResult

        If Not File.Exists(LicensePath) Then
            Return New ActivationResult With {
                .Status = ActivationStatus.NotFound,
                .Message = "Software not activated"
            }
        End If
        ' LoadLicense throws on a bad signature or on a file with fewer than four fields; that
        ' exception leaves this method instead of becoming a status.
        Dim license As LicenseData = LoadLicense()

        ' 🔒 Hardware check
        If license.Fingerprint <> MachineId Then
            Return New ActivationResult With {
                .Status = ActivationStatus.HardwareMismatch,
                .Message = "License not valid for this PC"
            }
        End If

        ' ⏳ Expiry check
        If DateTime.Now > license.ExpiresOn Then
            Return New ActivationResult With {
                .Status = ActivationStatus.Expired,
                .Message = "License expired"
            }
        End If

        Return New ActivationResult With {
            .Status = ActivationStatus.Valid,
            .Message = "License valid"
        }
    End Function

    ' ================= ACTIVATE =================
    Public Shared Function Activate(customerName As String, productKey As String, expiryDate As DateTime) As ActivationResult

        Dim expectedKey As String = GenerateKey(MachineId)


        ' Trimming and uppercasing let lowercase or padded input match, but the dashes must still
        ' be typed.
        If productKey.Trim().ToUpper() <> expectedKey Then
            Return New ActivationResult With {
                .Status = ActivationStatus.InvalidKey,
                .Message = "Invalid Product Key"
            }
        End If

        ' The expiry date comes from the caller, not from the key, so only the file signature
        ' protects it afterwards.
        SaveLicense(New LicenseData With {
            .Fingerprint = MachineId,
            .CustomerName = customerName,
            .ExpiresOn = expiryDate
        })

        Return New ActivationResult With {
            .Status = ActivationStatus.Valid,
            .Message = "Activated Successfully"
        }
    End Function

    ' ================= SAVE =================
    Private Shared Sub SaveLicense(lic As LicenseData)

        ' ExpiresOn is written in the current culture's default format and read back with
        ' DateTime.Parse, so saving and loading need compatible cultures; CustomerName must not
        ' contain a pipe or the fields shift.
        Dim raw = $"{lic.Fingerprint}|{lic.CustomerName}|{lic.ExpiresOn}"
        Dim sig = HardwareHelper.ComputeSha256(raw & SECRET)

        Dim finalData = raw & "|" & sig
        File.WriteAllText(LicensePath, finalData)
    End Sub
    ' ================= LOAD =================
    Private Shared Function LoadLicense() As LicenseData

        Dim parts = File.ReadAllText(LicensePath).Split("|"c)

        Dim raw = $"{parts(0)}|{parts(1)}|{parts(2)}"
        Dim sig = parts(3)

        Dim check = HardwareHelper.ComputeSha256(raw & SECRET)
        ' Changing any field or the signature makes the recomputed hash differ.
        If sig <> check Then Throw New Exception("Tampered License")

        Return New LicenseData With {
            .Fingerprint = parts(0),
            .CustomerName = parts(1),
            .ExpiresOn = DateTime.Parse(parts(2))
        }
    End Function
    ' ================= MODEL =================
    Public Class LicenseData
        Public Property Fingerprint As String
        Public Property CustomerName As String
        Public Property ExpiresOn As DateTime
    End Class

    Public Class ActivationResult
        Public Property Status As ActivationStatus
        Public Property Message As String
        Public ReadOnly Property IsValid As Boolean
            Get
                ' IsValid is derived only from Status, so only the Valid status counts as success.
                Return Status = ActivationStatus.Valid
            End Get
        End Property
    End Class

    Public Enum ActivationStatus
        Valid = 0
        NotFound = 1
        InvalidKey = 2
        Expired = 3
        HardwareMismatch = 4
    End Enum
End Class
