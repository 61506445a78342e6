Partial Class UC_Weighment
    Inherits System.Windows.Forms.UserControl

    Private txtSlipNo As TextBox
    Private txtVehicleNo As TextBox
    Private txtVehicleType As TextBox
    Private cmbParty As ComboBox
    Private txtSubParty As TextBox
    Private txtMobile As TextBox
    Private cmbMaterial As ComboBox
    Private cmbWeighType As ComboBox
    Private cmbPaymentMode As ComboBox
    Private txtCharges As TextBox
    Private txtRate As TextBox
    Private txtDeduction As TextBox
    Private txtBags As TextBox
    Private txtBagWeight As TextBox
    Private txtWeight As TextBox
    Private lblManual As Label
    Private cmbPending As ComboBox
    Private txtSecondWeight As TextBox
    Private txtEmail As TextBox
    Private txtPrintSlip As TextBox
End Class
