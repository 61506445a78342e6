' Builds a machine fingerprint from four hardware identifiers read through WMI queries: the
' baseboard serial, the processor ID, the total installed memory and the disk serial. Each reader
' returns the first usable value, or a fixed placeholder such as "MB-UNKNOWN" when nothing
' qualifies or the query throws, so each reader always returns a string. GetMachineFingerprint
' joins the four values with "|" and hashes them, while GetHardwareInfo shows the same values as
' readable lines. Each of these two methods runs its own queries.
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text

Public Class HardwareHelper

    ' ================================================================
    '  Individual hardware ID retrievers
    ' ================================================================

    ''' <summary>Motherboard Serial Number — most primary and stable ID</summary>
    Public Shared Function GetMotherboardSerial() As String
        Try
            Using searcher As New ManagementObjectSearcher("SELECT SerialNumber FROM Win32_BaseBoard")
                For Each obj As ManagementBaseObject In searcher.Get()
                    ' The null-conditional operator keeps a missing property from throwing. The
                    ' comparisons below reject common firmware placeholder text, so the next board
                    ' entry or the fallback is used instead.
                    Dim serial As String = obj("SerialNumber")?.ToString().Trim()
                    If Not String.IsNullOrWhiteSpace(serial) AndAlso
                       serial <> "None" AndAlso
                       serial <> "To be filled by O.E.M." Then
                        Return serial
                    End If
                Next
            End Using
        Catch
        End Try
        Return "MB-UNKNOWN"
    End Function

    ''' <summary>Processor ID — secondary layer of protection</summary>
    Public Shared Function GetProcessorId() As String
        Try
            Using searcher As New ManagementObjectSearcher("SELECT ProcessorId FROM Win32_Processor")
                For Each obj As ManagementBaseObject In searcher.Get()
                    Dim id As String = obj("ProcessorId")?.ToString().Trim()
                    If Not String.IsNullOrWhiteSpace(id) Then
                        Return id
                    End If
                Next
            End Using
        Catch
        End Try
        Return "CPU-UNKNOWN"
    End Function

    ''' <summary>Total RAM Size — third hardware layer</summary>
    Public Shared Function GetRamSize() As String
        Try
            Dim totalRam As Long = 0
            Using searcher As New ManagementObjectSearcher("SELECT Capacity FROM Win32_PhysicalMemory")
                For Each obj As ManagementBaseObject In searcher.Get()
                    Dim capacity = obj("Capacity")
                    If capacity IsNot Nothing Then
                        ' Capacity is summed over every memory module, and modules without a value
                        ' are skipped.
                        totalRam += Convert.ToInt64(capacity)
                    End If
                Next
            End Using
            ' The / operator divides as floating point, so 17179869184 bytes gives "16GB". A total
            ' that is not a whole number of gibibytes keeps its fraction, for example 8053063680
            ' bytes gives "7.5GB", and no modules yields "0GB".
            Return (totalRam / (1024 * 1024 * 1024)).ToString() & "GB"
        Catch
        End Try
        Return "RAM-UNKNOWN"
    End Function

    ''' <summary>Disk Drive Serial Number — fourth hardware layer</summary>
    Public Shared Function GetDiskSerial() As String
        Try
            Using searcher As New ManagementObjectSearcher("SELECT SerialNumber FROM Win32_DiskDrive")
                ' The first drive WMI enumerates with a usable serial wins, so the value depends
                ' on the order in which drives are returned.
                For Each obj As ManagementBaseObject In searcher.Get()
                    Dim serial As String = obj("SerialNumber")?.ToString().Trim()
                    If Not String.IsNullOrWhiteSpace(serial) AndAlso serial <> "None" Then
                        Return serial
                    End If
                Next
            End Using
        Catch
        End Try
        Return "DISK-UNKNOWN"
    End Function

    ''' <summary>
    ''' Returns a unique SHA256 fingerprint tied to this physical machine.
    ''' Combines: Motherboard + Processor ID + RAM Size + Disk Serial
    ''' </summary>
    Public Shared Function GetMachineFingerprint() As String
        ' Combine all hardware identifiers
        Dim raw As String = $"{GetMotherboardSerial()}|{GetProcessorId()}|{GetRamSize()}|{GetDiskSerial()}"
        ' Placeholder values are hashed like real ones, so a query that fails on one run and
        ' succeeds on another yields a different fingerprint.
        Return ComputeSha256(raw)
    End Function

    ''' <summary>Returns a human-readable summary of all hardware IDs</summary>
    Public Shared Function GetHardwareInfo() As String
        Dim info As New System.Text.StringBuilder()
        info.AppendLine($"Motherboard : {GetMotherboardSerial()}")
        info.AppendLine($"Processor   : {GetProcessorId()}")
        info.AppendLine($"RAM         : {GetRamSize()}")
        info.Append($"Disk Serial : {GetDiskSerial()}")
        Return info.ToString()
    End Function

    ''' <summary>SHA-256 helper</summary>
    Public Shared Function ComputeSha256(input As String) As String
        Using hasher As SHA256 = SHA256.Create()
            Dim bytes As Byte() = hasher.ComputeHash(Encoding.UTF8.GetBytes(input))
            Dim sb As New StringBuilder()
            For Each b As Byte In bytes
                ' "x2" writes two lowercase hex digits per byte, so the 32-byte SHA-256 digest
                ' becomes a 64-character string.
                sb.Append(b.ToString("x2"))
            Next
            Return sb.ToString()
        End Using
    End Function

End Class
