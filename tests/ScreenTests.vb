Imports ClosedXML.Excel

Public Class ScreenTests

    <Fact>
    Public Sub DashboardShowsTheFigures()
        Ui.Run(Sub()
                   ' Going by the figures asserted below, slip 0001 weighs 12000 − 4000 = 8000
                   ' net, 7800 after the 200 deduction and 19500 at rate 2.5. Slip 0002 gives 6000
                   ' net and final, and 6000 at rate 1. Slip 0003 is left incomplete.
                   Data.AddSlip("0001", "Ravi", "Sand", 12000, 4000, 200, 2.5)
                   Data.AddSlip("0002", "Sita", "Rice", 9000, 3000, 0, 1)
                   Data.AddSlip("0003", "Sita", "Rice", 7000, 0, complete:=False)
                   Dim dash As New UC_Dashboard()
                   Dim frm = Data.Host(dash)
                   ' All three slips count as weighments, but the final-weight and amount totals
                   ' hold only the two complete ones. The pending count holds just the incomplete
                   ' slip, while the sync figure counts all three.
                   Assert.True(Ui.WaitFor(Function() Ui.Field(Of Label)(dash, "lblTotalWeighments").Text = "3"))
                   Assert.Equal($"{7800 + 6000:F2}", Ui.Field(Of Label)(dash, "lblTotalFinalWt").Text)
                   Assert.Equal($"₹{19500 + 6000:N0}", Ui.Field(Of Label)(dash, "lblTotalAmount").Text)
                   Assert.Equal("1", Ui.Field(Of Label)(dash, "lblPending").Text)
                   Assert.Equal("⏳ Pending: 3", Ui.Field(Of Label)(dash, "lblSyncPen").Text)
                   Dim top = Ui.Field(Of DataGridView)(dash, "dgvTopCustomers")
                   ' Ravi tops the customer grid, ahead of Sita on both final weight (7800 vs
                   ' 6000) and amount (19500 vs 6000).
                   Assert.Equal("Ravi", top.Rows(0).Cells(0).Value)
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ReportFiltersByPartyAndExportsToExcel()
        Ui.Run(Sub()
                   ' Both names go into parties before the screen is built, since the filter below
                   ' selects Ravi by value.
                   DatabaseHelper.ExecuteNonQuery("INSERT INTO parties (name, status) VALUES ('Ravi', 1), ('Sita', 1)", Nothing)
                   Data.AddSlip("10", "Ravi", "Sand", 12000, 4000, 200, 2.5, 100)
                   Data.AddSlip("9", "Ravi", "Sand", 5000, 1000, 0, 2, 50)
                   Data.AddSlip("11", "Sita", "Rice", 9000, 3000)
                   Dim rep As New UC_Reports()
                   Dim frm = Data.Host(rep)
                   Dim grid = Ui.Field(Of DataGridView)(rep, "dgvReports")
                   Assert.Equal(3, grid.Rows.Count)

                   Ui.Field(Of ComboBox)(rep, "cmbParty").SelectedValue = "Ravi"
                   Ui.Call(rep, "btnGenerate_Click")
                   Assert.Equal(2, grid.Rows.Count)
                   ' Ticket 9 is listed before 10, although it was added later and "10" sorts
                   ' first as text.
                   Assert.Equal("9", grid.Rows(0).Cells(1).Value)
                   Assert.Equal("Slips: 2", Ui.Field(Of Label)(rep, "lblTotalSlips").Text)
                   ' Ravi's nets of 8000 and 4000 make 12000. The amount adds 19500 and 4000 at
                   ' rate 2, which is 8000, and leaves out the eighth figures, 100 and 50.
                   Assert.Equal($"Net: {12000.0:F2} KG", Ui.Field(Of Label)(rep, "lblTotalNet").Text)
                   Assert.Equal($"Amount: ₹{19500 + 8000:N2}", Ui.Field(Of Label)(rep, "lblTotalAmount").Text)

                   Dim xlsx = Path.Combine(AppPathManager.DataPath, "report.xlsx")
                   ' The dialog callback is given the workbook path, so the export lands where the
                   ' test then opens it.
                   Dim tmr = Ui.AnswerDialogs(Sub(f) Data.Answer(f, xlsx))
                   Ui.Call(rep, "btnExportExcel_Click")
                   tmr.Stop()
                   Using wb As New XLWorkbook(xlsx)
                       Dim ws = wb.Worksheet("Weighment Report")
                       ' Column 2 holds the ticket under a header in row 1. The rows follow the
                       ' grid's order and stop after Ravi's two, so only the filtered rows are
                       ' exported.
                       Assert.Equal("Ticket No", ws.Cell(1, 2).GetString())
                       Assert.Equal("9", ws.Cell(2, 2).GetString())
                       Assert.Equal("10", ws.Cell(3, 2).GetString())
                       Assert.True(ws.Cell(4, 2).IsEmpty())
                   End Using
                   frm.Close()
               End Sub)
    End Sub

    ''' <summary>True when the text, drawn as the report draws it, fills the inside of the cell.</summary>
    Private Shared Function CellShows(page As Bitmap, text As String, font As Font, cell As Rectangle, align As StringAlignment) As Boolean
        ' The expected image is a blank page of the same size with only the text drawn, in the
        ' same rectangle, font and alignment. Any stray mark or different text inside the cell
        ' therefore makes some pixel differ.
        Using expected As New Bitmap(page.Width, page.Height), g = Graphics.FromImage(expected), fmt As New StringFormat() With {.Alignment = align}
            g.Clear(Color.White)
            g.DrawString(text, font, Brushes.Black, cell, fmt)
            ' The loops skip the outermost pixel on every side, so the cell's border lines, which
            ' the expected image lacks, don't count.
            For x = cell.Left + 1 To cell.Right - 1
                For y = cell.Top + 1 To cell.Bottom - 1
                    If page.GetPixel(x, y) <> expected.GetPixel(x, y) Then Return False
                Next
            Next
        End Using
        Return True
    End Function

    <Fact>
    Public Sub PrintedReportTotalsEveryPageAndKeepsDatesDayFirst()
        Ui.Run(Sub()
                   ' Each of the 29 slips weighs 10 with no tare, so the printed total is 29 × 10
                   ' = 290.
                   For i = 1 To 29
                       Data.AddSlip(i.ToString("00"), "Ravi", "Sand", 10, 0)
                   Next
                   ' One fixed time on every slip lets the date cell on the first page be checked
                   ' exactly.
                   DatabaseHelper.ExecuteNonQuery("UPDATE weighments SET tare_time='2026-03-05 10:00:00'", Nothing)
                   Dim rep As New UC_Reports()
                   Dim frm = Data.Host(rep)
                   Dim culture = Threading.Thread.CurrentThread.CurrentCulture
                   ' Under en-US, a culture-driven date would read month first (03-05-26), so the
                   ' day-first text asserted below shows the format doesn't follow the current
                   ' culture. The old culture is restored in Finally so later tests don't inherit
                   ' en-US.
                   Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                   Dim pages As New List(Of Bitmap)
                   Try
                       ' The same array goes to every call, so anything the method writes back
                       ' into it, as with a ByRef argument, carries over to the next page. Element
                       ' 1 gets fresh print arguments for each page.
                       Dim args = New Object() {Nothing, Nothing, 0}
                       Do
                           Dim page As New Bitmap(1169, 827)
                           pages.Add(page)
                           Using g = Graphics.FromImage(page)
                               g.Clear(Color.White)
                               args(1) = New Printing.PrintPageEventArgs(g, New Rectangle(0, 0, 1169, 827), New Rectangle(0, 0, 1169, 827), Nothing)
                               ' Pages keep being drawn until the method leaves HasMorePages False
                               ' on the arguments it was given.
                               GetType(UC_Reports).GetMethod("PrintReportPage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(rep, args)
                           End Using
                       Loop While CType(args(1), Printing.PrintPageEventArgs).HasMorePages
                   Finally
                       Threading.Thread.CurrentThread.CurrentCulture = culture
                   End Try
                   ' 28 rows fill the first page; the TOTAL row under the 29th sums all 29.
                   Assert.Equal(2, pages.Count)
                   Using regular As New Font("Segoe UI", 8, FontStyle.Regular), bold As New Font("Segoe UI", 8, FontStyle.Bold)
                       Assert.True(CellShows(pages(0), "05-03-26 10:00", regular, New Rectangle(230, 162, 90, 18), StringAlignment.Near))
                       ' The second page's bold total reads 290.00, right-aligned in its cell.
                       Assert.True(CellShows(pages(1), $"{290:F2}", bold, New Rectangle(660, 180, 50, 22), StringAlignment.Far))
                   End Using
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingADailyAccountSavesItsExpensesOnce()
        Ui.Run(Sub()
                   ' Only the cash slip's 300 shows as cash collected; the 200 paid by UPI appears
                   ' later in total_collected.
                   Data.AddSlip("1", "Ravi", "Sand", 12000, 4000, charges:=300, mode:="CASH")
                   Data.AddSlip("2", "Ravi", "Sand", 12000, 4000, charges:=200, mode:="UPI")
                   Dim acc As New UC_DailyAccounts()
                   Dim frm = Data.Host(acc)
                   Assert.Equal($"₹{300:N2}", Ui.Field(Of Label)(acc, "lblCashColl").Text)
                   For Each exp In {("Tea", "40"), ("Stationery", "25"), ("Diesel", "60")}
                       Ui.Field(Of TextBox)(acc, "txtExpenseDesc").Text = exp.Item1
                       Ui.Field(Of TextBox)(acc, "txtExpenseAmount").Text = exp.Item2
                       Ui.Call(acc, "btnAddExpense_Click")
                   Next
                   Dim grid = Ui.Field(Of DataGridView)(acc, "dgvExpenses")
                   grid.Focus()
                   ' Sorted by description, the first grid row is Diesel, the last one added.
                   grid.Sort(grid.Columns(0), ComponentModel.ListSortDirection.Ascending)
                   grid.CurrentCell = grid.Rows(0).Cells(0)
                   ' Deleting Diesel (60) leaves Tea 40 and Stationery 25, so expenses total 65
                   ' and balance and handover both read 300 − 65 = 235.
                   Ui.Key(grid, Keys.Delete)
                   Assert.Equal({"Stationery", "Tea"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value))
                   Assert.Equal("2 entries", Ui.Field(Of Label)(acc, "lblGridCount").Text)
                   Assert.Equal($"₹{235:N2}", Ui.Field(Of Label)(acc, "lblBalanceAmount").Text)
                   Assert.Equal($"₹{235:N2}", Ui.Field(Of Label)(acc, "lblHBTotalVal").Text)

                   ' Closing twice with the same handover must still leave a single daily_accounts
                   ' row.
                   For attempt = 1 To 2
                       Ui.Field(Of TextBox)(acc, "txtHandoverTo").Text = "Suresh"
                       Ui.Call(acc, "btnCloseAccount_Click")
                   Next
                   Dim accounts = DatabaseHelper.ExecuteQuery("SELECT * FROM daily_accounts", Nothing)
                   Assert.Equal(1, accounts.Rows.Count)
                   ' total_collected counts both payment modes, 300 + 200 = 500, while
                   ' handover_amount keeps the cash balance of 235.
                   Assert.Equal(500.0, accounts.Rows(0)("total_collected"))
                   Assert.Equal(235.0, accounts.Rows(0)("handover_amount"))
                   Dim linked = DatabaseHelper.ExecuteQuery("SELECT account_id, description FROM account_expenses", Nothing)
                   ' The saved expenses come back in the order they were added, not the grid's
                   ' sorted order, and the deleted Diesel is not among them. Each one points at
                   ' the single account row.
                   Assert.Equal({"Tea", "Stationery"}, linked.Rows.Cast(Of DataRow)().Select(Function(r) r("description")))
                   Assert.All(linked.Rows.Cast(Of DataRow)(), Sub(r) Assert.Equal(accounts.Rows(0)("id"), r("account_id")))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub EditingASlipRecalculatesItsWeights()
        Ui.Run(Sub()
                   Data.AddSlip("0005", "Ravi", "Sand", 12000, 4000, 0, 2)
                   Dim edit As New frmEditWeighment() With {.DefaultSlipNo = "0005"}
                   edit.Show()
                   Ui.Field(Of TextBox)(edit, "txtTare").Text = "5000"
                   Ui.Field(Of TextBox)(edit, "txtDeduction").Text = "100"
                   Dim tmr = Ui.AnswerDialogs(Sub(f) Data.Answer(f))
                   ' A tare of 5000 gives net 12000 − 5000 = 7000, final 7000 − 100 = 6900 and
                   ' amount 6900 × 2 = 13800, all stored on the slip's row.
                   Ui.Call(edit, "DoSave")
                   tmr.Stop()
                   Dim row = DatabaseHelper.ExecuteQuery("SELECT * FROM weighments WHERE slip_number='0005'", Nothing).Rows(0)
                   Assert.Equal(5000.0, row("tare_weight"))
                   Assert.Equal(7000.0, row("net_weight"))
                   Assert.Equal(6900.0, row("final_weight"))
                   Assert.Equal(13800.0, row("amount"))
                   ' The edit leaves exactly one EDIT_WEIGHT entry, and it is for user 1.
                   Assert.Equal(1L, Ui.Scalar("SELECT COUNT(*) FROM activity_log WHERE action='EDIT_WEIGHT' AND user_id=1"))
               End Sub)
    End Sub

    <Fact>
    Public Sub PaymentLockIsSetAndCleared()
        Ui.Run(Sub()
                   Dim lock As New frmPaymentLock()
                   lock.Show()
                   Ui.Field(Of DateTimePicker)(lock, "dtpLockDate").Value = New Date(2030, 1, 31)
                   Dim tmr = Ui.AnswerDialogs(Sub(f) Data.Answer(f))
                   Ui.Call(lock, "SetLock")
                   ' The picked date is stored as yyyy-MM-dd.
                   Assert.Equal("2030-01-31", DatabaseHelper.GetSetting("PaymentLockDate", ""))
                   Ui.Call(lock, "ClearLock")
                   tmr.Stop()
                   ' With "x" as the fallback, this check passes only when an empty stored value
                   ' comes back rather than the fallback.
                   Assert.Equal("", DatabaseHelper.GetSetting("PaymentLockDate", "x"))
                   ' Setting and clearing the lock each leave one PAYMENT_LOCK entry.
                   Assert.Equal(2L, Ui.Scalar("SELECT COUNT(*) FROM activity_log WHERE action LIKE 'PAYMENT_LOCK%'"))
                   lock.Close()
               End Sub)
    End Sub
End Class
