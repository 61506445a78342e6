Partial Public Class frmEditWeighment
    Inherits System.Windows.Forms.Form

    ' ─── UI Controls ───
    Private txtSlipNo As TextBox
    Private btnLoad As Button
    Private lblVehicle As Label
    Private lblParty As Label
    Private lblMaterial As Label
    Private txtGross As TextBox
    Private txtTare As TextBox
    Private txtDeduction As TextBox
    Private txtNoOfBags As TextBox
    Private txtBagWeight As TextBox
    Private lblNetPreview As Label
    Private lblFinalPreview As Label
    Private lblStatus As Label
    Private btnSave As Button
    Private btnCancel As Button
    Private pnlEditArea As Panel
End Class
