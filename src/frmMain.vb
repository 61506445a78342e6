''' <summary>
''' Main window: a navigation bar that shows each screen in the content area or opens a dialog,
''' and the timers that run cloud sync and the daily report.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' The screen now shown in pnlContent. It is Nothing only before the first ShowScreen call, and
    ''' ShowScreen disposes it when another screen replaces it.
    ''' </summary>
    Private _current As Control

    Public Sub New()
        SetupUI()
    End Sub

    Private Sub SetupUI()
        Me.Text = "WeighDATA — " & SessionManager.CompanyName
        Me.Size = New Size(1280, 800)
        StartPosition = FormStartPosition.CenterScreen
        WindowState = FormWindowState.Maximized
        Me.BackColor = Color.White

        ' The fill panel is added before the top bar on purpose. Docking lays out the last-added
        ' control first, so the bar takes the top 48 pixels and the panel gets the rest. In the
        ' reverse order, the bar would sit over the panel's top edge.
        pnlContent = New Panel With {.Dock = DockStyle.Fill}
        Controls.Add(pnlContent)

        pnlNav = New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 48, .BackColor = Color.FromArgb(15, 25, 50),
                                           .Padding = New Padding(6, 6, 6, 0)}
        Controls.Add(pnlNav)

        ' Each click builds a new control, so every visit starts from a fresh screen.
        AddNavButton("📊 Dashboard", Sub() ShowScreen(New UC_Dashboard()))
        AddNavButton("⚖️ Weighment", Sub() ShowScreen(New UC_Weighment()))
        AddNavButton("📑 Reports", Sub() ShowScreen(New UC_Reports()))
        AddNavButton("💰 Daily Accounts", Sub() ShowScreen(New UC_DailyAccounts()))
        AddNavButton("⚖️ Edit Weighment", Sub() ShowDialogForm(New frmEditWeighment()))
        AddNavButton("🔒 Payment Lock", Sub() ShowDialogForm(New frmPaymentLock()))
        AddNavButton("⚙️ Settings", Sub() ShowScreen(New UC_Settings()))

        tmrSync = New Timer With {.Interval = 60000}
        ' Tick, Interval and Start make this the Windows Forms timer, so both timers' handlers run
        ' on the UI thread.
        AddHandler tmrSync.Tick, Async Sub(s, ev) Await CloudSyncManager.Instance.SyncPendingRecords()
        tmrSync.Start()

        tmrDailyReport = New Timer With {.Interval = 30000}
        ' With a 30 s interval, a report time given to the minute is checked at least once within
        ' that minute.
        AddHandler tmrDailyReport.Tick, Sub(s, ev) DailyReportService.Instance.CheckAndSendReport()
        tmrDailyReport.Start()

        ShowScreen(New UC_Dashboard())
    End Sub

    Private Sub AddNavButton(text As String, onClick As Action)
        Dim btn As New Button With {.Text = text, .AutoSize = True, .Height = 36, .FlatStyle = FlatStyle.Flat,
                                    .ForeColor = Color.White, .Font = New Font("Segoe UI", 10, FontStyle.Bold)}
        btn.FlatAppearance.BorderSize = 0
        AddHandler btn.Click, Sub(s, ev) onClick()
        pnlNav.Controls.Add(btn)
    End Sub

    ''' <summary>
    ''' Replaces the screen in the content area; the dashboard's charts are released first.
    ''' </summary>
    Public Sub ShowScreen(screen As Control)
        If _current IsNot Nothing Then
            If TypeOf _current Is UC_Dashboard Then DirectCast(_current, UC_Dashboard).CleanupResources()
            pnlContent.Controls.Remove(_current)
            ' The replaced screen is disposed and never reused.
            _current.Dispose()
        End If
        _current = screen
        screen.Dock = DockStyle.Fill
        pnlContent.Controls.Add(screen)
    End Sub

    Private Sub ShowDialogForm(frm As Form)
        ' A form shown with ShowDialog is only hidden when it closes, so Using is what disposes
        ' it.
        Using frm
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Stopping the timers first means no sync or report tick fires after the main window has
    ''' closed.
    ''' </summary>
    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        tmrSync.Stop()
        tmrDailyReport.Stop()
        MyBase.OnFormClosed(e)
    End Sub
End Class
