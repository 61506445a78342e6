''' <summary>
''' Builds a weighment report for the current branch: it fills two filter boxes with active party
''' and material names, queries weighments by date range and optional party and material, copies
''' them into a fifteen-column display table for the grid, and shows totals in labels. The grid then
''' feeds both other outputs: printing walks its rows page by page into a landscape A4 layout with
''' running totals, and the Excel export copies its headers and cell text into a new workbook.
''' Columns are matched by position, so the display table, the index range 7 to 14 used in
''' formatting and printing, and the cols and colW arrays must stay in the same order. Loading
''' styles the grid and clears the filters before the first report runs, so the first report has no
''' party or material filter.
''' </summary>
Public Class UC_Reports

    Private Sub UC_Reports_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetupGrid()
        LoadFilters()
        GenerateReport()
    End Sub

    ''' <summary>
    ''' Styles the grid once at load; columns come later from the bound DataTable, so only grid-wide
    ''' and default styles are set here.
    ''' </summary>
    Private Sub SetupGrid()
        With dgvReports
            .ReadOnly = True
            ' Without the blank new-row placeholder, Rows.Count counts only data rows, which the
            ' print and export empty checks and the print loop rely on.
            .AllowUserToAddRows = False
            .RowHeadersVisible = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .BackgroundColor = Color.White
            .BorderStyle = BorderStyle.None
            .ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(26, 51, 83)
            .ColumnHeadersDefaultCellStyle.ForeColor = Color.White
            .ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 9, FontStyle.Bold)
            .ColumnHeadersHeight = 45
            ' The custom header back and fore colours only show when visual styles are switched
            ' off for headers.
            .EnableHeadersVisualStyles = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(240, 244, 250)
        End With
    End Sub


    ''' <summary>
    ''' Each box binds name as both display and value and is left with no selection, so its Text is
    ''' empty and GenerateReport adds no filter for it; only rows with status 1 are listed.
    ''' </summary>
    Private Sub LoadFilters()
        ' Parties
        Dim dtParty = DatabaseHelper.ExecuteQuery("SELECT name FROM parties WHERE status=1 ORDER BY name", Nothing)
        cmbParty.DataSource = dtParty
        cmbParty.DisplayMember = "name"
        cmbParty.ValueMember = "name"
        cmbParty.SelectedIndex = -1

        ' Materials
        Dim dtMat = DatabaseHelper.ExecuteQuery("SELECT name FROM materials WHERE status=1 ORDER BY name", Nothing)
        cmbMaterial.DataSource = dtMat
        cmbMaterial.DisplayMember = "name"
        cmbMaterial.ValueMember = "name"
        cmbMaterial.SelectedIndex = -1
    End Sub

    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        GenerateReport()
    End Sub

    Private Sub GenerateReport()
        ' Both limits become year-month-day text and BETWEEN includes both ends, so choosing the
        ' same day for From and To returns that one day; the picker's time of day is dropped.
        Dim dFrom = dtpFrom.Value.ToString("yyyy-MM-dd")
        Dim dTo = dtpTo.Value.ToString("yyyy-MM-dd")

        Dim sql = "SELECT slip_number, vehicle_number, tare_time, party_name, sub_party, material_name, " &
                  "gross_weight, tare_weight, net_weight, deduction_weight, final_weight, rate, amount, charges " &
                  "FROM weighments " &
                  "WHERE branch_id=@bid AND weigh_date BETWEEN @df AND @dt "
        ' Values go in as named parameters rather than being joined into the SQL text, including
        ' the filter names added below.
        Dim params As New Dictionary(Of String, Object) From {
            {"@bid", SessionManager.BranchId},
            {"@df", dFrom},
            {"@dt", dTo}
        }

        ' The box's Text is used, not SelectedValue, so a name typed into the box filters too; the
        ' match on party_name is exact.
        If cmbParty.Text <> "" Then
            sql &= " AND party_name = @party "
            params.Add("@party", cmbParty.Text)
        End If

        If cmbMaterial.Text <> "" Then
            sql &= " AND material_name = @mat "
            params.Add("@mat", cmbMaterial.Text)
        End If

        ' Slip numbers are cast so they sort as numbers: slip 10 follows 9 instead of falling
        ' between 1 and 2 as text would.
        sql &= " ORDER BY CAST(slip_number AS INTEGER) ASC"

        Try
            Dim dt = DatabaseHelper.ExecuteQuery(sql, params)

            ' Create a unified DataTable for display
            Dim displayDt As New DataTable()
            ' This order is the one the print routine and the 7 to 14 formatting loop read by
            ' index: 0 is S.No, 3 the date, 7 to 14 Gross through Charges.
            displayDt.Columns.Add("S.No", GetType(Integer))
            displayDt.Columns.Add("Ticket No", GetType(String))
            displayDt.Columns.Add("Vehicle No", GetType(String))
            displayDt.Columns.Add("2nd Wt Date", GetType(String))
            displayDt.Columns.Add("Party Name", GetType(String))
            displayDt.Columns.Add("Sub-Party", GetType(String))
            displayDt.Columns.Add("Material", GetType(String))
            displayDt.Columns.Add("Gross", GetType(Double))
            displayDt.Columns.Add("Tare", GetType(Double))
            displayDt.Columns.Add("Net", GetType(Double))
            displayDt.Columns.Add("Deduct", GetType(Double))
            displayDt.Columns.Add("Final", GetType(Double))
            displayDt.Columns.Add("Rate", GetType(Double))
            displayDt.Columns.Add("Amount", GetType(Double))
            displayDt.Columns.Add("Charges", GetType(Double))

            ' Serial numbers run 1, 2, 3 in query order, independent of the slip numbers.
            Dim srNo As Integer = 1
            For Each fr As DataRow In dt.Rows
                Dim nr = displayDt.NewRow()
                nr("S.No") = srNo
                nr("Ticket No") = fr("slip_number").ToString()
                nr("Vehicle No") = fr("vehicle_number").ToString()

                ' SECOND WEIGHT DATE (Actual weighing timestamp)
                Dim wtDate = ""
                ' tare_time is shown as the second weighing time; a null or unparseable value
                ' leaves the cell blank rather than failing the report.
                If Not IsDBNull(fr("tare_time")) Then
                    Dim dtTime As DateTime
                    If DateTime.TryParse(fr("tare_time").ToString(), dtTime) Then
                        wtDate = dtTime.ToString("dd-MM-yy HH:mm")
                    End If
                End If
                nr("2nd Wt Date") = wtDate
                nr("Party Name") = fr("party_name").ToString()
                ' A null sub-party becomes empty text so the String column never holds DBNull.
                nr("Sub-Party") = If(IsDBNull(fr("sub_party")), "", fr("sub_party").ToString())
                nr("Material") = fr("material_name").ToString()
                ' Val reads the leading number from each value, so non-numeric text gives 0
                ' instead of an exception.
                nr("Gross") = Val(fr("gross_weight"))
                nr("Tare") = Val(fr("tare_weight"))
                nr("Net") = Val(fr("net_weight"))
                nr("Deduct") = Val(fr("deduction_weight"))
                nr("Final") = Val(fr("final_weight"))
                nr("Rate") = Val(fr("rate"))
                nr("Amount") = Val(fr("amount"))
                nr("Charges") = Val(fr("charges"))
                displayDt.Rows.Add(nr)
                srNo += 1
            Next

            ' Binding a new table replaces the grid's columns, so the styles below must be set
            ' again after every load.
            dgvReports.DataSource = displayDt

            ' Number Formatting for Summary Columns
            For i As Integer = 7 To 14
                dgvReports.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgvReports.Columns(i).DefaultCellStyle.Format = "F2"
            Next
            dgvReports.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' Totals come from the raw query rows; Rate is not totalled here, while the printed
            ' TOTAL row does add it up.
            CalculateSummary(dt)
        Catch ex As Exception
            ' On failure the grid and summary labels keep whatever the previous report showed.
            MsgBox("Query Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Sums each weight, amount and charges column with Val and writes them to the labels; an empty
    ''' result shows Slips: 0 and zero totals.
    ''' </summary>
    Private Sub CalculateSummary(dt As DataTable)
        Dim count As Integer = dt.Rows.Count
        Dim g, t, n, d, f, amt, ch As Double
        g = 0 : t = 0 : n = 0 : d = 0 : f = 0 : amt = 0 : ch = 0

        For Each r As DataRow In dt.Rows
            g += Val(r("gross_weight"))
            t += Val(r("tare_weight"))
            n += Val(r("net_weight"))
            d += Val(r("deduction_weight"))
            f += Val(r("final_weight"))
            amt += Val(r("amount"))
            ch += Val(r("charges"))
        Next

        lblTotalSlips.Text = $"Slips: {count}"
        lblTotalGross.Text = $"Gross: {g:F2} KG"
        lblTotalTare.Text = $"Tare: {t:F2} KG"
        lblTotalNet.Text = $"Net: {n:F2} KG"
        lblTotalFinal.Text = $"Final: {f:F2} KG"
        ' N2 adds the current culture's group separators, so money reads like 1,234,567.80, while
        ' weights use F2 with no separators.
        lblTotalAmount.Text = $"Amount: ₹{amt:N2}"
        lblTotalCharges.Text = $"Charges: ₹{ch:N2}"

        Dim boldFont As New Font("Segoe UI", 9, FontStyle.Bold)
        lblTotalSlips.Font = boldFont
        lblTotalGross.Font = boldFont
        lblTotalTare.Font = boldFont
        lblTotalNet.Font = boldFont
        lblTotalFinal.Font = boldFont
        lblTotalAmount.Font = boldFont
        lblTotalCharges.Font = boldFont
    End Sub

    ''' <summary>
    ''' The empty check relies on the grid having no placeholder row; the print routine reads the
    ''' grid, not the database.
    ''' </summary>
    Private Sub btnPrintReport_Click(sender As Object, e As EventArgs) Handles btnPrintReport.Click
        If dgvReports.Rows.Count = 0 Then
            MsgBox("No data available to print!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Try
            Dim pd As New System.Drawing.Printing.PrintDocument()
            pd.DefaultPageSettings.Landscape = True
            ' PaperSize takes hundredths of an inch, so 1169 by 827 is the A4 sheet; Landscape
            ' turns it sideways.
            pd.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 1169, 827)

            ' The lambda captures printRow and passes it ByRef, so each PrintPage call resumes at
            ' the row where the previous page stopped.
            Dim printRow As Integer = 0
            AddHandler pd.PrintPage, Sub(s As Object, pe As System.Drawing.Printing.PrintPageEventArgs) PrintReportPage(s, pe, printRow)

            Dim printDialog As New PrintDialog()
            printDialog.Document = pd
            If printDialog.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        Catch ex As Exception
            MsgBox("Printing Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Draws one page: header block, table header, as many grid rows as fit from rowIdx onward, the
    ''' TOTAL row once all rows are drawn, and a footer; rowIdx is advanced in place to carry
    ''' progress to the next call.
    ''' </summary>
    Private Sub PrintReportPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs, ByRef rowIdx As Integer)
        Dim g As Graphics = e.Graphics
        Dim boldHeaderFont As New Font("Segoe UI", 16, FontStyle.Bold)
        Dim boldFont As New Font("Segoe UI", 9, FontStyle.Bold)
        Dim regFont As New Font("Segoe UI", 8, FontStyle.Regular)
        Dim bodyBoldFont As New Font("Segoe UI", 8, FontStyle.Bold)
        Dim footerFont As New Font("Segoe UI", 7, FontStyle.Italic)

        ' Formatting
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center

        Dim rightAlignSf As New StringFormat()
        rightAlignSf.Alignment = StringAlignment.Far

        ' Column widths
        Dim cols() As String = {"Sr.", "Ticket No", "Vehicle", "2nd Wt Date", "Party Name", "Sub-Party", "Material", "Gross", "Tare", "Net", "Deduct", "Final", "Rate", "Amount", "Charges"}
        Dim colW() As Integer = {35, 70, 80, 90, 140, 120, 80, 50, 50, 50, 50, 50, 45, 60, 60}

        Dim tw As Integer = 0
        ' The widths add up to 1030, so with pw at 1120 the left margin lm is (1120 - 1030) \ 2 =
        ' 45 and the table is centred.
        For Each w In colW : tw += w : Next

        Dim pw As Integer = 1120
        Dim lm As Integer = (pw - tw) \ 2
        Dim y As Integer = 30

        Try
            ' Logo & Company Name
            Dim logoPath As String = DatabaseHelper.GetCompanyLogoPath()
            ' A missing file skips the logo, and the inner Catch ignores a bad image so the rest
            ' of the page still prints; Using releases the image file after drawing.
            If System.IO.File.Exists(logoPath) Then
                Try
                    Using img = Image.FromFile(logoPath)
                        g.DrawImage(img, lm, y, 60, 60)
                    End Using
                Catch : End Try
            End If

            Dim companyName As String = DatabaseHelper.GetSetting("Company_Name", SessionManager.CompanyName)
            Dim companyAddress As String = DatabaseHelper.GetSetting("Company_Address", "")
            Dim companyPhone As String = DatabaseHelper.GetSetting("Company_Phone", "")

            g.DrawString(companyName, boldHeaderFont, Brushes.Black, New RectangleF(lm, y, pw, 40), sf)
            y += 35

            ' Address (Centered below name)
            If Not String.IsNullOrEmpty(companyAddress) Then
                g.DrawString(companyAddress, regFont, Brushes.Black, New RectangleF(lm, y, pw, 18), sf)
            End If
            y += 15

            ' Phone
            If Not String.IsNullOrEmpty(companyPhone) Then
                g.DrawString("Phone: " & companyPhone, regFont, Brushes.Black, New RectangleF(lm, y, pw, 18), sf)
            End If
            y += 35

            ' Report Type Subtitles (Centered)
            Dim titleStr As String = ""
            ' The title names whichever filters are set; only the unfiltered report shows the date
            ' range.
            Dim byParty = Not String.IsNullOrEmpty(cmbParty.Text)
            Dim byMaterial = Not String.IsNullOrEmpty(cmbMaterial.Text)
            If byParty And byMaterial Then
                titleStr = "Party & Material Wise Report"
            ElseIf byParty Then
                titleStr = "Party Wise Report"
            ElseIf byMaterial Then
                titleStr = "Material Wise Report"
            Else
                titleStr = "Weighment Report (" & dtpFrom.Value.ToString("dd-MM-yyyy") & " to " & dtpTo.Value.ToString("dd-MM-yyyy") & ")"
            End If
            g.DrawString(titleStr, boldFont, Brushes.Black, New RectangleF(lm, y, pw, 20), sf)
            y += 25

            ' Table Header
            g.FillRectangle(Brushes.LightGray, lm, y, tw, 22)
            g.DrawRectangle(Pens.Black, lm, y, tw, 22)
            Dim cx As Integer = lm
            For i = 0 To cols.Length - 1
                g.DrawString(cols(i), boldFont, Brushes.Black, cx + 2, y + 4)
                g.DrawLine(Pens.Black, cx + colW(i), y, cx + colW(i), y + 22)
                cx += colW(i)
            Next
            y += 22

            ' Static keeps the totals from one page to the next; they start again with the first
            ' page, so the TOTAL row after the last row sums the whole report.
            Static tg, tt, tn, td, tf, tr, tamt, tch As Double
            If rowIdx = 0 Then tg = 0 : tt = 0 : tn = 0 : td = 0 : tf = 0 : tr = 0 : tamt = 0 : tch = 0

            ' Each row adds 18 to y from 162, and the page breaks once y passes 650, which happens
            ' after 28 rows (162 + 28 × 18 = 666).
            While rowIdx < dgvReports.Rows.Count
                Dim row As DataGridViewRow = dgvReports.Rows(rowIdx)
                g.DrawRectangle(Pens.Black, lm, y, tw, 18)
                cx = lm
                For i = 0 To cols.Length - 1
                    Dim v As String = ""
                    Dim cellFormat As StringFormat = Nothing

                    ' Missing or Nothing cells print as blank; the date text is parsed back and
                    ' rewritten in the same format, so a matching value prints unchanged.
                    If row.Cells.Count > i AndAlso row.Cells(i).Value IsNot Nothing Then
                        v = row.Cells(i).Value.ToString()
                        If i = 3 Then ' 2nd Wt Date
                            Dim dtTime As DateTime
                            ' The cell already holds dd-MM-yy HH:mm text, so it is read day-first
                            ' whatever the culture.
                            If DateTime.TryParseExact(v, "dd-MM-yy HH:mm", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtTime) Then v = dtTime.ToString("dd-MM-yy HH:mm")
                        End If
                    End If

                    ' Columns from Gross onward are right-aligned by the Far alignment, and each
                    ' one adds to its report total.
                    If i >= 7 Then
                        cellFormat = rightAlignSf
                        If i = 7 Then tg += Val(v)
                        If i = 8 Then tt += Val(v)
                        If i = 9 Then tn += Val(v)
                        If i = 10 Then td += Val(v)
                        If i = 11 Then tf += Val(v)
                        If i = 12 Then tr += Val(v)
                        If i = 13 Then tamt += Val(v)
                        If i = 14 Then tch += Val(v)
                    End If

                    Dim cellRect = New RectangleF(cx, y, colW(i), 18)
                    g.DrawString(v, regFont, Brushes.Black, cellRect, If(cellFormat, New StringFormat() With {.Alignment = StringAlignment.Near}))
                    g.DrawLine(Pens.Black, cx + colW(i), y, cx + colW(i), y + 18)
                    cx += colW(i)
                Next
                y += 18
                ' rowIdx is advanced before the check so the next page starts at the following
                ' row; if the last row crosses the limit, the next page holds only the headers and
                ' the TOTAL row.
                rowIdx += 1 : If y > 650 Then e.HasMorePages = True : Return
            End While

            ' TOTAL ROW
            If dgvReports.Rows.Count > 0 Then
                g.FillRectangle(Brushes.White, lm, y, tw, 22)
                g.DrawRectangle(Pens.Black, lm, y, tw, 22)
                cx = lm
                For i = 0 To 5
                    g.DrawLine(Pens.Black, cx + colW(i), y, cx + colW(i), y + 22)
                    cx += colW(i)
                Next
                Dim totalRect = New RectangleF(cx, y, colW(6), 22)
                g.DrawString("TOTAL", bodyBoldFont, Brushes.Black, totalRect, rightAlignSf)
                g.DrawLine(Pens.Black, cx + colW(6), y, cx + colW(6), y + 22)
                cx += colW(6)

                ' The array order matches columns 7 to 14, so totals(i - 7) pairs each sum with
                ' its column.
                Dim totals() As Double = {tg, tt, tn, td, tf, tr, tamt, tch}
                For i = 7 To 14
                    Dim cellRect = New RectangleF(cx, y, colW(i), 22)
                    g.DrawString(totals(i - 7).ToString("F2"), bodyBoldFont, Brushes.Black, cellRect, rightAlignSf)
                    g.DrawLine(Pens.Black, cx + colW(i), y, cx + colW(i), y + 22)
                    cx += colW(i)
                Next
                y += 22
            End If

            ' Footer
            y = 750 ' Move near bottom
            g.DrawLine(Pens.Black, lm, y, lm + tw, y)
            y += 10
            Dim footerText = "*This is computer generated report | Powered by Example Software House, +91 98765 43210 | copyrights @ WeighDATA - 2026"
            g.DrawString(footerText, footerFont, Brushes.Gray, New RectangleF(lm, y, tw, 20), sf)

        Finally
            ' The fonts and formats are created per page, so they are released per page even if
            ' drawing throws.
            boldHeaderFont.Dispose() : boldFont.Dispose() : regFont.Dispose() : bodyBoldFont.Dispose() : footerFont.Dispose()
            sf.Dispose() : rightAlignSf.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the grid as shown, headers in row 1 and data from row 2, into one worksheet of a new
    ''' workbook.
    ''' </summary>
    Private Sub btnExportExcel_Click(sender As Object, e As EventArgs) Handles btnExportExcel.Click
        If dgvReports.Rows.Count = 0 Then
            MsgBox("No data available to export!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Try
            Dim sfd As New SaveFileDialog()
            sfd.Filter = "Excel Workbook (*.xlsx)|*.xlsx"
            ' The suggested name carries the current date as yyyyMMdd; the user can change it in
            ' the dialog.
            sfd.FileName = "Report_" & DateTime.Now.ToString("yyyyMMdd") & ".xlsx"

            If sfd.ShowDialog() = DialogResult.OK Then
                Using wb = New ClosedXML.Excel.XLWorkbook()
                    Dim ws = wb.Worksheets.Add("Weighment Report")

                    Dim col As Integer = 1
                    For Each column As DataGridViewColumn In dgvReports.Columns
                        ' HeaderText equals the display table's column names, so the sheet headers
                        ' match the grid.
                        ws.Cell(1, col).Value = column.HeaderText
                        ws.Cell(1, col).Style.Font.Bold = True
                        ws.Cell(1, col).Style.Fill.BackgroundColor = ClosedXML.Excel.XLColor.LightGray
                        col += 1
                    Next

                    Dim row As Integer = 2
                    For Each dgvRow As DataGridViewRow In dgvReports.Rows
                        Dim cellCol As Integer = 1
                        For Each cell As DataGridViewCell In dgvRow.Cells
                            ' Each cell is written from its ToString text, and a Nothing value
                            ' gives an empty cell.
                            ws.Cell(row, cellCol).Value = cell.Value?.ToString()
                            cellCol += 1
                        Next
                        row += 1
                    Next

                    ' Column widths are fitted after all rows are written so the widest value in
                    ' each column counts.
                    ws.Columns().AdjustToContents()
                    wb.SaveAs(sfd.FileName)
                End Using
                MsgBox("Report exported to Excel (.xlsx) successfully! ✅", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MsgBox("Error exporting to Excel: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
