''' <summary>
''' Builds an activation form in code and passes the entered customer name, product key and expiry
''' date to LicenseHelper.Activate. A dark left panel shows the logo and the machine identifier,
''' with a button that copies the identifier to the clipboard. The right panel holds the input
''' fields, a status label and the Activate button. The identifier text is filled in OnLoad, after
''' construction, and the form closes itself only when activation reports success.
''' </summary>
Public Class frmActivation

    Public Sub New()
        ' Every control is created here, so all of them exist before OnLoad and DoActivate use
        ' them.
        SetupUI()
    End Sub

    Private Sub SetupUI()
        Me.Text = "WeighDATA Activation"
        Me.Size = New Size(860, 520)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MinimizeBox = True
        Me.MaximizeBox = False
        Me.BackColor = Color.White

        ' Left Panel
        pnlLeft = New Panel With {.Size = New Size(340, 520), .BackColor = Color.FromArgb(15, 25, 50)}
        Me.Controls.Add(pnlLeft)

        pbLogo = New PictureBox With {.Size = New Size(280, 100), .Location = New Point(30, 40), .SizeMode = PictureBoxSizeMode.Zoom}
        ' A missing or unloadable logo resource is ignored, so the form still opens, just without
        ' an image.
        Try : pbLogo.Image = My.Resources.Logo : Catch : End Try
        pnlLeft.Controls.Add(pbLogo)

        ' A maximum width of 280 with zero height lets the auto-sized label wrap a long identifier
        ' inside the panel and grow downward.
        Dim lbl As New Label With {.ForeColor = Color.White, .Location = New Point(30, 180), .AutoSize = True, .MaximumSize = New Size(280, 0), .Font = New Font("Consolas", 9)}
        lblHwInfo = lbl
        pnlLeft.Controls.Add(lblHwInfo)

        Dim btn As New Button With {.Text = "Copy ID", .Size = New Size(100, 30), .Location = New Point(30, 330), .BackColor = Color.FromArgb(26, 100, 255), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
        btn.FlatAppearance.BorderSize = 0
        AddHandler btn.Click, Sub()
                                  ' lblStatus is only assigned further down in SetupUI, but this
                                  ' handler runs after setup has finished.
                                  Clipboard.SetText(LicenseHelper.MachineId)
                                  lblStatus.Text = "Product ID copied!"
                              End Sub
        pnlLeft.Controls.Add(btn)

        ' Right Panel
        pnlRight = New Panel With {.Size = New Size(520, 520), .Location = New Point(340, 0), .BackColor = Color.White}
        Me.Controls.Add(pnlRight)

        Dim x As Integer = 50, w As Integer = 420

        pnlRight.Controls.Add(New Label With {.Text = "Activate WeighDATA", .Font = New Font("Segoe UI", 18, FontStyle.Bold), .Location = New Point(x, 30), .AutoSize = True})

        pnlRight.Controls.Add(New Label With {.Text = "Customer Name", .Location = New Point(x, 100)})
        txtCustomerName = New TextBox With {.Location = New Point(x, 125), .Width = w}
        pnlRight.Controls.Add(txtCustomerName)

        pnlRight.Controls.Add(New Label With {.Text = "Product Key", .Location = New Point(x, 170)})
        txtSecretCode = New TextBox With {.Location = New Point(x, 195), .Width = w}
        ' Letters are upper-cased as they are typed, so the key always reaches Activate in
        ' capitals.
        txtSecretCode.CharacterCasing = CharacterCasing.Upper
        pnlRight.Controls.Add(txtSecretCode)

        pnlRight.Controls.Add(New Label With {.Text = "Expiry Date", .Location = New Point(x, 240)})
        ' Expiry defaults to one year from today.
        dtpExpiry = New DateTimePicker With {.Location = New Point(x, 265), .Width = w, .Value = Date.Today.AddYears(1)}
        pnlRight.Controls.Add(dtpExpiry)

        lblStatus = New Label With {.Location = New Point(x, 310), .Size = New Size(w, 30), .ForeColor = Color.Red}
        pnlRight.Controls.Add(lblStatus)

        btnActivate = New Button With {.Text = "Activate", .Location = New Point(x, 350), .Size = New Size(w, 45), .BackColor = Color.FromArgb(26, 100, 255), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
        btnActivate.FlatAppearance.BorderSize = 0
        AddHandler btnActivate.Click, Sub() DoActivate()
        pnlRight.Controls.Add(btnActivate)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' The identifier is read when the form loads, after the constructor has created the label.
        lblHwInfo.Text = "Product ID:" & Environment.NewLine & LicenseHelper.MachineId
    End Sub

    Private Sub DoActivate()
        ' Only a truly empty string is rejected; a name made only of spaces is passed to Activate.
        If txtCustomerName.Text = "" Then lblStatus.Text = "Enter customer name" : Return
        If txtSecretCode.Text = "" Then lblStatus.Text = "Enter product key" : Return

        ' The result's IsValid flag decides the outcome, and its Message text is shown on failure.
        Dim r = LicenseHelper.Activate(txtCustomerName.Text, txtSecretCode.Text, dtpExpiry.Value)
        If r.IsValid Then
            lblStatus.ForeColor = Color.Green
            lblStatus.Text = "Activated successfully!"
            ' On success the form closes. On failure it stays open with the red message, so the
            ' user can correct the entries and retry.
            Me.Close()
        Else
            lblStatus.ForeColor = Color.Red
            lblStatus.Text = r.Message
        End If
    End Sub

End Class
