Partial Public Class frmPaymentLock
    Inherits System.Windows.Forms.Form

    Private lblStatus As Label
    Private dtpLockDate As DateTimePicker
    Private btnSetLock As Button
    Private btnClearLock As Button
    Private btnClose As Button
End Class
