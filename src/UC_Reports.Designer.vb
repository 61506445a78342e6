<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UC_Reports
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        pnlHeader = New Panel()
        lblMastersTitle = New Label()
        pnlFilter = New Panel()
        btnExportExcel = New Button()
        btnGenerate = New Button()
        cmbMaterial = New ComboBox()
        LabelMaterial = New Label()
        cmbParty = New ComboBox()
        LabelParty = New Label()
        dtpTo = New DateTimePicker()
        LabelTo = New Label()
        dtpFrom = New DateTimePicker()
        LabelFrom = New Label()
        btnPrintReport = New Button()
        dgvReports = New DataGridView()
        pnlSummary = New Panel()
        lblTotalWeight = New Label()
        LabelSumTitle = New Label()
        lblTotalSlips = New Label()
        lblTotalGross = New Label()
        lblTotalTare = New Label()
        lblTotalNet = New Label()
        lblTotalFinal = New Label()
        lblTotalAmount = New Label()
        lblTotalCharges = New Label()
        pnlHeader.SuspendLayout()
        pnlFilter.SuspendLayout()
        CType(dgvReports, ComponentModel.ISupportInitialize).BeginInit()
        pnlSummary.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlHeader
        ' 
        pnlHeader.BackColor = Color.FromArgb(CByte(26), CByte(51), CByte(83))
        pnlHeader.Controls.Add(lblMastersTitle)
        pnlHeader.Dock = DockStyle.Top
        pnlHeader.Location = New Point(0, 0)
        pnlHeader.Name = "pnlHeader"
        pnlHeader.Size = New Size(920, 52)
        pnlHeader.TabIndex = 1
        ' 
        ' lblMastersTitle
        ' 
        lblMastersTitle.AutoSize = True
        lblMastersTitle.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblMastersTitle.ForeColor = Color.White
        lblMastersTitle.Location = New Point(16, 14)
        lblMastersTitle.Name = "lblMastersTitle"
        lblMastersTitle.Size = New Size(197, 25)
        lblMastersTitle.TabIndex = 0
        lblMastersTitle.Text = "📊 Reports & Analytics"
        ' 
        ' pnlFilter
        ' 
        pnlFilter.BackColor = Color.FromArgb(CByte(240), CByte(244), CByte(250))
        pnlFilter.Controls.Add(btnExportExcel)
        pnlFilter.Controls.Add(btnGenerate)
        pnlFilter.Controls.Add(cmbMaterial)
        pnlFilter.Controls.Add(LabelMaterial)
        pnlFilter.Controls.Add(cmbParty)
        pnlFilter.Controls.Add(LabelParty)
        pnlFilter.Controls.Add(dtpTo)
        pnlFilter.Controls.Add(LabelTo)
        pnlFilter.Controls.Add(dtpFrom)
        pnlFilter.Controls.Add(LabelFrom)
        pnlFilter.Controls.Add(btnPrintReport)
        pnlFilter.Dock = DockStyle.Top
        pnlFilter.Location = New Point(0, 52)
        pnlFilter.Name = "pnlFilter"
        pnlFilter.Size = New Size(920, 100)
        pnlFilter.TabIndex = 3
        ' 
        ' btnExportExcel
        ' 
        btnExportExcel.BackColor = Color.FromArgb(CByte(40), CByte(167), CByte(69))
        btnExportExcel.FlatAppearance.BorderSize = 0
        btnExportExcel.FlatStyle = FlatStyle.Flat
        btnExportExcel.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnExportExcel.ForeColor = Color.White
        btnExportExcel.Location = New Point(660, 50)
        btnExportExcel.Name = "btnExportExcel"
        btnExportExcel.Size = New Size(120, 35)
        btnExportExcel.TabIndex = 0
        btnExportExcel.Text = "📊 Export Excel"
        btnExportExcel.UseVisualStyleBackColor = False
        ' 
        ' btnGenerate
        ' 
        btnGenerate.BackColor = Color.FromArgb(CByte(47), CByte(126), CByte(245))
        btnGenerate.FlatAppearance.BorderSize = 0
        btnGenerate.FlatStyle = FlatStyle.Flat
        btnGenerate.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnGenerate.ForeColor = Color.White
        btnGenerate.Location = New Point(660, 9)
        btnGenerate.Name = "btnGenerate"
        btnGenerate.Size = New Size(120, 35)
        btnGenerate.TabIndex = 1
        btnGenerate.Text = "🔍 Generate"
        btnGenerate.UseVisualStyleBackColor = False
        ' 
        ' cmbMaterial
        ' 
        cmbMaterial.DropDownStyle = ComboBoxStyle.DropDownList
        cmbMaterial.Location = New Point(500, 40)
        cmbMaterial.Name = "cmbMaterial"
        cmbMaterial.Size = New Size(150, 25)
        cmbMaterial.TabIndex = 2
        ' 
        ' LabelMaterial
        ' 
        LabelMaterial.Location = New Point(500, 20)
        LabelMaterial.Name = "LabelMaterial"
        LabelMaterial.Size = New Size(100, 23)
        LabelMaterial.TabIndex = 3
        LabelMaterial.Text = "Material:"
        ' 
        ' cmbParty
        ' 
        cmbParty.DropDownStyle = ComboBoxStyle.DropDownList
        cmbParty.Location = New Point(340, 40)
        cmbParty.Name = "cmbParty"
        cmbParty.Size = New Size(150, 25)
        cmbParty.TabIndex = 4
        ' 
        ' LabelParty
        ' 
        LabelParty.Location = New Point(340, 20)
        LabelParty.Name = "LabelParty"
        LabelParty.Size = New Size(100, 23)
        LabelParty.TabIndex = 5
        LabelParty.Text = "Party:"
        ' 
        ' dtpTo
        ' 
        dtpTo.Location = New Point(180, 40)
        dtpTo.Name = "dtpTo"
        dtpTo.Size = New Size(150, 25)
        dtpTo.TabIndex = 6
        ' 
        ' LabelTo
        ' 
        LabelTo.Location = New Point(180, 20)
        LabelTo.Name = "LabelTo"
        LabelTo.Size = New Size(100, 23)
        LabelTo.TabIndex = 7
        LabelTo.Text = "To Date:"
        ' 
        ' dtpFrom
        ' 
        dtpFrom.Location = New Point(20, 40)
        dtpFrom.Name = "dtpFrom"
        dtpFrom.Size = New Size(150, 25)
        dtpFrom.TabIndex = 8
        ' 
        ' LabelFrom
        ' 
        LabelFrom.Location = New Point(20, 20)
        LabelFrom.Name = "LabelFrom"
        LabelFrom.Size = New Size(100, 23)
        LabelFrom.TabIndex = 9
        LabelFrom.Text = "From Date:"
        ' 
        ' btnPrintReport
        ' 
        btnPrintReport.BackColor = Color.FromArgb(CByte(255), CByte(165), CByte(0))
        btnPrintReport.FlatAppearance.BorderSize = 0
        btnPrintReport.FlatStyle = FlatStyle.Flat
        btnPrintReport.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnPrintReport.ForeColor = Color.White
        btnPrintReport.Location = New Point(786, 9)
        btnPrintReport.Name = "btnPrintReport"
        btnPrintReport.Size = New Size(120, 35)
        btnPrintReport.TabIndex = 10
        btnPrintReport.Text = "🖨️ Print Report"
        btnPrintReport.UseVisualStyleBackColor = False
        ' 
        ' dgvReports
        ' 
        dgvReports.Dock = DockStyle.Fill
        dgvReports.Location = New Point(0, 152)
        dgvReports.Name = "dgvReports"
        dgvReports.Size = New Size(920, 202)
        dgvReports.TabIndex = 0
        ' 
        ' pnlSummary
        ' 
        pnlSummary.BackColor = Color.FromArgb(CByte(26), CByte(51), CByte(83))
        pnlSummary.Controls.Add(lblTotalCharges)
        pnlSummary.Controls.Add(lblTotalAmount)
        pnlSummary.Controls.Add(lblTotalFinal)
        pnlSummary.Controls.Add(lblTotalNet)
        pnlSummary.Controls.Add(lblTotalTare)
        pnlSummary.Controls.Add(lblTotalGross)
        pnlSummary.Controls.Add(lblTotalSlips)
        pnlSummary.Dock = DockStyle.Bottom
        pnlSummary.Location = New Point(0, 354)
        pnlSummary.Name = "pnlSummary"
        pnlSummary.Size = New Size(920, 78)
        pnlSummary.TabIndex = 2
        ' 
        ' lblTotalWeight
        ' 
        lblTotalWeight.Location = New Point(0, 0)
        lblTotalWeight.Name = "lblTotalWeight"
        lblTotalWeight.Size = New Size(100, 23)
        lblTotalWeight.TabIndex = 0
        ' 
        ' LabelSumTitle
        ' 
        LabelSumTitle.AutoSize = True
        LabelSumTitle.ForeColor = Color.White
        LabelSumTitle.Location = New Point(20, 20)
        LabelSumTitle.Name = "LabelSumTitle"
        LabelSumTitle.Size = New Size(65, 17)
        LabelSumTitle.TabIndex = 3
        LabelSumTitle.Text = "Summary:"
        ' 
        ' lblTotalSlips
        ' 
        lblTotalSlips.AutoSize = True
        lblTotalSlips.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalSlips.ForeColor = Color.White
        lblTotalSlips.Location = New Point(17, 28)
        lblTotalSlips.Name = "lblTotalSlips"
        lblTotalSlips.Size = New Size(75, 15)
        lblTotalSlips.TabIndex = 7
        lblTotalSlips.Text = "Total Slips: 0"
        ' 
        ' lblTotalGross
        ' 
        lblTotalGross.AutoSize = True
        lblTotalGross.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalGross.ForeColor = Color.LightGreen
        lblTotalGross.Location = New Point(142, 3)
        lblTotalGross.Name = "lblTotalGross"
        lblTotalGross.Size = New Size(71, 15)
        lblTotalGross.TabIndex = 8
        lblTotalGross.Text = "Gross: 0 KG"
        ' 
        ' lblTotalTare
        ' 
        lblTotalTare.AutoSize = True
        lblTotalTare.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalTare.ForeColor = Color.Yellow
        lblTotalTare.Location = New Point(149, 28)
        lblTotalTare.Name = "lblTotalTare"
        lblTotalTare.Size = New Size(64, 15)
        lblTotalTare.TabIndex = 9
        lblTotalTare.Text = "Tare: 0 KG"
        ' 
        ' lblTotalNet
        ' 
        lblTotalNet.AutoSize = True
        lblTotalNet.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalNet.ForeColor = Color.White
        lblTotalNet.Location = New Point(152, 54)
        lblTotalNet.Name = "lblTotalNet"
        lblTotalNet.Size = New Size(61, 15)
        lblTotalNet.TabIndex = 10
        lblTotalNet.Text = "Net: 0 KG"
        ' 
        ' lblTotalFinal
        ' 
        lblTotalFinal.AutoSize = True
        lblTotalFinal.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalFinal.ForeColor = Color.LightGreen
        lblTotalFinal.Location = New Point(390, 28)
        lblTotalFinal.Name = "lblTotalFinal"
        lblTotalFinal.Size = New Size(65, 15)
        lblTotalFinal.TabIndex = 11
        lblTotalFinal.Text = "Final: 0 KG"
        ' 
        ' lblTotalAmount
        ' 
        lblTotalAmount.AutoSize = True
        lblTotalAmount.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalAmount.ForeColor = Color.Goldenrod
        lblTotalAmount.Location = New Point(596, 28)
        lblTotalAmount.Name = "lblTotalAmount"
        lblTotalAmount.Size = New Size(89, 15)
        lblTotalAmount.TabIndex = 12
        lblTotalAmount.Text = "Amount: ₹0.00"
        ' 
        ' lblTotalCharges
        ' 
        lblTotalCharges.AutoSize = True
        lblTotalCharges.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalCharges.ForeColor = Color.Orange
        lblTotalCharges.Location = New Point(820, 28)
        lblTotalCharges.Name = "lblTotalCharges"
        lblTotalCharges.Size = New Size(88, 15)
        lblTotalCharges.TabIndex = 13
        lblTotalCharges.Text = "Charges: ₹0.00"
        ' 
        ' UC_Reports
        ' 
        ClientSize = New Size(920, 432)
        Controls.Add(dgvReports)
        Controls.Add(pnlFilter)
        Controls.Add(pnlHeader)
        Controls.Add(pnlSummary)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Name = "UC_Reports"
        Text = "Reports"
        pnlHeader.ResumeLayout(False)
        pnlHeader.PerformLayout()
        pnlFilter.ResumeLayout(False)
        CType(dgvReports, ComponentModel.ISupportInitialize).EndInit()
        pnlSummary.ResumeLayout(False)
        pnlSummary.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents pnlHeader As Panel
    Friend WithEvents pnlFilter As Panel
    Friend WithEvents btnExportExcel As Button
    Friend WithEvents btnGenerate As Button
    Friend WithEvents cmbMaterial As ComboBox
    Friend WithEvents LabelMaterial As Label
    Friend WithEvents cmbParty As ComboBox
    Friend WithEvents LabelParty As Label
    Friend WithEvents dtpTo As DateTimePicker
    Friend WithEvents LabelTo As Label
    Friend WithEvents dtpFrom As DateTimePicker
    Friend WithEvents LabelFrom As Label
    Friend WithEvents dgvReports As DataGridView
    Friend WithEvents pnlSummary As Panel
    Friend WithEvents lblTotalWeight As Label
    Friend WithEvents LabelSumTitle As Label
    Friend WithEvents btnPrintReport As Button
    Friend WithEvents lblMastersTitle As Label
    Friend WithEvents lblTotalSlips As Label
    Friend WithEvents lblTotalGross As Label
    Friend WithEvents lblTotalTare As Label
    Friend WithEvents lblTotalNet As Label
    Friend WithEvents lblTotalFinal As Label
    Friend WithEvents lblTotalAmount As Label
    Friend WithEvents lblTotalCharges As Label
End Class
