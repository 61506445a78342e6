<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_DailyAccounts
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tmrClock = New System.Windows.Forms.Timer(Me.components)
        Me.pnlTopBar = New System.Windows.Forms.Panel()
        Me.pnlTopBarIcon = New System.Windows.Forms.Panel()
        Me.lblTopBarTitle = New System.Windows.Forms.Label()
        Me.lblClock = New System.Windows.Forms.Label()
        Me.pnlFilter = New System.Windows.Forms.Panel()
        Me.lblFromTitle = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.pnlFilterDiv1 = New System.Windows.Forms.Panel()
        Me.lblToTitle = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.pnlStats = New System.Windows.Forms.Panel()
        Me.pnlCardCredit = New System.Windows.Forms.Panel()
        Me.pnlCardCreditAccent = New System.Windows.Forms.Panel()
        Me.lblCreditTitle = New System.Windows.Forms.Label()
        Me.lblCreditColl = New System.Windows.Forms.Label()
        Me.pnlCardUPI = New System.Windows.Forms.Panel()
        Me.pnlCardUPIAccent = New System.Windows.Forms.Panel()
        Me.lblUPITitle = New System.Windows.Forms.Label()
        Me.lblUPIColl = New System.Windows.Forms.Label()
        Me.pnlCardMonth = New System.Windows.Forms.Panel()
        Me.pnlCardMonthAccent = New System.Windows.Forms.Panel()
        Me.lblMonthTitle = New System.Windows.Forms.Label()
        Me.lblMonthTotal = New System.Windows.Forms.Label()
        Me.pnlCardCash = New System.Windows.Forms.Panel()
        Me.pnlCardCashAccent = New System.Windows.Forms.Panel()
        Me.lblCashTitle = New System.Windows.Forms.Label()
        Me.lblCashColl = New System.Windows.Forms.Label()
        Me.pnlCardTotal = New System.Windows.Forms.Panel()
        Me.pnlCardTotalAccent = New System.Windows.Forms.Panel()
        Me.lblCollTitle = New System.Windows.Forms.Label()
        Me.lblCollVal = New System.Windows.Forms.Label()
        Me.lblCollSub = New System.Windows.Forms.Label()
        Me.pnlCardOpening = New System.Windows.Forms.Panel()
        Me.pnlCardOpeningAccent = New System.Windows.Forms.Panel()
        Me.lblOpeningTitle = New System.Windows.Forms.Label()
        Me.lblOpeningBal = New System.Windows.Forms.Label()
        Me.pnlExpenseInput = New System.Windows.Forms.Panel()
        Me.pnlExpInputHead = New System.Windows.Forms.Panel()
        Me.lblExpTitle = New System.Windows.Forms.Label()
        Me.pnlExpInputBody = New System.Windows.Forms.Panel()
        Me.lblExpDesc = New System.Windows.Forms.Label()
        Me.txtExpenseDesc = New System.Windows.Forms.TextBox()
        Me.lblExpAmt = New System.Windows.Forms.Label()
        Me.txtExpenseAmount = New System.Windows.Forms.TextBox()
        Me.btnAddExpense = New System.Windows.Forms.Button()
        Me.pnlGridOuter = New System.Windows.Forms.Panel()
        Me.pnlGridHead = New System.Windows.Forms.Panel()
        Me.lblGridTitle = New System.Windows.Forms.Label()
        Me.lblGridCount = New System.Windows.Forms.Label()
        Me.dgvExpenses = New System.Windows.Forms.DataGridView()
        Me.pnlSummary = New System.Windows.Forms.Panel()
        Me.lblTotalExpenses = New System.Windows.Forms.Label()
        Me.pnlSumDiv1 = New System.Windows.Forms.Panel()
        Me.lblSumOpenLabel = New System.Windows.Forms.Label()
        Me.lblSumOpenVal = New System.Windows.Forms.Label()
        Me.pnlSumDiv2 = New System.Windows.Forms.Panel()
        Me.lblSumCashLabel = New System.Windows.Forms.Label()
        Me.lblSumCashVal = New System.Windows.Forms.Label()
        Me.pnlSumDiv3 = New System.Windows.Forms.Panel()
        Me.lblBalanceAmount = New System.Windows.Forms.Label()
        Me.pnlHandover = New System.Windows.Forms.Panel()
        Me.pnlHandoverHead = New System.Windows.Forms.Panel()
        Me.lblHandoverHeadTitle = New System.Windows.Forms.Label()
        Me.lblHandoverHeadSub = New System.Windows.Forms.Label()
        Me.pnlHandoverBody = New System.Windows.Forms.Panel()
        Me.lblHandoverTitle = New System.Windows.Forms.Label()
        Me.txtHandoverTo = New System.Windows.Forms.TextBox()
        Me.pnlBalBox = New System.Windows.Forms.Panel()
        Me.lblHBOpenLabel = New System.Windows.Forms.Label()
        Me.lblHBOpenVal = New System.Windows.Forms.Label()
        Me.lblHBCashLabel = New System.Windows.Forms.Label()
        Me.lblHBCashVal = New System.Windows.Forms.Label()
        Me.lblHBExpLabel = New System.Windows.Forms.Label()
        Me.lblHBExpVal = New System.Windows.Forms.Label()
        Me.pnlBalBoxDiv = New System.Windows.Forms.Panel()
        Me.lblHBTotalLabel = New System.Windows.Forms.Label()
        Me.lblHBTotalVal = New System.Windows.Forms.Label()
        Me.btnCloseAccount = New System.Windows.Forms.Button()
        Me.pnlTopBar.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.pnlStats.SuspendLayout()
        Me.pnlCardCredit.SuspendLayout()
        Me.pnlCardUPI.SuspendLayout()
        Me.pnlCardMonth.SuspendLayout()
        Me.pnlCardCash.SuspendLayout()
        Me.pnlCardTotal.SuspendLayout()
        Me.pnlCardOpening.SuspendLayout()
        Me.pnlExpenseInput.SuspendLayout()
        Me.pnlExpInputHead.SuspendLayout()
        Me.pnlExpInputBody.SuspendLayout()
        Me.pnlGridOuter.SuspendLayout()
        Me.pnlGridHead.SuspendLayout()
        CType(Me.dgvExpenses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSummary.SuspendLayout()
        Me.pnlHandover.SuspendLayout()
        Me.pnlHandoverHead.SuspendLayout()
        Me.pnlHandoverBody.SuspendLayout()
        Me.pnlBalBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrClock
        '
        Me.tmrClock.Enabled = True
        Me.tmrClock.Interval = 1000
        '
        'pnlTopBar
        '
        Me.pnlTopBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.pnlTopBar.Controls.Add(Me.pnlTopBarIcon)
        Me.pnlTopBar.Controls.Add(Me.lblTopBarTitle)
        Me.pnlTopBar.Controls.Add(Me.lblClock)
        Me.pnlTopBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopBar.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopBar.Name = "pnlTopBar"
        Me.pnlTopBar.Size = New System.Drawing.Size(1113, 52)
        Me.pnlTopBar.TabIndex = 0
        '
        'pnlTopBarIcon
        '
        Me.pnlTopBarIcon.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlTopBarIcon.Location = New System.Drawing.Point(16, 12)
        Me.pnlTopBarIcon.Name = "pnlTopBarIcon"
        Me.pnlTopBarIcon.Size = New System.Drawing.Size(28, 28)
        Me.pnlTopBarIcon.TabIndex = 0
        '
        'lblTopBarTitle
        '
        Me.lblTopBarTitle.AutoSize = True
        Me.lblTopBarTitle.Font = New System.Drawing.Font("Segoe UI", 11.0!)
        Me.lblTopBarTitle.ForeColor = System.Drawing.Color.White
        Me.lblTopBarTitle.Location = New System.Drawing.Point(52, 15)
        Me.lblTopBarTitle.Name = "lblTopBarTitle"
        Me.lblTopBarTitle.Size = New System.Drawing.Size(136, 20)
        Me.lblTopBarTitle.TabIndex = 1
        Me.lblTopBarTitle.Text = "Daily Cash Account"
        '
        'lblClock
        '
        Me.lblClock.AutoSize = True
        Me.lblClock.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblClock.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.lblClock.Location = New System.Drawing.Point(750, 18)
        Me.lblClock.Name = "lblClock"
        Me.lblClock.Size = New System.Drawing.Size(0, 15)
        Me.lblClock.TabIndex = 2
        '
        'pnlFilter
        '
        Me.pnlFilter.BackColor = System.Drawing.Color.White
        Me.pnlFilter.Controls.Add(Me.lblFromTitle)
        Me.pnlFilter.Controls.Add(Me.dtpFrom)
        Me.pnlFilter.Controls.Add(Me.pnlFilterDiv1)
        Me.pnlFilter.Controls.Add(Me.lblToTitle)
        Me.pnlFilter.Controls.Add(Me.dtpTo)
        Me.pnlFilter.Location = New System.Drawing.Point(0, 50)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(1113, 50)
        Me.pnlFilter.TabIndex = 1
        '
        'lblFromTitle
        '
        Me.lblFromTitle.AutoSize = True
        Me.lblFromTitle.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblFromTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblFromTitle.Location = New System.Drawing.Point(20, 18)
        Me.lblFromTitle.Name = "lblFromTitle"
        Me.lblFromTitle.Size = New System.Drawing.Size(39, 13)
        Me.lblFromTitle.TabIndex = 0
        Me.lblFromTitle.Text = "FROM"
        '
        'dtpFrom
        '
        Me.dtpFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(70, 14)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(140, 23)
        Me.dtpFrom.TabIndex = 1
        '
        'pnlFilterDiv1
        '
        Me.pnlFilterDiv1.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.pnlFilterDiv1.Location = New System.Drawing.Point(222, 15)
        Me.pnlFilterDiv1.Name = "pnlFilterDiv1"
        Me.pnlFilterDiv1.Size = New System.Drawing.Size(1, 20)
        Me.pnlFilterDiv1.TabIndex = 2
        '
        'lblToTitle
        '
        Me.lblToTitle.AutoSize = True
        Me.lblToTitle.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblToTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblToTitle.Location = New System.Drawing.Point(234, 18)
        Me.lblToTitle.Name = "lblToTitle"
        Me.lblToTitle.Size = New System.Drawing.Size(21, 13)
        Me.lblToTitle.TabIndex = 3
        Me.lblToTitle.Text = "TO"
        '
        'dtpTo
        '
        Me.dtpTo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(260, 14)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(140, 23)
        Me.dtpTo.TabIndex = 4
        '
        'pnlStats
        '
        Me.pnlStats.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlStats.Controls.Add(Me.pnlCardCredit)
        Me.pnlStats.Controls.Add(Me.pnlCardUPI)
        Me.pnlStats.Controls.Add(Me.pnlCardMonth)
        Me.pnlStats.Controls.Add(Me.pnlCardCash)
        Me.pnlStats.Controls.Add(Me.pnlCardTotal)
        Me.pnlStats.Controls.Add(Me.pnlCardOpening)
        Me.pnlStats.Location = New System.Drawing.Point(16, 114)
        Me.pnlStats.Name = "pnlStats"
        Me.pnlStats.Size = New System.Drawing.Size(1081, 100)
        Me.pnlStats.TabIndex = 2
        '
        'pnlCardCredit
        '
        Me.pnlCardCredit.BackColor = System.Drawing.Color.White
        Me.pnlCardCredit.Controls.Add(Me.pnlCardCreditAccent)
        Me.pnlCardCredit.Controls.Add(Me.lblCreditTitle)
        Me.pnlCardCredit.Controls.Add(Me.lblCreditColl)
        Me.pnlCardCredit.Location = New System.Drawing.Point(15, 7)
        Me.pnlCardCredit.Name = "pnlCardCredit"
        Me.pnlCardCredit.Size = New System.Drawing.Size(170, 90)
        Me.pnlCardCredit.TabIndex = 3
        '
        'pnlCardCreditAccent
        '
        Me.pnlCardCreditAccent.BackColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(23, Byte), Integer))
        Me.pnlCardCreditAccent.Location = New System.Drawing.Point(0, 0)
        Me.pnlCardCreditAccent.Name = "pnlCardCreditAccent"
        Me.pnlCardCreditAccent.Size = New System.Drawing.Size(170, 3)
        Me.pnlCardCreditAccent.TabIndex = 0
        '
        'lblCreditTitle
        '
        Me.lblCreditTitle.AutoSize = True
        Me.lblCreditTitle.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblCreditTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblCreditTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblCreditTitle.Name = "lblCreditTitle"
        Me.lblCreditTitle.Size = New System.Drawing.Size(69, 12)
        Me.lblCreditTitle.TabIndex = 1
        Me.lblCreditTitle.Text = "CREDIT COLL."
        '
        'lblCreditColl
        '
        Me.lblCreditColl.AutoSize = True
        Me.lblCreditColl.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.lblCreditColl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(79, Byte), Integer), CType(CType(11, Byte), Integer))
        Me.lblCreditColl.Location = New System.Drawing.Point(12, 32)
        Me.lblCreditColl.Name = "lblCreditColl"
        Me.lblCreditColl.Size = New System.Drawing.Size(56, 25)
        Me.lblCreditColl.TabIndex = 2
        Me.lblCreditColl.Text = "₹0.00"
        '
        'pnlCardUPI
        '
        Me.pnlCardUPI.BackColor = System.Drawing.Color.White
        Me.pnlCardUPI.Controls.Add(Me.pnlCardUPIAccent)
        Me.pnlCardUPI.Controls.Add(Me.lblUPITitle)
        Me.pnlCardUPI.Controls.Add(Me.lblUPIColl)
        Me.pnlCardUPI.Location = New System.Drawing.Point(193, 6)
        Me.pnlCardUPI.Name = "pnlCardUPI"
        Me.pnlCardUPI.Size = New System.Drawing.Size(170, 90)
        Me.pnlCardUPI.TabIndex = 2
        '
        'pnlCardUPIAccent
        '
        Me.pnlCardUPIAccent.BackColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.pnlCardUPIAccent.Location = New System.Drawing.Point(3, 2)
        Me.pnlCardUPIAccent.Name = "pnlCardUPIAccent"
        Me.pnlCardUPIAccent.Size = New System.Drawing.Size(170, 3)
        Me.pnlCardUPIAccent.TabIndex = 0
        '
        'lblUPITitle
        '
        Me.lblUPITitle.AutoSize = True
        Me.lblUPITitle.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblUPITitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblUPITitle.Location = New System.Drawing.Point(12, 12)
        Me.lblUPITitle.Name = "lblUPITitle"
        Me.lblUPITitle.Size = New System.Drawing.Size(51, 12)
        Me.lblUPITitle.TabIndex = 1
        Me.lblUPITitle.Text = "UPI COLL."
        '
        'lblUPIColl
        '
        Me.lblUPIColl.AutoSize = True
        Me.lblUPIColl.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.lblUPIColl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.lblUPIColl.Location = New System.Drawing.Point(12, 32)
        Me.lblUPIColl.Name = "lblUPIColl"
        Me.lblUPIColl.Size = New System.Drawing.Size(56, 25)
        Me.lblUPIColl.TabIndex = 2
        Me.lblUPIColl.Text = "₹0.00"
        '
        'pnlCardMonth
        '
        Me.pnlCardMonth.BackColor = System.Drawing.Color.White
        Me.pnlCardMonth.Controls.Add(Me.pnlCardMonthAccent)
        Me.pnlCardMonth.Controls.Add(Me.lblMonthTitle)
        Me.pnlCardMonth.Controls.Add(Me.lblMonthTotal)
        Me.pnlCardMonth.Location = New System.Drawing.Point(897, 6)
        Me.pnlCardMonth.Name = "pnlCardMonth"
        Me.pnlCardMonth.Size = New System.Drawing.Size(170, 90)
        Me.pnlCardMonth.TabIndex = 4
        '
        'pnlCardMonthAccent
        '
        Me.pnlCardMonthAccent.BackColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.pnlCardMonthAccent.Location = New System.Drawing.Point(0, 0)
        Me.pnlCardMonthAccent.Name = "pnlCardMonthAccent"
        Me.pnlCardMonthAccent.Size = New System.Drawing.Size(170, 3)
        Me.pnlCardMonthAccent.TabIndex = 0
        '
        'lblMonthTitle
        '
        Me.lblMonthTitle.AutoSize = True
        Me.lblMonthTitle.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblMonthTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblMonthTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblMonthTitle.Name = "lblMonthTitle"
        Me.lblMonthTitle.Size = New System.Drawing.Size(89, 12)
        Me.lblMonthTitle.TabIndex = 1
        Me.lblMonthTitle.Text = "MONTHLY TOTAL"
        '
        'lblMonthTotal
        '
        Me.lblMonthTotal.AutoSize = True
        Me.lblMonthTotal.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.lblMonthTotal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(74, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.lblMonthTotal.Location = New System.Drawing.Point(12, 32)
        Me.lblMonthTotal.Name = "lblMonthTotal"
        Me.lblMonthTotal.Size = New System.Drawing.Size(56, 25)
        Me.lblMonthTotal.TabIndex = 2
        Me.lblMonthTotal.Text = "₹0.00"
        '
        'pnlCardCash
        '
        Me.pnlCardCash.BackColor = System.Drawing.Color.White
        Me.pnlCardCash.Controls.Add(Me.pnlCardCashAccent)
        Me.pnlCardCash.Controls.Add(Me.lblCashTitle)
        Me.pnlCardCash.Controls.Add(Me.lblCashColl)
        Me.pnlCardCash.Location = New System.Drawing.Point(369, 6)
        Me.pnlCardCash.Name = "pnlCardCash"
        Me.pnlCardCash.Size = New System.Drawing.Size(170, 90)
        Me.pnlCardCash.TabIndex = 1
        '
        'pnlCardCashAccent
        '
        Me.pnlCardCashAccent.BackColor = System.Drawing.Color.FromArgb(CType(CType(55, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.pnlCardCashAccent.Location = New System.Drawing.Point(0, 0)
        Me.pnlCardCashAccent.Name = "pnlCardCashAccent"
        Me.pnlCardCashAccent.Size = New System.Drawing.Size(170, 3)
        Me.pnlCardCashAccent.TabIndex = 0
        '
        'lblCashTitle
        '
        Me.lblCashTitle.AutoSize = True
        Me.lblCashTitle.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblCashTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblCashTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblCashTitle.Name = "lblCashTitle"
        Me.lblCashTitle.Size = New System.Drawing.Size(62, 12)
        Me.lblCashTitle.TabIndex = 1
        Me.lblCashTitle.Text = "CASH COLL."
        '
        'lblCashColl
        '
        Me.lblCashColl.AutoSize = True
        Me.lblCashColl.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.lblCashColl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.lblCashColl.Location = New System.Drawing.Point(12, 32)
        Me.lblCashColl.Name = "lblCashColl"
        Me.lblCashColl.Size = New System.Drawing.Size(56, 25)
        Me.lblCashColl.TabIndex = 2
        Me.lblCashColl.Text = "₹0.00"
        '
        'pnlCardTotal
        '
        Me.pnlCardTotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.pnlCardTotal.Controls.Add(Me.pnlCardTotalAccent)
        Me.pnlCardTotal.Controls.Add(Me.lblCollTitle)
        Me.pnlCardTotal.Controls.Add(Me.lblCollVal)
        Me.pnlCardTotal.Controls.Add(Me.lblCollSub)
        Me.pnlCardTotal.Location = New System.Drawing.Point(545, 6)
        Me.pnlCardTotal.Name = "pnlCardTotal"
        Me.pnlCardTotal.Size = New System.Drawing.Size(170, 90)
        Me.pnlCardTotal.TabIndex = 0
        '
        'pnlCardTotalAccent
        '
        Me.pnlCardTotalAccent.BackColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlCardTotalAccent.Location = New System.Drawing.Point(0, 0)
        Me.pnlCardTotalAccent.Name = "pnlCardTotalAccent"
        Me.pnlCardTotalAccent.Size = New System.Drawing.Size(170, 3)
        Me.pnlCardTotalAccent.TabIndex = 0
        '
        'lblCollTitle
        '
        Me.lblCollTitle.AutoSize = True
        Me.lblCollTitle.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblCollTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblCollTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblCollTitle.Name = "lblCollTitle"
        Me.lblCollTitle.Size = New System.Drawing.Size(85, 12)
        Me.lblCollTitle.TabIndex = 1
        Me.lblCollTitle.Text = "TOTAL CHARGES"
        '
        'lblCollVal
        '
        Me.lblCollVal.AutoSize = True
        Me.lblCollVal.Font = New System.Drawing.Font("Segoe UI", 16.0!)
        Me.lblCollVal.ForeColor = System.Drawing.Color.White
        Me.lblCollVal.Location = New System.Drawing.Point(12, 32)
        Me.lblCollVal.Name = "lblCollVal"
        Me.lblCollVal.Size = New System.Drawing.Size(66, 30)
        Me.lblCollVal.TabIndex = 2
        Me.lblCollVal.Text = "₹0.00"
        '
        'lblCollSub
        '
        Me.lblCollSub.AutoSize = True
        Me.lblCollSub.Font = New System.Drawing.Font("Segoe UI", 7.5!)
        Me.lblCollSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.lblCollSub.Location = New System.Drawing.Point(12, 68)
        Me.lblCollSub.Name = "lblCollSub"
        Me.lblCollSub.Size = New System.Drawing.Size(93, 12)
        Me.lblCollSub.TabIndex = 3
        Me.lblCollSub.Text = "Cash + UPI + Credit"
        '
        'pnlCardOpening
        '
        Me.pnlCardOpening.BackColor = System.Drawing.Color.White
        Me.pnlCardOpening.Controls.Add(Me.pnlCardOpeningAccent)
        Me.pnlCardOpening.Controls.Add(Me.lblOpeningTitle)
        Me.pnlCardOpening.Controls.Add(Me.lblOpeningBal)
        Me.pnlCardOpening.Location = New System.Drawing.Point(721, 7)
        Me.pnlCardOpening.Name = "pnlCardOpening"
        Me.pnlCardOpening.Size = New System.Drawing.Size(170, 90)
        Me.pnlCardOpening.TabIndex = 5
        '
        'pnlCardOpeningAccent
        '
        Me.pnlCardOpeningAccent.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.pnlCardOpeningAccent.Location = New System.Drawing.Point(0, 0)
        Me.pnlCardOpeningAccent.Name = "pnlCardOpeningAccent"
        Me.pnlCardOpeningAccent.Size = New System.Drawing.Size(170, 3)
        Me.pnlCardOpeningAccent.TabIndex = 0
        '
        'lblOpeningTitle
        '
        Me.lblOpeningTitle.AutoSize = True
        Me.lblOpeningTitle.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblOpeningTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblOpeningTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblOpeningTitle.Name = "lblOpeningTitle"
        Me.lblOpeningTitle.Size = New System.Drawing.Size(74, 12)
        Me.lblOpeningTitle.TabIndex = 1
        Me.lblOpeningTitle.Text = "OPENING BAL."
        '
        'lblOpeningBal
        '
        Me.lblOpeningBal.AutoSize = True
        Me.lblOpeningBal.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.lblOpeningBal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.lblOpeningBal.Location = New System.Drawing.Point(12, 32)
        Me.lblOpeningBal.Name = "lblOpeningBal"
        Me.lblOpeningBal.Size = New System.Drawing.Size(56, 25)
        Me.lblOpeningBal.TabIndex = 2
        Me.lblOpeningBal.Text = "₹0.00"
        '
        'pnlExpenseInput
        '
        Me.pnlExpenseInput.BackColor = System.Drawing.Color.White
        Me.pnlExpenseInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlExpenseInput.Controls.Add(Me.pnlExpInputHead)
        Me.pnlExpenseInput.Controls.Add(Me.pnlExpInputBody)
        Me.pnlExpenseInput.Location = New System.Drawing.Point(16, 224)
        Me.pnlExpenseInput.Name = "pnlExpenseInput"
        Me.pnlExpenseInput.Size = New System.Drawing.Size(820, 110)
        Me.pnlExpenseInput.TabIndex = 3
        '
        'pnlExpInputHead
        '
        Me.pnlExpInputHead.BackColor = System.Drawing.Color.White
        Me.pnlExpInputHead.Controls.Add(Me.lblExpTitle)
        Me.pnlExpInputHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExpInputHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlExpInputHead.Name = "pnlExpInputHead"
        Me.pnlExpInputHead.Size = New System.Drawing.Size(818, 38)
        Me.pnlExpInputHead.TabIndex = 0
        '
        'lblExpTitle
        '
        Me.lblExpTitle.AutoSize = True
        Me.lblExpTitle.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblExpTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.lblExpTitle.Location = New System.Drawing.Point(14, 10)
        Me.lblExpTitle.Name = "lblExpTitle"
        Me.lblExpTitle.Size = New System.Drawing.Size(127, 19)
        Me.lblExpTitle.TabIndex = 0
        Me.lblExpTitle.Text = "Add Daily Expenses"
        '
        'pnlExpInputBody
        '
        Me.pnlExpInputBody.BackColor = System.Drawing.Color.White
        Me.pnlExpInputBody.Controls.Add(Me.lblExpDesc)
        Me.pnlExpInputBody.Controls.Add(Me.txtExpenseDesc)
        Me.pnlExpInputBody.Controls.Add(Me.lblExpAmt)
        Me.pnlExpInputBody.Controls.Add(Me.txtExpenseAmount)
        Me.pnlExpInputBody.Controls.Add(Me.btnAddExpense)
        Me.pnlExpInputBody.Location = New System.Drawing.Point(0, 38)
        Me.pnlExpInputBody.Name = "pnlExpInputBody"
        Me.pnlExpInputBody.Size = New System.Drawing.Size(820, 70)
        Me.pnlExpInputBody.TabIndex = 1
        '
        'lblExpDesc
        '
        Me.lblExpDesc.AutoSize = True
        Me.lblExpDesc.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblExpDesc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblExpDesc.Location = New System.Drawing.Point(14, 4)
        Me.lblExpDesc.Name = "lblExpDesc"
        Me.lblExpDesc.Size = New System.Drawing.Size(93, 13)
        Me.lblExpDesc.TabIndex = 0
        Me.lblExpDesc.Text = "EXPENSE DETAIL"
        '
        'txtExpenseDesc
        '
        Me.txtExpenseDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExpenseDesc.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtExpenseDesc.Location = New System.Drawing.Point(14, 20)
        Me.txtExpenseDesc.Name = "txtExpenseDesc"
        Me.txtExpenseDesc.Size = New System.Drawing.Size(310, 25)
        Me.txtExpenseDesc.TabIndex = 1
        '
        'lblExpAmt
        '
        Me.lblExpAmt.AutoSize = True
        Me.lblExpAmt.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblExpAmt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblExpAmt.Location = New System.Drawing.Point(340, 4)
        Me.lblExpAmt.Name = "lblExpAmt"
        Me.lblExpAmt.Size = New System.Drawing.Size(74, 13)
        Me.lblExpAmt.TabIndex = 2
        Me.lblExpAmt.Text = "AMOUNT (₹)"
        '
        'txtExpenseAmount
        '
        Me.txtExpenseAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExpenseAmount.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtExpenseAmount.Location = New System.Drawing.Point(340, 20)
        Me.txtExpenseAmount.Name = "txtExpenseAmount"
        Me.txtExpenseAmount.Size = New System.Drawing.Size(120, 25)
        Me.txtExpenseAmount.TabIndex = 3
        Me.txtExpenseAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnAddExpense
        '
        Me.btnAddExpense.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.btnAddExpense.FlatAppearance.BorderSize = 0
        Me.btnAddExpense.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddExpense.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.btnAddExpense.ForeColor = System.Drawing.Color.White
        Me.btnAddExpense.Location = New System.Drawing.Point(478, 18)
        Me.btnAddExpense.Name = "btnAddExpense"
        Me.btnAddExpense.Size = New System.Drawing.Size(90, 32)
        Me.btnAddExpense.TabIndex = 4
        Me.btnAddExpense.Text = "Add +"
        Me.btnAddExpense.UseVisualStyleBackColor = False
        '
        'pnlGridOuter
        '
        Me.pnlGridOuter.BackColor = System.Drawing.Color.White
        Me.pnlGridOuter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlGridOuter.Controls.Add(Me.pnlGridHead)
        Me.pnlGridOuter.Controls.Add(Me.dgvExpenses)
        Me.pnlGridOuter.Location = New System.Drawing.Point(16, 342)
        Me.pnlGridOuter.Name = "pnlGridOuter"
        Me.pnlGridOuter.Size = New System.Drawing.Size(820, 260)
        Me.pnlGridOuter.TabIndex = 4
        '
        'pnlGridHead
        '
        Me.pnlGridHead.BackColor = System.Drawing.Color.White
        Me.pnlGridHead.Controls.Add(Me.lblGridTitle)
        Me.pnlGridHead.Controls.Add(Me.lblGridCount)
        Me.pnlGridHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGridHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlGridHead.Name = "pnlGridHead"
        Me.pnlGridHead.Size = New System.Drawing.Size(818, 36)
        Me.pnlGridHead.TabIndex = 0
        '
        'lblGridTitle
        '
        Me.lblGridTitle.AutoSize = True
        Me.lblGridTitle.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblGridTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.lblGridTitle.Location = New System.Drawing.Point(14, 10)
        Me.lblGridTitle.Name = "lblGridTitle"
        Me.lblGridTitle.Size = New System.Drawing.Size(103, 19)
        Me.lblGridTitle.TabIndex = 0
        Me.lblGridTitle.Text = "Expense Entries"
        '
        'lblGridCount
        '
        Me.lblGridCount.AutoSize = True
        Me.lblGridCount.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.lblGridCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblGridCount.Location = New System.Drawing.Point(740, 12)
        Me.lblGridCount.Name = "lblGridCount"
        Me.lblGridCount.Size = New System.Drawing.Size(51, 15)
        Me.lblGridCount.TabIndex = 1
        Me.lblGridCount.Text = "0 entries"
        '
        'dgvExpenses
        '
        Me.dgvExpenses.AllowUserToAddRows = False
        Me.dgvExpenses.AllowUserToDeleteRows = False
        Me.dgvExpenses.BackgroundColor = System.Drawing.Color.White
        Me.dgvExpenses.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(252, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvExpenses.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvExpenses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvExpenses.EnableHeadersVisualStyles = False
        Me.dgvExpenses.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.dgvExpenses.GridColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.dgvExpenses.Location = New System.Drawing.Point(0, 36)
        Me.dgvExpenses.Name = "dgvExpenses"
        Me.dgvExpenses.RowHeadersVisible = False
        Me.dgvExpenses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvExpenses.Size = New System.Drawing.Size(818, 222)
        Me.dgvExpenses.TabIndex = 1
        '
        'pnlSummary
        '
        Me.pnlSummary.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSummary.Controls.Add(Me.lblTotalExpenses)
        Me.pnlSummary.Controls.Add(Me.pnlSumDiv1)
        Me.pnlSummary.Controls.Add(Me.lblSumOpenLabel)
        Me.pnlSummary.Controls.Add(Me.lblSumOpenVal)
        Me.pnlSummary.Controls.Add(Me.pnlSumDiv2)
        Me.pnlSummary.Controls.Add(Me.lblSumCashLabel)
        Me.pnlSummary.Controls.Add(Me.lblSumCashVal)
        Me.pnlSummary.Controls.Add(Me.pnlSumDiv3)
        Me.pnlSummary.Controls.Add(Me.lblBalanceAmount)
        Me.pnlSummary.Location = New System.Drawing.Point(16, 612)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(820, 58)
        Me.pnlSummary.TabIndex = 5
        '
        'lblTotalExpenses
        '
        Me.lblTotalExpenses.AutoSize = True
        Me.lblTotalExpenses.Font = New System.Drawing.Font("Segoe UI", 13.0!)
        Me.lblTotalExpenses.ForeColor = System.Drawing.Color.FromArgb(CType(CType(163, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblTotalExpenses.Location = New System.Drawing.Point(14, 24)
        Me.lblTotalExpenses.Name = "lblTotalExpenses"
        Me.lblTotalExpenses.Size = New System.Drawing.Size(56, 25)
        Me.lblTotalExpenses.TabIndex = 0
        Me.lblTotalExpenses.Text = "₹0.00"
        '
        'pnlSumDiv1
        '
        Me.pnlSumDiv1.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.pnlSumDiv1.Location = New System.Drawing.Point(200, 15)
        Me.pnlSumDiv1.Name = "pnlSumDiv1"
        Me.pnlSumDiv1.Size = New System.Drawing.Size(1, 28)
        Me.pnlSumDiv1.TabIndex = 1
        '
        'lblSumOpenLabel
        '
        Me.lblSumOpenLabel.AutoSize = True
        Me.lblSumOpenLabel.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblSumOpenLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblSumOpenLabel.Location = New System.Drawing.Point(215, 8)
        Me.lblSumOpenLabel.Name = "lblSumOpenLabel"
        Me.lblSumOpenLabel.Size = New System.Drawing.Size(74, 12)
        Me.lblSumOpenLabel.TabIndex = 2
        Me.lblSumOpenLabel.Text = "OPENING BAL."
        '
        'lblSumOpenVal
        '
        Me.lblSumOpenVal.AutoSize = True
        Me.lblSumOpenVal.Font = New System.Drawing.Font("Segoe UI", 13.0!)
        Me.lblSumOpenVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblSumOpenVal.Location = New System.Drawing.Point(215, 24)
        Me.lblSumOpenVal.Name = "lblSumOpenVal"
        Me.lblSumOpenVal.Size = New System.Drawing.Size(56, 25)
        Me.lblSumOpenVal.TabIndex = 3
        Me.lblSumOpenVal.Text = "₹0.00"
        '
        'pnlSumDiv2
        '
        Me.pnlSumDiv2.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.pnlSumDiv2.Location = New System.Drawing.Point(390, 15)
        Me.pnlSumDiv2.Name = "pnlSumDiv2"
        Me.pnlSumDiv2.Size = New System.Drawing.Size(1, 28)
        Me.pnlSumDiv2.TabIndex = 4
        '
        'lblSumCashLabel
        '
        Me.lblSumCashLabel.AutoSize = True
        Me.lblSumCashLabel.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblSumCashLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblSumCashLabel.Location = New System.Drawing.Point(405, 8)
        Me.lblSumCashLabel.Name = "lblSumCashLabel"
        Me.lblSumCashLabel.Size = New System.Drawing.Size(88, 12)
        Me.lblSumCashLabel.TabIndex = 5
        Me.lblSumCashLabel.Text = "CASH COLLECTED"
        '
        'lblSumCashVal
        '
        Me.lblSumCashVal.AutoSize = True
        Me.lblSumCashVal.Font = New System.Drawing.Font("Segoe UI", 13.0!)
        Me.lblSumCashVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblSumCashVal.Location = New System.Drawing.Point(405, 24)
        Me.lblSumCashVal.Name = "lblSumCashVal"
        Me.lblSumCashVal.Size = New System.Drawing.Size(56, 25)
        Me.lblSumCashVal.TabIndex = 6
        Me.lblSumCashVal.Text = "₹0.00"
        '
        'pnlSumDiv3
        '
        Me.pnlSumDiv3.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.pnlSumDiv3.Location = New System.Drawing.Point(580, 15)
        Me.pnlSumDiv3.Name = "pnlSumDiv3"
        Me.pnlSumDiv3.Size = New System.Drawing.Size(1, 28)
        Me.pnlSumDiv3.TabIndex = 7
        '
        'lblBalanceAmount
        '
        Me.lblBalanceAmount.AutoSize = True
        Me.lblBalanceAmount.Font = New System.Drawing.Font("Segoe UI", 15.0!)
        Me.lblBalanceAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.lblBalanceAmount.Location = New System.Drawing.Point(595, 20)
        Me.lblBalanceAmount.Name = "lblBalanceAmount"
        Me.lblBalanceAmount.Size = New System.Drawing.Size(60, 28)
        Me.lblBalanceAmount.TabIndex = 8
        Me.lblBalanceAmount.Text = "₹0.00"
        '
        'pnlHandover
        '
        Me.pnlHandover.BackColor = System.Drawing.Color.White
        Me.pnlHandover.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHandover.Controls.Add(Me.pnlHandoverHead)
        Me.pnlHandover.Controls.Add(Me.pnlHandoverBody)
        Me.pnlHandover.Location = New System.Drawing.Point(848, 220)
        Me.pnlHandover.Name = "pnlHandover"
        Me.pnlHandover.Size = New System.Drawing.Size(249, 450)
        Me.pnlHandover.TabIndex = 6
        '
        'pnlHandoverHead
        '
        Me.pnlHandoverHead.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.pnlHandoverHead.Controls.Add(Me.lblHandoverHeadTitle)
        Me.pnlHandoverHead.Controls.Add(Me.lblHandoverHeadSub)
        Me.pnlHandoverHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHandoverHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHandoverHead.Name = "pnlHandoverHead"
        Me.pnlHandoverHead.Size = New System.Drawing.Size(247, 56)
        Me.pnlHandoverHead.TabIndex = 0
        '
        'lblHandoverHeadTitle
        '
        Me.lblHandoverHeadTitle.AutoSize = True
        Me.lblHandoverHeadTitle.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblHandoverHeadTitle.ForeColor = System.Drawing.Color.White
        Me.lblHandoverHeadTitle.Location = New System.Drawing.Point(14, 10)
        Me.lblHandoverHeadTitle.Name = "lblHandoverHeadTitle"
        Me.lblHandoverHeadTitle.Size = New System.Drawing.Size(110, 19)
        Me.lblHandoverHeadTitle.TabIndex = 0
        Me.lblHandoverHeadTitle.Text = "Close & Handover"
        '
        'lblHandoverHeadSub
        '
        Me.lblHandoverHeadSub.AutoSize = True
        Me.lblHandoverHeadSub.Font = New System.Drawing.Font("Segoe UI", 7.5!)
        Me.lblHandoverHeadSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblHandoverHeadSub.Location = New System.Drawing.Point(14, 32)
        Me.lblHandoverHeadSub.Name = "lblHandoverHeadSub"
        Me.lblHandoverHeadSub.Size = New System.Drawing.Size(128, 12)
        Me.lblHandoverHeadSub.TabIndex = 1
        Me.lblHandoverHeadSub.Text = "End-of-day account closure"
        '
        'pnlHandoverBody
        '
        Me.pnlHandoverBody.BackColor = System.Drawing.Color.White
        Me.pnlHandoverBody.Controls.Add(Me.lblHandoverTitle)
        Me.pnlHandoverBody.Controls.Add(Me.txtHandoverTo)
        Me.pnlHandoverBody.Controls.Add(Me.pnlBalBox)
        Me.pnlHandoverBody.Controls.Add(Me.btnCloseAccount)
        Me.pnlHandoverBody.Location = New System.Drawing.Point(0, 62)
        Me.pnlHandoverBody.Name = "pnlHandoverBody"
        Me.pnlHandoverBody.Size = New System.Drawing.Size(249, 250)
        Me.pnlHandoverBody.TabIndex = 1
        '
        'lblHandoverTitle
        '
        Me.lblHandoverTitle.AutoSize = True
        Me.lblHandoverTitle.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblHandoverTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblHandoverTitle.Location = New System.Drawing.Point(16, 16)
        Me.lblHandoverTitle.Name = "lblHandoverTitle"
        Me.lblHandoverTitle.Size = New System.Drawing.Size(85, 13)
        Me.lblHandoverTitle.TabIndex = 0
        Me.lblHandoverTitle.Text = "HANDOVER TO"
        '
        'txtHandoverTo
        '
        Me.txtHandoverTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHandoverTo.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtHandoverTo.Location = New System.Drawing.Point(16, 32)
        Me.txtHandoverTo.Name = "txtHandoverTo"
        Me.txtHandoverTo.Size = New System.Drawing.Size(218, 25)
        Me.txtHandoverTo.TabIndex = 1
        Me.txtHandoverTo.Text = "Staff name…"
        '
        'pnlBalBox
        '
        Me.pnlBalBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlBalBox.Controls.Add(Me.lblHBOpenLabel)
        Me.pnlBalBox.Controls.Add(Me.lblHBOpenVal)
        Me.pnlBalBox.Controls.Add(Me.lblHBCashLabel)
        Me.pnlBalBox.Controls.Add(Me.lblHBCashVal)
        Me.pnlBalBox.Controls.Add(Me.lblHBExpLabel)
        Me.pnlBalBox.Controls.Add(Me.lblHBExpVal)
        Me.pnlBalBox.Controls.Add(Me.pnlBalBoxDiv)
        Me.pnlBalBox.Controls.Add(Me.lblHBTotalLabel)
        Me.pnlBalBox.Controls.Add(Me.lblHBTotalVal)
        Me.pnlBalBox.Location = New System.Drawing.Point(16, 76)
        Me.pnlBalBox.Name = "pnlBalBox"
        Me.pnlBalBox.Size = New System.Drawing.Size(218, 120)
        Me.pnlBalBox.TabIndex = 2
        '
        'lblHBOpenLabel
        '
        Me.lblHBOpenLabel.AutoSize = True
        Me.lblHBOpenLabel.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.lblHBOpenLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblHBOpenLabel.Location = New System.Drawing.Point(10, 8)
        Me.lblHBOpenLabel.Name = "lblHBOpenLabel"
        Me.lblHBOpenLabel.Size = New System.Drawing.Size(75, 15)
        Me.lblHBOpenLabel.TabIndex = 0
        Me.lblHBOpenLabel.Text = "Opening Bal."
        '
        'lblHBOpenVal
        '
        Me.lblHBOpenVal.AutoSize = True
        Me.lblHBOpenVal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblHBOpenVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblHBOpenVal.Location = New System.Drawing.Point(140, 8)
        Me.lblHBOpenVal.Name = "lblHBOpenVal"
        Me.lblHBOpenVal.Size = New System.Drawing.Size(34, 15)
        Me.lblHBOpenVal.TabIndex = 1
        Me.lblHBOpenVal.Text = "₹0.00"
        '
        'lblHBCashLabel
        '
        Me.lblHBCashLabel.AutoSize = True
        Me.lblHBCashLabel.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.lblHBCashLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblHBCashLabel.Location = New System.Drawing.Point(10, 30)
        Me.lblHBCashLabel.Name = "lblHBCashLabel"
        Me.lblHBCashLabel.Size = New System.Drawing.Size(86, 15)
        Me.lblHBCashLabel.TabIndex = 2
        Me.lblHBCashLabel.Text = "Cash Collected"
        '
        'lblHBCashVal
        '
        Me.lblHBCashVal.AutoSize = True
        Me.lblHBCashVal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblHBCashVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblHBCashVal.Location = New System.Drawing.Point(140, 30)
        Me.lblHBCashVal.Name = "lblHBCashVal"
        Me.lblHBCashVal.Size = New System.Drawing.Size(34, 15)
        Me.lblHBCashVal.TabIndex = 3
        Me.lblHBCashVal.Text = "₹0.00"
        '
        'lblHBExpLabel
        '
        Me.lblHBExpLabel.AutoSize = True
        Me.lblHBExpLabel.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.lblHBExpLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblHBExpLabel.Location = New System.Drawing.Point(10, 52)
        Me.lblHBExpLabel.Name = "lblHBExpLabel"
        Me.lblHBExpLabel.Size = New System.Drawing.Size(55, 15)
        Me.lblHBExpLabel.TabIndex = 4
        Me.lblHBExpLabel.Text = "Expenses"
        '
        'lblHBExpVal
        '
        Me.lblHBExpVal.AutoSize = True
        Me.lblHBExpVal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblHBExpVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(163, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblHBExpVal.Location = New System.Drawing.Point(140, 52)
        Me.lblHBExpVal.Name = "lblHBExpVal"
        Me.lblHBExpVal.Size = New System.Drawing.Size(43, 15)
        Me.lblHBExpVal.TabIndex = 5
        Me.lblHBExpVal.Text = "– ₹0.00"
        '
        'pnlBalBoxDiv
        '
        Me.pnlBalBoxDiv.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.pnlBalBoxDiv.Location = New System.Drawing.Point(10, 74)
        Me.pnlBalBoxDiv.Name = "pnlBalBoxDiv"
        Me.pnlBalBoxDiv.Size = New System.Drawing.Size(198, 1)
        Me.pnlBalBoxDiv.TabIndex = 6
        '
        'lblHBTotalLabel
        '
        Me.lblHBTotalLabel.AutoSize = True
        Me.lblHBTotalLabel.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.lblHBTotalLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblHBTotalLabel.Location = New System.Drawing.Point(10, 84)
        Me.lblHBTotalLabel.Name = "lblHBTotalLabel"
        Me.lblHBTotalLabel.Size = New System.Drawing.Size(106, 15)
        Me.lblHBTotalLabel.TabIndex = 7
        Me.lblHBTotalLabel.Text = "Handover Amount"
        '
        'lblHBTotalVal
        '
        Me.lblHBTotalVal.AutoSize = True
        Me.lblHBTotalVal.Font = New System.Drawing.Font("Segoe UI", 11.0!)
        Me.lblHBTotalVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.lblHBTotalVal.Location = New System.Drawing.Point(115, 82)
        Me.lblHBTotalVal.Name = "lblHBTotalVal"
        Me.lblHBTotalVal.Size = New System.Drawing.Size(44, 20)
        Me.lblHBTotalVal.TabIndex = 8
        Me.lblHBTotalVal.Text = "₹0.00"
        '
        'btnCloseAccount
        '
        Me.btnCloseAccount.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.btnCloseAccount.FlatAppearance.BorderSize = 0
        Me.btnCloseAccount.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCloseAccount.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.btnCloseAccount.ForeColor = System.Drawing.Color.White
        Me.btnCloseAccount.Location = New System.Drawing.Point(15, 201)
        Me.btnCloseAccount.Name = "btnCloseAccount"
        Me.btnCloseAccount.Size = New System.Drawing.Size(219, 42)
        Me.btnCloseAccount.TabIndex = 3
        Me.btnCloseAccount.Text = "🔒  Close & Save Account"
        Me.btnCloseAccount.UseVisualStyleBackColor = False
        '
        'UC_DailyAccounts
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.pnlHandover)
        Me.Controls.Add(Me.pnlTopBar)
        Me.Controls.Add(Me.pnlFilter)
        Me.Controls.Add(Me.pnlStats)
        Me.Controls.Add(Me.pnlExpenseInput)
        Me.Controls.Add(Me.pnlGridOuter)
        Me.Controls.Add(Me.pnlSummary)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.Name = "UC_DailyAccounts"
        Me.Size = New System.Drawing.Size(1113, 692)
        Me.pnlTopBar.ResumeLayout(False)
        Me.pnlTopBar.PerformLayout()
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.pnlStats.ResumeLayout(False)
        Me.pnlCardCredit.ResumeLayout(False)
        Me.pnlCardCredit.PerformLayout()
        Me.pnlCardUPI.ResumeLayout(False)
        Me.pnlCardUPI.PerformLayout()
        Me.pnlCardMonth.ResumeLayout(False)
        Me.pnlCardMonth.PerformLayout()
        Me.pnlCardCash.ResumeLayout(False)
        Me.pnlCardCash.PerformLayout()
        Me.pnlCardTotal.ResumeLayout(False)
        Me.pnlCardTotal.PerformLayout()
        Me.pnlCardOpening.ResumeLayout(False)
        Me.pnlCardOpening.PerformLayout()
        Me.pnlExpenseInput.ResumeLayout(False)
        Me.pnlExpInputHead.ResumeLayout(False)
        Me.pnlExpInputHead.PerformLayout()
        Me.pnlExpInputBody.ResumeLayout(False)
        Me.pnlExpInputBody.PerformLayout()
        Me.pnlGridOuter.ResumeLayout(False)
        Me.pnlGridHead.ResumeLayout(False)
        Me.pnlGridHead.PerformLayout()
        CType(Me.dgvExpenses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSummary.ResumeLayout(False)
        Me.pnlSummary.PerformLayout()
        Me.pnlHandover.ResumeLayout(False)
        Me.pnlHandoverHead.ResumeLayout(False)
        Me.pnlHandoverHead.PerformLayout()
        Me.pnlHandoverBody.ResumeLayout(False)
        Me.pnlHandoverBody.PerformLayout()
        Me.pnlBalBox.ResumeLayout(False)
        Me.pnlBalBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tmrClock As Timer
    Friend WithEvents pnlTopBar As Panel
    Friend WithEvents pnlTopBarIcon As Panel
    Friend WithEvents lblTopBarTitle As Label
    Friend WithEvents lblClock As Label
    Friend WithEvents pnlFilter As Panel
    Friend WithEvents lblFromTitle As Label
    Friend WithEvents dtpFrom As DateTimePicker
    Friend WithEvents pnlFilterDiv1 As Panel
    Friend WithEvents lblToTitle As Label
    Friend WithEvents dtpTo As DateTimePicker
    Friend WithEvents pnlStats As Panel
    Friend WithEvents pnlCardTotal As Panel
    Friend WithEvents pnlCardTotalAccent As Panel
    Friend WithEvents lblCollTitle As Label
    Friend WithEvents lblCollVal As Label
    Friend WithEvents lblCollSub As Label
    Friend WithEvents pnlCardCash As Panel
    Friend WithEvents pnlCardCashAccent As Panel
    Friend WithEvents lblCashTitle As Label
    Friend WithEvents lblCashColl As Label
    Friend WithEvents pnlCardUPI As Panel
    Friend WithEvents pnlCardUPIAccent As Panel
    Friend WithEvents lblUPITitle As Label
    Friend WithEvents lblUPIColl As Label
    Friend WithEvents pnlCardCredit As Panel
    Friend WithEvents pnlCardCreditAccent As Panel
    Friend WithEvents lblCreditTitle As Label
    Friend WithEvents lblCreditColl As Label
    Friend WithEvents pnlCardMonth As Panel
    Friend WithEvents pnlCardMonthAccent As Panel
    Friend WithEvents lblMonthTitle As Label
    Friend WithEvents lblMonthTotal As Label
    Friend WithEvents pnlCardOpening As Panel
    Friend WithEvents pnlCardOpeningAccent As Panel
    Friend WithEvents lblOpeningTitle As Label
    Friend WithEvents lblOpeningBal As Label
    Friend WithEvents pnlExpenseInput As Panel
    Friend WithEvents pnlExpInputHead As Panel
    Friend WithEvents lblExpTitle As Label
    Friend WithEvents pnlExpInputBody As Panel
    Friend WithEvents lblExpDesc As Label
    Friend WithEvents txtExpenseDesc As TextBox
    Friend WithEvents lblExpAmt As Label
    Friend WithEvents txtExpenseAmount As TextBox
    Friend WithEvents btnAddExpense As Button
    Friend WithEvents pnlGridOuter As Panel
    Friend WithEvents pnlGridHead As Panel
    Friend WithEvents lblGridTitle As Label
    Friend WithEvents lblGridCount As Label
    Friend WithEvents dgvExpenses As DataGridView
    Friend WithEvents pnlSummary As Panel
    Friend WithEvents lblTotalExpenses As Label
    Friend WithEvents pnlSumDiv1 As Panel
    Friend WithEvents lblSumOpenLabel As Label
    Friend WithEvents lblSumOpenVal As Label
    Friend WithEvents pnlSumDiv2 As Panel
    Friend WithEvents lblSumCashLabel As Label
    Friend WithEvents lblSumCashVal As Label
    Friend WithEvents pnlSumDiv3 As Panel
    Friend WithEvents lblBalanceAmount As Label
    Friend WithEvents pnlHandover As Panel
    Friend WithEvents pnlHandoverHead As Panel
    Friend WithEvents lblHandoverHeadTitle As Label
    Friend WithEvents lblHandoverHeadSub As Label
    Friend WithEvents pnlHandoverBody As Panel
    Friend WithEvents lblHandoverTitle As Label
    Friend WithEvents txtHandoverTo As TextBox
    Friend WithEvents pnlBalBox As Panel
    Friend WithEvents lblHBOpenLabel As Label
    Friend WithEvents lblHBOpenVal As Label
    Friend WithEvents lblHBCashLabel As Label
    Friend WithEvents lblHBCashVal As Label
    Friend WithEvents lblHBExpLabel As Label
    Friend WithEvents lblHBExpVal As Label
    Friend WithEvents pnlBalBoxDiv As Panel
    Friend WithEvents lblHBTotalLabel As Label
    Friend WithEvents lblHBTotalVal As Label
    Friend WithEvents btnCloseAccount As Button
End Class
