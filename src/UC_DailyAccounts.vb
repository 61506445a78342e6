''' <summary>
''' Shows a branch's weighment collections for the chosen date range, lets the operator list the
''' day's expenses, and closes the day by saving an account row plus one row per expense.
''' LoadFinancialData runs on load and on every date change. It queries the weighments table, fills
''' the collection labels, reads the opening balance from the latest closed account before the From
''' date, and keeps cash and opening balance in fields. UpdateSummaryAndHandover recomputes every
''' total from those fields plus the in-memory expense table, and each add, delete or close calls it
''' again. Closing reads UPI and credit back from their label text, so a load must have filled those
''' labels first.
''' </summary>
Public Class UC_DailyAccounts

    ' ════════════════════════════════════════
    '  State
    ' ════════════════════════════════════════
    Dim dtExpenses As New DataTable()
    ''' <summary>
    ''' Cash collections for the current range, set only by LoadFinancialData. The balance and the
    ''' saved handover use cash alone, never UPI or credit.
    ''' </summary>
    Dim _cashSum As Double = 0
    ''' <summary>
    ''' Handover amount of the last closed account before the From date, or 0 when there is none or
    ''' the lookup fails.
    ''' </summary>
    Dim _openingBal As Double = 0

    ' ════════════════════════════════════════
    '  Load
    ' ════════════════════════════════════════
    Private Sub UC_DailyAccounts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The table columns must exist before LoadFinancialData runs, because
        ' UpdateSummaryAndHandover sums the Amount column of dtExpenses.
        SetupExpenseGrid()

        ' Both pickers start at today, so the first load covers a single day.
        dtpFrom.Value = DateTime.Now
        dtpTo.Value = DateTime.Now

        ' Start clock
        tmrClock.Start()
        ' Called once directly so the label shows the time at once instead of after the first
        ' timer tick.
        TickClock()

        LoadFinancialData()
    End Sub

    ' ════════════════════════════════════════
    '  Clock
    ' ════════════════════════════════════════
    Private Sub tmrClock_Tick(sender As Object, e As EventArgs) Handles tmrClock.Tick
        TickClock()
    End Sub

    Private Sub TickClock()
        ' Uses a 12-hour clock with an AM/PM marker, and two spaces separate date and time.
        lblClock.Text = DateTime.Now.ToString("dd-MM-yyyy  hh:mm:ss tt")
    End Sub

    ' ════════════════════════════════════════
    '  Expense Grid Setup
    ' ════════════════════════════════════════
    Private Sub SetupExpenseGrid()
        ' Amount is typed Double so the grid can apply N2 formatting and the expense sums can
        ' convert each cell directly.
        dtExpenses.Columns.Add("Description", GetType(String))
        dtExpenses.Columns.Add("Amount", GetType(Double))
        ' Binding gives the grid columns the table's column names, which is why they can be looked
        ' up by name right after.
        dgvExpenses.DataSource = dtExpenses

        dgvExpenses.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvExpenses.Columns("Description").HeaderText = "Description"
        dgvExpenses.Columns("Amount").HeaderText = "Amount (₹)"
        dgvExpenses.Columns("Amount").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvExpenses.Columns("Amount").DefaultCellStyle.Format = "N2"
        dgvExpenses.Columns("Amount").Width = 160
        dgvExpenses.Columns("Description").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' Alternating row color
        dgvExpenses.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(248, 250, 252)
        dgvExpenses.DefaultCellStyle.SelectionBackColor = Color.FromArgb(210, 225, 245)
        dgvExpenses.DefaultCellStyle.SelectionForeColor = Color.FromArgb(26, 51, 83)

        dgvExpenses.RowTemplate.Height = 32
    End Sub

    ' ════════════════════════════════════════
    '  Load Financial Data
    ' ════════════════════════════════════════
    Private Sub LoadFinancialData()
        Try
            ' Dates go to the query as yyyy-MM-dd strings, and BETWEEN includes both ends, so From
            ' equal to To selects one day.
            Dim fromDate As String = dtpFrom.Value.ToString("yyyy-MM-dd")
            Dim toDate As String = dtpTo.Value.ToString("yyyy-MM-dd")
            Dim brId As Integer = SessionManager.BranchId

            ' Returns one row per payment mode found in the range, each with its summed charges.
            Dim dt As DataTable = DatabaseHelper.ExecuteQuery(
                "SELECT payment_mode, SUM(charges) as total " &
                "FROM weighments " &
                "WHERE branch_id=@bid AND weigh_date BETWEEN @df AND @dt " &
                "GROUP BY payment_mode",
                New Dictionary(Of String, Object) From {
                    {"@bid", brId}, {"@df", fromDate}, {"@dt", toDate}
                })

            Dim cashSum As Double = 0
            Dim upiSum As Double = 0
            Dim creditSum As Double = 0

            For Each r As DataRow In dt.Rows
                Dim mode As String = r("payment_mode").ToString().ToUpper()
                Dim total As Double = Convert.ToDouble(r("total"))
                ' Modes are upper-cased first, so stored casing does not matter. Modes other than
                ' CASH, UPI and CREDIT are ignored, and a mode with no rows stays 0. Example: cash
                ' 1200 and upi 300 give a collection total of ₹1,500.00.
                Select Case mode
                    Case "CASH" : cashSum = total
                    Case "UPI" : upiSum = total
                    Case "CREDIT" : creditSum = total
                End Select
            Next

            lblCashColl.Text = FormatRupee(cashSum)
            lblUPIColl.Text = FormatRupee(upiSum)
            lblCreditColl.Text = FormatRupee(creditSum)
            lblCollVal.Text = FormatRupee(cashSum + upiSum + creditSum)

            ' Monthly total
            Dim monthStr As String = DateTime.Now.ToString("yyyy-MM")
            ' The month comes from today's clock, not from the pickers, so this figure stays on
            ' the current month whatever range is shown. COALESCE turns a month with no rows into
            ' 0 instead of null.
            Dim monthTotal As Double = Convert.ToDouble(
                DatabaseHelper.ExecuteScalar(
                    "SELECT COALESCE(SUM(charges),0) FROM weighments " &
                    "WHERE branch_id=@bid AND strftime('%Y-%m', weigh_date)=@m",
                    New Dictionary(Of String, Object) From {
                        {"@bid", brId}, {"@m", monthStr}
                    }))
            lblMonthTotal.Text = FormatRupee(monthTotal)

            ' Opening balance (last closed account's handover)
            _openingBal = GetPreviousDayBalance(fromDate)
            lblOpeningBal.Text = FormatRupee(_openingBal)

            ' UpdateSummaryAndHandover reads the field, not this local, so the field must be set
            ' before that call.
            _cashSum = cashSum
            UpdateSummaryAndHandover()

        Catch ex As Exception
            ' Errors are only logged, with no toast. Labels already set before the failure keep
            ' their new values, and the rest keep their old ones.
            Logger.LogError(ex, "UC_DailyAccounts.LoadFinancialData")
        End Try
    End Sub

    ''' <summary>
    ''' Takes the handover amount of the most recent closed account dated strictly before
    ''' currentDate for the session branch. Because the comparison is strictly less-than, the day
    ''' being closed never counts as its own opening. No row, a null amount or any query error all
    ''' yield 0.
    ''' </summary>
    Private Function GetPreviousDayBalance(currentDate As String) As Double
        Try
            Dim res As Object = DatabaseHelper.ExecuteScalar(
                "SELECT handover_amount FROM daily_accounts " &
                "WHERE branch_id=@bid AND account_date < @date AND status='closed' " &
                "ORDER BY account_date DESC LIMIT 1",
                New Dictionary(Of String, Object) From {
                    {"@bid", SessionManager.BranchId},
                    {"@date", currentDate}
                })
            Return If(res IsNot Nothing AndAlso res IsNot DBNull.Value,
                       Convert.ToDouble(res), 0.0)
        Catch
            Return 0
        End Try
    End Function

    ' ════════════════════════════════════════
    '  Update Summary & Handover Boxes
    ' ════════════════════════════════════════
    Private Sub UpdateSummaryAndHandover()
        ' Sum expenses from grid
        Dim totalExp As Double = dtExpenses.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDouble(r("Amount")))

        ' Cash collected today
        Dim cash As Double = _cashSum

        ' Bottom Summary
        Dim balance As Double = _openingBal + cash - totalExp

        ' Example: opening 500, cash 1,200 and expenses 300 give a balance of 1,400. UPI and
        ' credit never enter this figure.
        lblTotalExpenses.Text = FormatRupee(totalExp)
        lblSumOpenVal.Text = FormatRupee(_openingBal)
        lblSumCashVal.Text = FormatRupee(cash)
        lblBalanceAmount.Text = FormatRupee(balance)

        ' Handover Box
        lblHBOpenVal.Text = FormatRupee(_openingBal)
        lblHBCashVal.Text = FormatRupee(cash)
        ' The dash is only text; totalExp itself stays positive.
        lblHBExpVal.Text = "– " & FormatRupee(totalExp)
        lblHBTotalVal.Text = FormatRupee(balance)

        ' An empty table shows "0 entries".
        lblGridCount.Text = dtExpenses.Rows.Count & If(dtExpenses.Rows.Count = 1, " entry", " entries")

        ' Colour balance if negative
        Dim balColor As Color = If(balance < 0, Color.FromArgb(163, 45, 45), Color.FromArgb(24, 95, 165))
        ' Both balance labels share one colour for a negative balance and another for zero or
        ' above.
        lblBalanceAmount.ForeColor = balColor
        lblHBTotalVal.ForeColor = balColor
    End Sub

    ' ════════════════════════════════════════
    '  Add Expense
    ' ════════════════════════════════════════
    Private Sub btnAddExpense_Click(sender As Object, e As EventArgs) Handles btnAddExpense.Click
        Dim desc As String = txtExpenseDesc.Text.Trim()
        Dim amtText As String = txtExpenseAmount.Text.Trim()

        ' The checks run in order, so a click flags only the first failing field.
        If desc = "" Then
            HighlightError(txtExpenseDesc)
            ToastService.Instance.ShowToast("Please enter expense description", ToastType.T_Warning)
            Return
        End If
        Dim amt As Double
        ' Parsing uses the current culture. Text that does not parse, zero and negative amounts
        ' are all rejected: "0" or "abc" fail, while "250.5" adds 250.5.
        If Not Double.TryParse(amtText, amt) OrElse amt <= 0 Then
            HighlightError(txtExpenseAmount)
            ToastService.Instance.ShowToast("Please enter a valid amount", ToastType.T_Warning)
            Return
        End If

        dtExpenses.Rows.Add(desc, amt)
        txtExpenseDesc.Clear()
        txtExpenseAmount.Clear()
        ' Focus returns to the description box, ready for the next entry.
        txtExpenseDesc.Focus()

        UpdateSummaryAndHandover()
    End Sub

    Private Sub dgvExpenses_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvExpenses.KeyDown
        If e.KeyCode = Keys.Delete AndAlso dgvExpenses.CurrentRow IsNot Nothing Then
            ' Deletes the table row bound to the current grid row, which differs from the grid
            ' index once the grid is sorted, then recomputes the totals and balance.
            dtExpenses.Rows.Remove(CType(dgvExpenses.CurrentRow.DataBoundItem, DataRowView).Row)
            UpdateSummaryAndHandover()
        End If
    End Sub

    ' ════════════════════════════════════════
    '  Close & Save Account
    ' ════════════════════════════════════════
    Private Sub btnCloseAccount_Click(sender As Object, e As EventArgs) Handles btnCloseAccount.Click
        Try
            ' The name check comes first, so nothing is queried or written without a recipient.
            If txtHandoverTo.Text.Trim() = "" Then
                HighlightError(txtHandoverTo)
                ToastService.Instance.ShowToast("Please enter handover staff name", ToastType.T_Warning)
                Return
            End If

            ' Only the From date names the account, even when To spans several days.
            Dim acctDate As String = dtpFrom.Value.ToString("yyyy-MM-dd")
            ' UPI and credit are parsed back from their labels instead of being recomputed. Cash
            ' and opening balance come from the fields set by the last load.
            Dim totalCollected As Double = _cashSum + GetUPISum() + GetCreditSum()
            Dim totalExp As Double = dtExpenses.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDouble(r("Amount")))
            ' Uses the same formula as the balance in UpdateSummaryAndHandover, so the saved
            ' handover matches the shown balance.
            Dim handoverAmt As Double = _openingBal + _cashSum - totalExp

            ' Check already closed
            Dim existing As Integer = Convert.ToInt32(
                DatabaseHelper.ExecuteScalar(
                    "SELECT COUNT(*) FROM daily_accounts WHERE branch_id=@bid AND account_date=@date AND status='closed'",
                    New Dictionary(Of String, Object) From {
                        {"@bid", SessionManager.BranchId}, {"@date", acctDate}
                    }))
            ' Only one closed account is allowed per branch and date. A second close for the same
            ' date stops here, before any insert.
            If existing > 0 Then
                ToastService.Instance.ShowToast("Account already closed for this date!", ToastType.T_Warning)
                Return
            End If

            ' Save daily account
            Dim acctId As Integer = DatabaseHelper.ExecuteNonQuery(
                "INSERT INTO daily_accounts " &
                "(account_date, operator_id, branch_id, total_collected, handover_amount, handover_to, status) " &
                "VALUES (@date, @oid, @bid, @coll, @hand, @to, 'closed')",
                New Dictionary(Of String, Object) From {
                    {"@date", acctDate},
                    {"@oid", SessionManager.UserId},
                    {"@bid", SessionManager.BranchId},
                    {"@coll", totalCollected},
                    {"@hand", handoverAmt},
                    {"@to", txtHandoverTo.Text.Trim()}
                })

            ' Save each expense row
            For Each r As DataRow In dtExpenses.Rows
                ' Runs one insert per expense row, in table order, each stamped with the account's
                ' date.
                DatabaseHelper.ExecuteNonQuery(
                    "INSERT INTO account_expenses (account_id, description, amount, expense_date) " &
                    "VALUES (@aid, @desc, @amt, @date)",
                    New Dictionary(Of String, Object) From {
                        {"@aid", acctId},
                        {"@desc", r("Description").ToString()},
                        {"@amt", Convert.ToDouble(r("Amount"))},
                        {"@date", acctDate}
                    })
            Next

            ToastService.Instance.ShowToast("Account closed & saved successfully ✅", ToastType.T_Success)

            ' Reset form for next day
            dtExpenses.Rows.Clear()
            txtHandoverTo.Clear()
            UpdateSummaryAndHandover()

        Catch ex As Exception
            Logger.LogError(ex, "UC_DailyAccounts.CloseAccount")
            ' The exception message is shown to the user as well as logged.
            ToastService.Instance.ShowToast("Error saving account: " & ex.Message, ToastType.T_Error)
        End Try
    End Sub

    ' ════════════════════════════════════════
    '  Helpers
    ' ════════════════════════════════════════
    Private Sub dtp_ValueChanged(sender As Object, e As EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        ' Expenses entered so far are discarded whenever either date changes, then the figures are
        ' reloaded for the new range.
        dtExpenses.Rows.Clear()
        LoadFinancialData()
    End Sub

    Private Sub txtExpenseAmount_KeyDown(sender As Object, e As KeyEventArgs) Handles txtExpenseAmount.KeyDown
        ' Pressing Enter in the amount box submits through the button, so validation runs exactly
        ' as on a click.
        If e.KeyCode = Keys.Enter Then btnAddExpense.PerformClick()
    End Sub

    Private Function FormatRupee(amount As Double) As String
        ' N2 uses the current culture's separators; with an en-style culture, 1234.5 becomes
        ' ₹1,234.50.
        Return "₹" & amount.ToString("N2")
    End Function

    ''' <summary>
    ''' Tints the control, then a one-off timer restores the colour captured at call time after 800
    ''' ms and disposes itself. Each call creates its own timer.
    ''' </summary>
    Private Sub HighlightError(ctrl As Control)
        Dim origColor As Color = ctrl.BackColor
        ctrl.BackColor = Color.FromArgb(255, 220, 220)
        Dim tmr As New Timer() With {.Interval = 800}
        AddHandler tmr.Tick, Sub(s, ev)
                                 ctrl.BackColor = origColor
                                 CType(s, Timer).Stop()
                                 CType(s, Timer).Dispose()
                             End Sub
        tmr.Start()
    End Sub

    Private Function GetUPISum() As Double
        Dim v As Double = 0
        ' Undoes FormatRupee by stripping the symbol and commas. If the remaining text does not
        ' parse, TryParse leaves v at 0.
        Double.TryParse(lblUPIColl.Text.Replace("₹", "").Replace(",", "").Trim(), v)
        Return v
    End Function

    Private Function GetCreditSum() As Double
        Dim v As Double = 0
        ' Parses the credit label the same way GetUPISum parses the UPI label.
        Double.TryParse(lblCreditColl.Text.Replace("₹", "").Replace(",", "").Trim(), v)
        Return v
    End Function

End Class
