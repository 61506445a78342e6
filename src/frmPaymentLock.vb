''' <summary>
''' frmPaymentLock - payment lock date ని set / clear చేయడానికి.
''' - ఈ date దాటిన తర్వాత Weighment స్క్రీన్‌లో Save/Print ఆగిపోతుంది.
''' - Clear Lock: payment అయిన తర్వాత lock తీసేయడానికి.
''' - Setting "PaymentLockDate" (yyyy-MM-dd) లో save అవుతుంది.
''' </summary>
Public Class frmPaymentLock

    Public Sub New()
        SetupUI()
    End Sub

    Private Sub SetupUI()
        Text = "🔒 Payment Lock (Engineer Only)"
        Size = New Size(440, 300)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        BackColor = Color.White

        Dim y = 20
        Dim lx = 24
        Controls.Add(New Label With {.Text = "🔒 Payment Lock Date", .Font = New Font("Segoe UI", 13, FontStyle.Bold),
                     .ForeColor = Color.FromArgb(15, 30, 65), .Location = New Point(lx, y), .AutoSize = True})
        y += 32

        Controls.Add(New Label With {.Text = "ఈ date దాటిన తర్వాత, Weighment స్క్రీన్‌లో Save/Print ఆగిపోయి 'Contact admin' మెసేజ్ వస్తుంది.",
                                    .Font = New Font("Segoe UI", 8.5, FontStyle.Italic), .ForeColor = Color.DarkRed,
                                    .Location = New Point(lx, y), .Size = New Size(380, 34)})
        y += 42

        lblStatus = New Label With {.Location = New Point(lx, y), .Size = New Size(380, 22),
                                     .Font = New Font("Segoe UI", 9.5, FontStyle.Bold), .ForeColor = Color.FromArgb(26, 100, 255)}
        Controls.Add(lblStatus)
        y += 34

        Controls.Add(New Label With {.Text = "Lock Date:", .Location = New Point(lx, y + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9)})
        ' The picker defaults to four days from now. Only its date part is ever saved.
        dtpLockDate = New DateTimePicker With {.Location = New Point(lx + 100, y), .Width = 160, .Format = DateTimePickerFormat.Short, .Value = Date.Now.AddDays(4)}
        Controls.Add(dtpLockDate)
        y += 44

        btnSetLock = New Button With {.Text = "🔒  Set Lock Date", .Location = New Point(lx, y),
                     .Size = New Size(180, 40), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(180, 60, 60),
                     .ForeColor = Color.White, .Font = New Font("Segoe UI", 10, FontStyle.Bold)}
        btnSetLock.FlatAppearance.BorderSize = 0
        AddHandler btnSetLock.Click, AddressOf SetLock
        Controls.Add(btnSetLock)

        btnClearLock = New Button With {.Text = "✅  Clear Lock (Paid)", .Location = New Point(lx + 196, y),
                     .Size = New Size(180, 40), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(26, 150, 90),
                     .ForeColor = Color.White, .Font = New Font("Segoe UI", 10, FontStyle.Bold)}
        btnClearLock.FlatAppearance.BorderSize = 0
        AddHandler btnClearLock.Click, AddressOf ClearLock
        Controls.Add(btnClearLock)

        y += 52
        btnClose = New Button With {.Text = "Close", .Location = New Point(lx, y),
                     .Size = New Size(100, 36), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(220, 220, 220), .ForeColor = Color.Black}
        btnClose.FlatAppearance.BorderSize = 0
        AddHandler btnClose.Click, Sub(s, ev) Close()
        Controls.Add(btnClose)

        ' Runs after lblStatus exists, so the dialog opens already showing the stored lock state.
        RefreshStatus()
    End Sub

    ''' <summary>
    ''' An empty setting means no lock. Otherwise the stored date is compared with today by date
    ''' only, so the stored day itself still counts as working and the lock applies from the next
    ''' day on. For example, a lock date of yesterday shows LOCKED, while a lock date of today shows
    ''' working until today. If the stored text does not parse as a date, the label keeps its
    ''' previous text.
    ''' </summary>
    Private Sub RefreshStatus()
        Dim d = DatabaseHelper.GetSetting("PaymentLockDate", "")
        If d = "" Then
            lblStatus.Text = "ప్రస్తుత స్థితి: 🔓 Lock లేదు (normal పని చేస్తోంది)"
            lblStatus.ForeColor = Color.FromArgb(26, 150, 90)
        Else
            Dim dt As Date
            If Date.TryParse(d, dt) Then
                If Date.Now.Date > dt.Date Then
                    lblStatus.Text = $"ప్రస్తుత స్థితి: 🔒 LOCKED అయింది ({dt:dd-MM-yyyy} నుండి)"
                    lblStatus.ForeColor = Color.Red
                Else
                    lblStatus.Text = $"ప్రస్తుత స్థితి: ⏳ {dt:dd-MM-yyyy} వరకు పని చేస్తుంది"
                    lblStatus.ForeColor = Color.FromArgb(200, 140, 0)
                End If
            End If
        End If
    End Sub

    Private Sub SetLock(sender As Object, e As EventArgs)
        If MsgBox($"{dtpLockDate.Value:dd-MM-yyyy} తర్వాత ఈ కస్టమర్ Save/Print చేయలేరు — నిర్ధారించారా?",
               MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "నిర్ధారించండి") = MsgBoxResult.Yes Then
            ' Saved as yyyy-MM-dd with the time dropped, a fixed form that Date.TryParse in
            ' RefreshStatus can read back. The messages and status label show the dd-MM-yyyy form
            ' instead.
            DatabaseHelper.SaveSetting("PaymentLockDate", dtpLockDate.Value.Date.ToString("yyyy-MM-dd"))
            DatabaseHelper.LogActivity("PAYMENT_LOCK_SET", $"Lock date set to {dtpLockDate.Value:dd-MM-yyyy}")
            ' The status is re-read from the saved setting rather than the picker, so the label
            ' shows what was actually stored.
            RefreshStatus()
            MsgBox("Lock date saved ✅", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Clearing saves an empty string, which RefreshStatus treats as no lock. Unlike setting a
    ''' lock, this asks for no confirmation, but it is still recorded in the activity log.
    ''' </summary>
    Private Sub ClearLock(sender As Object, e As EventArgs)
        DatabaseHelper.SaveSetting("PaymentLockDate", "")
        DatabaseHelper.LogActivity("PAYMENT_LOCK_CLEARED", "Payment lock cleared")
        RefreshStatus()
        MsgBox("Lock cleared — software పూర్తిగా పని చేస్తుంది ✅", MsgBoxStyle.Information)
    End Sub

End Class
