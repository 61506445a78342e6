' A WinForms user control that builds a business dashboard in code when it loads, then fills it
' from database queries. The Load handler first builds the whole control tree, then awaits
' LoadDashboardDataAsync, which runs four query functions one after another on thread-pool threads
' and applies every result to the UI in a single Invoke. The query functions read the From/To date
' pickers and SessionManager.BranchId each time they run, so each refresh uses the current filter.
' The Refresh button and the public RefreshDashboardStats both reuse that same load path. Splitter
' proportions are set once after layout and reapplied on every resize, and CleanupResources
' disposes the two charts.
Imports System.Windows.Forms.DataVisualization.Charting

Public Class UC_Dashboard
    ' ========== KPI Labels ==========
    Private lblTotalWeighments As Label
    ''' <summary>
    ''' These KPI value labels stay Nothing until InitializeLayout assigns them from the card loop,
    ''' and LoadDashboardDataAsync writes to them, so layout must be built before any load runs.
    ''' </summary>
    Private lblTotalFinalWt As Label
    Private lblTotalAmount As Label
    Private lblPending As Label
    Private lblMonthlyCount As Label
    Private lblMonthlyWt As Label
    ''' <summary>
    ''' The two sync labels are not KPI cards; they are created directly in the Cloud Sync panel,
    ''' and their text is rebuilt with its prefix on every load.
    ''' </summary>
    Private lblSyncUp As Label
    Private lblSyncPen As Label

    ' ========== Summary Tables ==========
    Private dgvTopCustomers As DataGridView

    ' ========== Charts ==========
    Private barChartMaterials As Chart
    ''' <summary>
    ''' Pie chart with one series whose points are cleared and rebuilt on every load, one slice per
    ''' material with a positive summed amount.
    ''' </summary>
    Private ChartRevenue As Chart

    ' ========== Filters ==========
    Private dtpFrom As DateTimePicker
    ''' <summary>
    ''' Both pickers are read by the query functions on background threads, and only their date part
    ''' is used, formatted as yyyy-MM-dd.
    ''' </summary>
    Private dtpTo As DateTimePicker
    Private btnRefresh As Button

    ' ========== Layout Containers ==========
    Private outerSplit As SplitContainer   ' Left = customers + materials, Right = sync status + revenue chart


    ''' <summary>
    ''' InitializeLayout must finish before the await, because the load writes into the labels, grid
    ''' and charts that it creates; errors during loading are caught and logged inside
    ''' LoadDashboardDataAsync.
    ''' </summary>
    Private Async Sub UC_Dashboard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InitializeLayout()
        Await LoadDashboardDataAsync()
    End Sub

    ' ================================================================
    ' LAYOUT
    ' ================================================================

    Private Sub InitializeLayout()
        Me.BackColor = Color.FromArgb(240, 244, 250)

        ' ── TITLE ──
        Dim pnlTitle As New Panel With {
            .Dock = DockStyle.Top,
            .Height = 50,
            .BackColor = Color.FromArgb(26, 51, 83)
        }
        Dim lblTitle As New Label With {
            .Text = "📊 Business Dashboard",
            .Font = New Font("Segoe UI", 16, FontStyle.Bold),
            .ForeColor = Color.White,
            .Location = New Point(20, 10),
            .AutoSize = True
        }
        pnlTitle.Controls.Add(lblTitle)

        ' ── KPI PANEL ──
        Dim pnlKPIs As New Panel With {
            .Dock = DockStyle.Top,
            .Height = 120,
            .BackColor = Color.Transparent,
            .Padding = New Padding(10, 8, 10, 8)
        }

        ' titles and colors are parallel arrays of six entries: index i gives card i its caption,
        ' accent strip and value colour, and this order must match the field assignments that
        ' follow the loop.
        Dim titles As String() = {
            "Total Weighments", "Total Final Wt (KG)", "Total Amount (₹)",
            "Pending (First Wt)", "Monthly Weighments", "Monthly Final Wt (KG)"
        }
        Dim colors As Color() = {
            Color.FromArgb(47, 126, 245), Color.FromArgb(34, 197, 94),
            Color.FromArgb(251, 191, 36), Color.FromArgb(248, 113, 113),
            Color.FromArgb(168, 85, 247), Color.FromArgb(236, 72, 153)
        }
        Dim valueLabels As New List(Of Label)

        Dim tlp As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 6, .RowCount = 1,
            .BackColor = Color.Transparent
        }
        ' Six equal percentage columns of 16.666666 each, so the six cards share the KPI row width
        ' evenly as it resizes.
        For c As Integer = 0 To 5 : tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16.666666!)) : Next
        tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 100))

        ' Builds one white card per title: a 7-pixel accent strip docked left, a large value label
        ' at y=12 starting at "0", and a small caption at y=52.
        For i As Integer = 0 To titles.Length - 1
            Dim card As New Panel With {
                .Dock = DockStyle.Fill, .BackColor = Color.White,
                .Margin = New Padding(4), .BorderStyle = BorderStyle.FixedSingle
            }
            Dim accent As New Panel With {
                .Width = 7, .Dock = DockStyle.Left, .BackColor = colors(i)
            }
            Dim val As New Label With {
                .Text = "0", .Font = New Font("Segoe UI", 14, FontStyle.Bold),
                .ForeColor = colors(i), .Location = New Point(15, 12), .AutoSize = True
            }
            Dim lbl As New Label With {
                .Text = titles(i), .Font = New Font("Segoe UI", 8),
                .ForeColor = Color.FromArgb(122, 140, 170),
                .Location = New Point(15, 52), .AutoSize = True
            }
            card.Controls.AddRange({accent, val, lbl})
            tlp.Controls.Add(card, i, 0)
            ' valueLabels collects the value labels in title order, so the index used later
            ' identifies which KPI a label shows.
            valueLabels.Add(val)
        Next
        pnlKPIs.Controls.Add(tlp)

        ' Index mapping follows the titles array: 0 is Total Weighments and 5 is Monthly Final Wt;
        ' reordering the titles without changing these lines would put numbers under the wrong
        ' captions.
        lblTotalWeighments = valueLabels(0)
        lblTotalFinalWt = valueLabels(1)
        lblTotalAmount = valueLabels(2)
        lblPending = valueLabels(3)
        lblMonthlyCount = valueLabels(4)
        lblMonthlyWt = valueLabels(5)

        ' ── FILTER BAR ──
        Dim pnlFilter As New Panel With {
            .Dock = DockStyle.Top, .Height = 50,
            .BackColor = Color.White, .Padding = New Padding(10, 0, 10, 0)
        }
        Dim lblF As New Label With {
            .Text = "From:", .Location = New Point(15, 15),
            .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)
        }
        ' The default range covers the last 30 days up to today; the time of day carried in Value
        ' is dropped when the queries format it.
        dtpFrom = New DateTimePicker With {
            .Location = New Point(65, 12), .Size = New Size(130, 26),
            .Format = DateTimePickerFormat.Short, .Value = Date.Now.AddDays(-30)
        }
        Dim lblT As New Label With {
            .Text = "To:", .Location = New Point(210, 15),
            .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)
        }
        dtpTo = New DateTimePicker With {
            .Location = New Point(240, 12), .Size = New Size(130, 26),
            .Format = DateTimePickerFormat.Short, .Value = Date.Now
        }
        btnRefresh = New Button With {
            .Text = "🔄 Refresh", .Location = New Point(390, 10),
            .Size = New Size(110, 30), .BackColor = Color.FromArgb(47, 126, 245),
            .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat,
            .Font = New Font("Segoe UI", 9, FontStyle.Bold)
        }
        btnRefresh.FlatAppearance.BorderSize = 0
        ' The handler is attached with AddHandler rather than Handles because the button exists
        ' only after this method creates it.
        AddHandler btnRefresh.Click, AddressOf btnRefresh_Click
        pnlFilter.Controls.AddRange({lblF, dtpFrom, lblT, dtpTo, btnRefresh})

        ' ================================================================
        ' MAIN LAYOUT — 2-level split for rectangular 4-panel grid
        ' Level 1 (outerSplit): vertical
        '   Left  = outerSplit.Panel1 → inner split: Top 5 Customers (top), Top 5 Materials chart (bottom)
        '   Right = outerSplit.Panel2 → inner split: Cloud Sync status (top), revenue chart (bottom)
        ' ================================================================

        ' Outer Split (left = customers + materials, right = sync + revenue)
        outerSplit = New SplitContainer With {
            .Dock = DockStyle.Fill,
            .SplitterWidth = 8,
            .BackColor = Color.FromArgb(210, 220, 235)
        }
        outerSplit.Panel1.BackColor = Color.White
        outerSplit.Panel2.BackColor = Color.White

        ' ── LEFT: Inner split — top = customers grid, bottom = materials chart ──
        Dim leftInnerSplit As New SplitContainer With {
            .Dock = DockStyle.Fill,
            .Orientation = Orientation.Horizontal,
            .SplitterWidth = 6,
            .BackColor = Color.FromArgb(210, 220, 235)
        }
        leftInnerSplit.Panel1.BackColor = Color.White
        leftInnerSplit.Panel2.BackColor = Color.White

        ' ── Top-Left: Top 5 Customers ──
        Dim lblTopCustTitle As New Label With {
            .Text = "🏆 Top 5 Customers (by Net Weight)",
            .Font = New Font("Segoe UI", 10, FontStyle.Bold),
            .Dock = DockStyle.Top, .Height = 32,
            .Padding = New Padding(10, 6, 0, 0),
            .BackColor = Color.FromArgb(245, 247, 252)
        }
        dgvTopCustomers = New DataGridView With {
            .Dock = DockStyle.Fill,
            .BackgroundColor = Color.White,
            .BorderStyle = BorderStyle.None,
            .RowHeadersVisible = False,
            .AllowUserToAddRows = False,
            .ReadOnly = True,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
            .ColumnHeadersHeight = 30,
            .RowTemplate = New DataGridViewRow With {.Height = 28}
        }
        dgvTopCustomers.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(26, 51, 83)
        dgvTopCustomers.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
        dgvTopCustomers.ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 9, FontStyle.Bold)
        dgvTopCustomers.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(240, 244, 250)
        ' The Fill grid is added before its Top title label; docking lays out later-added controls
        ' first, so the label takes the top 32 pixels and the grid fills the rest.
        leftInnerSplit.Panel1.Controls.Add(dgvTopCustomers)
        leftInnerSplit.Panel1.Controls.Add(lblTopCustTitle)

        ' ── Bottom-Left: Top 5 Materials ──
        Dim lblTopMatTitle As New Label With {
            .Text = "📊 Top 5 Materials (by Net Weight)",
            .Font = New Font("Segoe UI", 10, FontStyle.Bold),
            .Dock = DockStyle.Top, .Height = 32,
            .Padding = New Padding(10, 6, 0, 0),
            .BackColor = Color.FromArgb(245, 247, 252)
        }
        ' Column chart with the single "Net Weight" series; the load code writes into Series(0),
        ' so this must remain the first series.
        barChartMaterials = New Chart With {.Dock = DockStyle.Fill}
        Dim caW As New ChartArea("BarArea") With {.BackColor = Color.White}
        caW.AxisX.MajorGrid.Enabled = False
        caW.AxisY.MajorGrid.LineColor = Color.FromArgb(230, 230, 230)
        caW.AxisX.LabelStyle.Font = New Font("Segoe UI", 8)
        barChartMaterials.ChartAreas.Add(caW)
        ' LabelFormat "{0:F0} KG" rounds to whole kilograms, e.g. a value of 1234.6 is shown as
        ' "1235 KG".
        Dim sW As New Series("Net Weight") With {
        .ChartType = SeriesChartType.Column,
        .IsValueShownAsLabel = True,
        .LabelFormat = "{0:F0} KG",
        .Color = Color.FromArgb(47, 126, 245)
    }
        barChartMaterials.Series.Add(sW)
        barChartMaterials.BackColor = Color.White

        ' Same order rule as the grid: chart (Fill) first, title label (Top) second, so the title
        ' sits above the chart.
        leftInnerSplit.Panel2.Controls.Add(barChartMaterials)
        leftInnerSplit.Panel2.Controls.Add(lblTopMatTitle)

        outerSplit.Panel1.Controls.Add(leftInnerSplit)

        ' ── RIGHT: Inner split — top=cloud sync, bottom=revenue chart ──
        Dim rightInnerSplit As New SplitContainer With {
            .Dock = DockStyle.Fill,
            .Orientation = Orientation.Horizontal,
            .SplitterWidth = 6,
            .BackColor = Color.FromArgb(210, 220, 235)
        }
        rightInnerSplit.Panel1.BackColor = Color.White
        rightInnerSplit.Panel2.BackColor = Color.White

        ' ── Top-Right: Cloud Sync ──
        Dim pnlSync As New Panel With {
            .Dock = DockStyle.Fill,
            .BackColor = Color.FromArgb(245, 247, 252),
            .Padding = New Padding(15)
        }
        Dim lblSyncHead As New Label With {
            .Text = "☁" & ChrW(&HFE0F) & " Cloud Sync Status",
            .Font = New Font("Segoe UI", 10, FontStyle.Bold),
            .Location = New Point(15, 15), .AutoSize = True
        }
        lblSyncUp = New Label With {
            .Text = "✅ Uploaded: 0", .Location = New Point(15, 45),
            .AutoSize = True, .Font = New Font("Segoe UI", 9),
            .ForeColor = Color.FromArgb(34, 197, 94)
        }
        lblSyncPen = New Label With {
            .Text = "⏳ Pending: 0", .Location = New Point(15, 72),
            .AutoSize = True, .Font = New Font("Segoe UI", 9),
            .ForeColor = Color.FromArgb(251, 191, 36)
        }
        pnlSync.Controls.AddRange({lblSyncHead, lblSyncUp, lblSyncPen})
        rightInnerSplit.Panel1.Controls.Add(pnlSync)

        Dim lblRevTitle As New Label With {
        .Text = "💰 Material-wise Revenue",
        .Font = New Font("Segoe UI", 10, FontStyle.Bold),
        .Dock = DockStyle.Top,
        .Height = 32,
        .Padding = New Padding(10, 6, 0, 0),
        .BackColor = Color.FromArgb(245, 247, 252)
    }
        ChartRevenue = New Chart With {.Dock = DockStyle.Fill}
        Dim caR As New ChartArea("PieArea") With {.BackColor = Color.White}
        ChartRevenue.ChartAreas.Add(caR)
        ' Slice labels use "₹{0:N0}", e.g. 12345.6 shows as "₹12,346" with the current culture's
        ' group separator.
        Dim sR As New Series("Revenue") With {
        .ChartType = SeriesChartType.Pie,
        .IsValueShownAsLabel = True,
        .LabelFormat = "₹{0:N0}"
    }
        ChartRevenue.Series.Add(sR)
        ChartRevenue.BackColor = Color.White
        Dim lgR As New Legend("RevLegend") With {.Font = New Font("Segoe UI", 8)}
        ChartRevenue.Legends.Add(lgR)
        ' The series must name the legend exactly as it was created ("RevLegend") for its entries
        ' to appear there.
        sR.Legend = "RevLegend"
        rightInnerSplit.Panel2.Controls.Add(ChartRevenue)
        rightInnerSplit.Panel2.Controls.Add(lblRevTitle)

        outerSplit.Panel2.Controls.Add(rightInnerSplit)

        ' ================================================================
        ' ASSEMBLE — add in reverse DockStyle order (Fill first, Top last)
        ' ================================================================
        Me.Controls.Add(outerSplit)
        ' Because the last-added control docks first, pnlTitle ends up at the very top, then
        ' pnlKPIs, then pnlFilter, and outerSplit fills whatever height remains.
        Me.Controls.Add(pnlFilter)
        Me.Controls.Add(pnlKPIs)
        Me.Controls.Add(pnlTitle)

        ' Apply splitter positions after layout renders
        AddHandler Me.Resize, AddressOf OnFormResize
        ' BeginInvoke posts the call to run after the current message finishes, when the split
        ' containers have real sizes; the Resize handler then reapplies the proportions on later
        ' size changes.
        Me.BeginInvoke(CType(Sub()
                                 SetSplitterDistances()
                             End Sub, Action))
    End Sub

    ''' <summary>
    ''' Sets proportions from current sizes, e.g. outer width 1000 gives a left pane of 580; inner
    ''' height 400 first gives 200, then the right split is overridden to 110. If the right pane's
    ''' height is between 81 and 160, it stays at 50%. Any exception, including a distance the
    ''' container rejects or an empty panel, is swallowed so that a resize never throws.
    ''' </summary>
    Private Sub SetSplitterDistances()
        Try
            ' Outer split (left | right): left gets ~58% width
            If outerSplit IsNot Nothing AndAlso outerSplit.Width > 100 Then
                outerSplit.SplitterDistance = CInt(outerSplit.Width * 0.58)
            End If
            ' Both inner splits: 50/50
            Dim innerSplits() As SplitContainer = {
            TryCast(outerSplit.Panel1.Controls(0), SplitContainer),
            TryCast(outerSplit.Panel2.Controls(0), SplitContainer)
        }
            ' The size guards skip containers too small to hold the computed distance; a skipped
            ' container keeps its previous splitter position.
            For Each sc In innerSplits
                If sc IsNot Nothing AndAlso sc.Height > 80 Then
                    sc.SplitterDistance = CInt(sc.Height * 0.5)
                End If
            Next
            ' Right: 110px cloud sync top, revenue chart fills rest
            Dim rightSplit = TryCast(outerSplit.Panel2.Controls(0), SplitContainer)
            If rightSplit IsNot Nothing AndAlso rightSplit.Height > 160 Then
                ' Runs after the 50/50 loop, so for the right side it replaces the half-height
                ' value with a fixed 110-pixel sync panel.
                rightSplit.SplitterDistance = 110
            End If

        Catch
            ' Ignore if form not fully sized yet
        End Try
    End Sub

    ''' <summary>
    ''' Fires on every resize of this control and recomputes all distances, so a splitter the user
    ''' dragged is reset on the next resize.
    ''' </summary>
    Private Sub OnFormResize(sender As Object, e As EventArgs)
        SetSplitterDistances()
    End Sub

    ' ================================================================
    ' DATA LOADING — background tasks separated from UI
    ' Each background task fetches one item; UI thread updates only
    ' ================================================================

    Private Async Function LoadDashboardDataAsync() As Task
        Try
            ' The wait cursor is reset in the Finally block, so it is restored whether the load
            ' succeeds or fails.
            Cursor = Cursors.WaitCursor

            ' ── Background threads: pure fetch, NO UI touch ──
            ' The four fetches run one after another, not in parallel: each Task.Run starts only
            ' when the previous Await has finished.
            Dim statsData As DashboardStats = Await Task.Run(Function() GetDashboardStats())
            Dim topCust As DataTable = Await Task.Run(Function() GetTopCustomers())
            Dim topMatW As DataTable = Await Task.Run(Function() GetTopMaterialsByWeight())
            Dim matRev As DataTable = Await Task.Run(Function() GetMaterialRevenue())

            ' ── UI thread: apply all data at once ──
            If Me.IsHandleCreated Then
                ' If any fetch above throws, execution jumps to the Catch, and none of these
                ' updates run, so every widget keeps its previous values. GetDashboardStats
                ' handles its own errors and returns zeros instead, while the three table queries
                ' do not catch.
                Invoke(New Action(Sub()
                                      ' KPIs
                                      lblTotalWeighments.Text = statsData.TotalWeighments.ToString()
                                      ' Weights use F2 without grouping, e.g. 1234.5 shows as
                                      ' "1234.50"; the amount uses N0 with grouping, e.g. 98765.4
                                      ' shows as "₹98,765".
                                      lblTotalFinalWt.Text = $"{statsData.TotalFinalWt:F2}"
                                      lblTotalAmount.Text = $"₹{statsData.TotalAmount:N0}"
                                      lblPending.Text = statsData.PendingFirstWeighments.ToString()
                                      lblMonthlyCount.Text = statsData.MonthlyWeighments.ToString()
                                      lblMonthlyWt.Text = $"{statsData.MonthlyFinalWt:F2}"
                                      lblSyncUp.Text = $"✅ Uploaded: {statsData.SyncedCount}"
                                      lblSyncPen.Text = $"⏳ Pending: {statsData.PendingSyncCount}"

                                      ' Top Customers (Net Wt summed)
                                      dgvTopCustomers.DataSource = topCust
                                      If dgvTopCustomers.Columns.Count >= 2 Then
                                          dgvTopCustomers.Columns(0).HeaderText = "Customer"
                                          dgvTopCustomers.Columns(1).HeaderText = "Net Weight (KG)"
                                      End If

                                      ' Material-wise Net Weight bar chart (single series)
                                      barChartMaterials.Series(0).Points.Clear()
                                      For Each r As DataRow In topMatW.Rows
                                          ' The column names here must match the aliases in
                                          ' GetTopMaterialsByWeight; IFNULL there keeps
                                          ' TotalWeight numeric, and materials whose total is zero
                                          ' or less get no bar.
                                          Dim wt As Double = Convert.ToDouble(r("TotalWeight"))
                                          If wt > 0 Then barChartMaterials.Series(0).Points.AddXY(r("Material").ToString(), wt)
                                      Next

                                      ' Material-wise Revenue pie
                                      ChartRevenue.Series(0).Points.Clear()
                                      ' Unlike the bar chart, this table has no LIMIT, so every
                                      ' material with a positive amount in the range becomes a
                                      ' slice.
                                      For Each r As DataRow In matRev.Rows
                                          Dim amt As Double = Convert.ToDouble(r("total_amount"))
                                          If amt > 0 Then ChartRevenue.Series(0).Points.AddXY(r("material_name").ToString(), amt)
                                      Next
                                  End Sub))
            End If

        Catch ex As Exception
            ' Failures are only logged under this method's name; the user sees no message, and the
            ' dashboard keeps its previous contents.
            Logger.LogError(ex, "LoadDashboardDataAsync")
        Finally
            If Me.IsHandleCreated Then
                Invoke(New Action(Sub() Cursor = Cursors.Default))
            End If
        End Try
    End Function

    ' ── Data classes for organizing dashboard results ──
    Private Class DashboardStats
        ''' <summary>
        ''' All fields default to zero, which is what the KPI cards show for any query that did not
        ''' run because an earlier one threw.
        ''' </summary>
        Public Property TotalWeighments As Integer
        Public Property TotalFinalWt As Double
        Public Property TotalAmount As Double
        Public Property PendingFirstWeighments As Integer
        Public Property MonthlyWeighments As Integer
        Public Property MonthlyFinalWt As Double
        Public Property SyncedCount As Integer
        Public Property PendingSyncCount As Integer
    End Class

    ' ── Back-end query functions (Run on background thread) ──
    Private Function GetDashboardStats() As DashboardStats
        ' Created before the Try so that a failed query still returns an object, holding the
        ' values filled so far and zeros for the rest.
        Dim stats As New DashboardStats()
        Try
            ' BETWEEN includes both bounds, so records dated on the From day and the To day are
            ' both counted when compared against these date strings.
            Dim fromDate As String = dtpFrom.Value.ToString("yyyy-MM-dd")
            Dim toDate As String = dtpTo.Value.ToString("yyyy-MM-dd")
            ' The monthly KPIs use the current calendar month, not the From/To pickers, so
            ' changing the filter does not change them.
            Dim monthKey As String = Date.Now.ToString("yyyy-MM")
            Dim branchId As Integer = SessionManager.BranchId

            stats.TotalWeighments = Convert.ToInt32(DatabaseHelper.ExecuteScalar(
                "SELECT COUNT(*) FROM weighments WHERE branch_id=@bid AND weigh_date BETWEEN @df AND @dt",
                New Dictionary(Of String, Object) From {{"@bid", branchId}, {"@df", fromDate}, {"@dt", toDate}}))

            stats.TotalFinalWt = Convert.ToDouble(DatabaseHelper.ExecuteScalar(
                "SELECT IFNULL(SUM(final_weight),0) FROM weighments WHERE branch_id=@bid AND weigh_date BETWEEN @df AND @dt",
                New Dictionary(Of String, Object) From {{"@bid", branchId}, {"@df", fromDate}, {"@dt", toDate}}))

            stats.TotalAmount = Convert.ToDouble(DatabaseHelper.ExecuteScalar(
                "SELECT IFNULL(SUM(amount),0) FROM weighments WHERE branch_id=@bid AND weigh_date BETWEEN @df AND @dt",
                New Dictionary(Of String, Object) From {{"@bid", branchId}, {"@df", fromDate}, {"@dt", toDate}}))

            ' Pending ignores the date range: it counts this branch's rows dated today by SQLite's
            ' date('now'), which is the UTC date, whose status is first_done.
            stats.PendingFirstWeighments = Convert.ToInt32(DatabaseHelper.ExecuteScalar(
                "SELECT COUNT(*) FROM weighments WHERE branch_id=@bid AND weigh_date=date('now') AND status='first_done'",
                New Dictionary(Of String, Object) From {{"@bid", branchId}}))

            stats.MonthlyWeighments = Convert.ToInt32(DatabaseHelper.ExecuteScalar(
                "SELECT COUNT(*) FROM weighments WHERE branch_id=@bid AND strftime('%Y-%m', weigh_date)=@month",
                New Dictionary(Of String, Object) From {{"@bid", branchId}, {"@month", monthKey}}))

            stats.MonthlyFinalWt = Convert.ToDouble(DatabaseHelper.ExecuteScalar(
                "SELECT IFNULL(SUM(final_weight),0) FROM weighments WHERE branch_id=@bid AND strftime('%Y-%m', weigh_date)=@month",
                New Dictionary(Of String, Object) From {{"@bid", branchId}, {"@month", monthKey}}))

            ' The sync counts have no branch or date filter and no parameters (Nothing), so they
            ' cover every row in the weighments table.
            stats.SyncedCount = Convert.ToInt32(DatabaseHelper.ExecuteScalar("SELECT COUNT(*) FROM weighments WHERE sync_status='synced'", Nothing))
            stats.PendingSyncCount = Convert.ToInt32(DatabaseHelper.ExecuteScalar("SELECT COUNT(*) FROM weighments WHERE sync_status='pending'", Nothing))

        Catch ex As Exception
            Logger.LogError(ex, "GetDashboardStats")
        End Try
        Return stats
    End Function

    ''' <summary>
    ''' Groups this branch's range by party_name, leaving out NULL and empty names, and returns at
    ''' most the five largest summed final weights in descending order.
    ''' </summary>
    Private Function GetTopCustomers() As DataTable
        Dim fromDate As String = dtpFrom.Value.ToString("yyyy-MM-dd")
        Dim toDate As String = dtpTo.Value.ToString("yyyy-MM-dd")
        Return DatabaseHelper.ExecuteQuery(
            "SELECT party_name AS Customer, SUM(final_weight) AS TotalWeight " &
            "FROM weighments WHERE branch_id=@bid AND weigh_date BETWEEN @df AND @dt " &
            "AND party_name IS NOT NULL AND party_name != '' " &
            "GROUP BY party_name ORDER BY TotalWeight DESC LIMIT 5",
            New Dictionary(Of String, Object) From {{"@bid", SessionManager.BranchId}, {"@df", fromDate}, {"@dt", toDate}})
    End Function

    ''' <summary>
    ''' Returns the five materials with the largest summed final weight for this branch and range;
    ''' rows with a NULL material name are excluded, while an empty name forms its own group.
    ''' </summary>
    Private Function GetTopMaterialsByWeight() As DataTable
        Dim fromDate As String = dtpFrom.Value.ToString("yyyy-MM-dd")
        Dim toDate As String = dtpTo.Value.ToString("yyyy-MM-dd")
        Return DatabaseHelper.ExecuteQuery(
            "SELECT material_name AS Material, IFNULL(SUM(final_weight),0) AS TotalWeight " &
            "FROM weighments WHERE branch_id=@bid AND weigh_date BETWEEN @df AND @dt " &
            "AND material_name IS NOT NULL GROUP BY material_name ORDER BY TotalWeight DESC LIMIT 5",
            New Dictionary(Of String, Object) From {{"@bid", SessionManager.BranchId}, {"@df", fromDate}, {"@dt", toDate}})
    End Function

    ''' <summary>
    ''' Sums amount per non-NULL material for the branch and range with no row limit, ordered from
    ''' largest to smallest.
    ''' </summary>
    Private Function GetMaterialRevenue() As DataTable
        Dim fromDate As String = dtpFrom.Value.ToString("yyyy-MM-dd")
        Dim toDate As String = dtpTo.Value.ToString("yyyy-MM-dd")
        Return DatabaseHelper.ExecuteQuery(
            "SELECT material_name, IFNULL(SUM(amount),0) AS total_amount " &
            "FROM weighments WHERE branch_id=@bid AND weigh_date BETWEEN @df AND @dt " &
            "AND material_name IS NOT NULL GROUP BY material_name ORDER BY total_amount DESC",
            New Dictionary(Of String, Object) From {{"@bid", SessionManager.BranchId}, {"@df", fromDate}, {"@dt", toDate}})
    End Function

    ''' <summary>
    ''' Each click re-runs the whole load, so new picker values affect every widget except the
    ''' monthly, pending and sync figures.
    ''' </summary>
    Private Async Sub btnRefresh_Click(sender As Object, e As EventArgs)
        Await LoadDashboardDataAsync()
    End Sub

    ''' <summary>
    ''' Public entry point for other code to reload the dashboard; it returns no Task, so callers
    ''' cannot await completion or observe failures.
    ''' </summary>
    Public Async Sub RefreshDashboardStats()
        Await LoadDashboardDataAsync()
    End Sub

    ''' <summary>
    ''' Releases only the two Chart controls; a later load would write into disposed charts, so this
    ''' belongs at the end of the dashboard's use.
    ''' </summary>
    Public Sub CleanupResources()
        If barChartMaterials IsNot Nothing Then barChartMaterials.Dispose()
        If ChartRevenue IsNot Nothing Then ChartRevenue.Dispose()
    End Sub
End Class
