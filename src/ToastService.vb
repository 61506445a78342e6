Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Integer codes for toast kinds (1 success, 2 error, 3 warning, 4 info), exposed read-only so
''' callers can pass them to ShowToast.
''' </summary>
Public Class ToastType
    Private Shared _T_Success As Integer = 1
    Private Shared _T_Error As Integer = 2
    Private Shared _T_Warning As Integer = 3
    Private Shared _T_Info As Integer = 4

    Public Shared ReadOnly Property T_Success As Integer
        Get
            Return _T_Success
        End Get
    End Property

    Public Shared ReadOnly Property T_Error As Integer
        Get
            Return _T_Error
        End Get
    End Property

    Public Shared ReadOnly Property T_Warning As Integer
        Get
            Return _T_Warning
        End Get
    End Property

    Public Shared ReadOnly Property T_Info As Integer
        Get
            Return _T_Info
        End Get
    End Property
End Class

Public Class ToastService
    Private Shared _instance As ToastService
    Public Shared ReadOnly Property Instance As ToastService
        Get
            If _instance Is Nothing Then _instance = New ToastService()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Success is green, warning orange and error dark red; info and any unrecognised code fall
    ''' back to dark grey. The toast opens modelessly, so the call returns at once.
    ''' </summary>
    Public Sub ShowToast(message As String, typeValue As Integer)
        Try
            Dim toast As New frmToast()
            Dim bgCol As Color
            If typeValue = ToastType.T_Success Then
                bgCol = Color.FromArgb(34, 139, 34)
            ElseIf typeValue = ToastType.T_Warning Then
                bgCol = Color.FromArgb(255, 165, 0)
            ElseIf typeValue = ToastType.T_Error Then
                bgCol = Color.FromArgb(178, 34, 34)
            Else
                bgCol = Color.FromArgb(45, 45, 48)
            End If
            toast.ShowMessage(message, bgCol)
            toast.Show()
        Catch ex As Exception
            ' Failures are logged and never reach the caller, so showing a toast cannot interrupt
            ' the operation that asked for it.
            Logger.LogError(ex, "ToastService.ShowToast")
        End Try
    End Sub
End Class
