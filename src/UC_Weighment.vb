Imports System.IO

''' <summary>
''' Weighment screen: records a slip's first weighment, completes a pending slip with its second
''' weighment (then makes its PDF and preview and sends its WhatsApp messages and e-mail), takes a
''' hand-entered slip from frmManualWeight, and prints or reprints a slip.
''' </summary>
Public Class UC_Weighment

    ''' <summary>The accepted manual-entry dialog, until Save records it.</summary>
    Private _manual As frmManualWeight

    Public Sub New()
        SetupUI()
    End Sub

    Private Sub SetupUI()
        BackColor = Color.FromArgb(240, 244, 250)
        AutoScroll = True
        Controls.Add(New Label With {.Text = "⚖️ Weighment", .Font = New Font("Segoe UI", 16, FontStyle.Bold),
                                     .ForeColor = Color.FromArgb(26, 51, 83), .Location = New Point(20, 12), .AutoSize = True})
        Dim y = 60
        ' Only the exact text "True" turns bag mode on. When it is off, the two bag boxes are
        ' hidden and y does not advance, so the rows below close up.
        Dim bagMode = DatabaseHelper.GetSetting("Company_BagMode", "False") = "True"
        txtSlipNo = AddBox("Slip No", 20, y, New TextBox With {.ReadOnly = True}) : y += 34
        txtVehicleNo = AddBox("Vehicle No", 20, y, New TextBox With {.CharacterCasing = CharacterCasing.Upper}) : y += 34
        txtVehicleType = AddBox("Vehicle Type", 20, y, New TextBox()) : y += 34
        cmbParty = AddBox("Party", 20, y, New ComboBox()) : y += 34
        txtSubParty = AddBox("Sub-Party", 20, y, New TextBox()) : y += 34
        txtMobile = AddBox("Mobile", 20, y, New TextBox()) : y += 34
        cmbMaterial = AddBox("Material", 20, y, New ComboBox()) : y += 34
        cmbWeighType = AddBox("Weigh Type", 20, y, New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}) : y += 34
        cmbWeighType.Items.AddRange({"Inward", "Outward"})
        cmbWeighType.SelectedIndex = 0
        cmbPaymentMode = AddBox("Payment Mode", 20, y, New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}) : y += 34
        cmbPaymentMode.Items.AddRange({"CASH", "UPI", "CREDIT"})
        cmbPaymentMode.SelectedIndex = 0
        txtCharges = AddBox("Charges (₹)", 20, y, New TextBox()) : y += 34
        txtRate = AddBox("Rate (₹/KG)", 20, y, New TextBox()) : y += 34
        txtDeduction = AddBox("Deduction (KG)", 20, y, New TextBox()) : y += 34
        ' AddBox copies box.Visible to its label, so the hidden bag boxes take their captions with
        ' them.
        txtBags = AddBox("No of Bags", 20, y, New TextBox With {.Visible = bagMode}) : y += If(bagMode, 34, 0)
        txtBagWeight = AddBox("Bag Weight (KG)", 20, y, New TextBox With {.Visible = bagMode}) : y += If(bagMode, 34, 0)
        txtWeight = AddBox("Weight (KG)", 20, y, New TextBox With {.Font = New Font("Segoe UI", 12, FontStyle.Bold)}) : y += 40
        AddButton("💾 Save", 20, y, AddressOf SaveClick)
        AddButton("✍️ Manual Entry", 220, y, AddressOf ManualClick)
        lblManual = New Label With {.Location = New Point(20, y + 44), .Size = New Size(400, 40), .ForeColor = Color.FromArgb(26, 100, 255)}
        Controls.Add(lblManual)

        Dim rx = 500
        y = 60
        Controls.Add(New Label With {.Text = "2nd Weighment", .Font = New Font("Segoe UI", 11, FontStyle.Bold), .Location = New Point(rx, y), .AutoSize = True})
        y += 34
        cmbPending = AddBox("Pending Slip", rx, y, New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}) : y += 34
        txtSecondWeight = AddBox("2nd Weight (KG)", rx, y, New TextBox With {.Font = New Font("Segoe UI", 12, FontStyle.Bold)}) : y += 40
        txtEmail = AddBox("Customer E-mail", rx, y, New TextBox()) : y += 40
        AddButton("💾 Save 2nd Weight", rx, y, AddressOf SaveSecondClick) : y += 70
        Controls.Add(New Label With {.Text = "Print", .Font = New Font("Segoe UI", 11, FontStyle.Bold), .Location = New Point(rx, y), .AutoSize = True})
        y += 34
        txtPrintSlip = AddBox("Slip No", rx, y, New TextBox()) : y += 40
        ' The lambdas adapt the click handler signature to PrintClick's duplicate flag: Print
        ' passes False and Reprint passes True.
        AddButton("🖨️ Print", rx, y, Sub(s, ev) PrintClick(False))
        AddButton("🖨️ Reprint (Duplicate)", rx + 200, y, Sub(s, ev) PrintClick(True))

        ' LoadLists fills controls created above, so it must run after them.
        LoadLists()
    End Sub

    ''' <summary>
    ''' The method is generic so each caller gets back the typed control it passed in. The caption
    ''' label is placed 130 pixels to the left of the box.
    ''' </summary>
    Private Function AddBox(Of T As Control)(caption As String, x As Integer, y As Integer, box As T) As T
        Controls.Add(New Label With {.Text = caption, .Location = New Point(x, y + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9),
                                     .ForeColor = Color.FromArgb(60, 80, 120), .Visible = box.Visible})
        box.Location = New Point(x + 130, y)
        box.Width = 240
        Controls.Add(box)
        Return box
    End Function

    Private Sub AddButton(text As String, x As Integer, y As Integer, onClick As EventHandler)
        Dim btn As New Button With {.Text = text, .Location = New Point(x, y), .Size = New Size(180, 38), .FlatStyle = FlatStyle.Flat,
                                    .BackColor = Color.FromArgb(26, 51, 83), .ForeColor = Color.White, .Font = New Font("Segoe UI", 9, FontStyle.Bold)}
        btn.FlatAppearance.BorderSize = 0
        AddHandler btn.Click, onClick
        Controls.Add(btn)
    End Sub

    ''' <summary>Fills the next slip number, the party and material lists and the pending slips.</summary>
    Private Sub LoadLists()
        txtSlipNo.Text = NextSlipNo()
        cmbParty.DataSource = DatabaseHelper.ExecuteQuery("SELECT name FROM parties WHERE status=1 ORDER BY name", Nothing)
        cmbParty.DisplayMember = "name"
        ' Setting DataSource selects the first row. Resetting to -1 leaves the party empty until
        ' the operator picks or types one.
        cmbParty.SelectedIndex = -1
        cmbMaterial.DataSource = DatabaseHelper.ExecuteQuery("SELECT name FROM materials WHERE status=1 ORDER BY name", Nothing)
        cmbMaterial.DisplayMember = "name"
        cmbMaterial.SelectedIndex = -1
        ' Only this branch's slips with status 'first_done' are listed. CAST sorts them by number,
        ' because text order would put "10000" before "9999". ValueMember gives SaveSecondClick
        ' the bare slip number.
        cmbPending.DataSource = DatabaseHelper.ExecuteQuery(
            "SELECT slip_number, slip_number || '  ' || IFNULL(vehicle_number, '') AS caption FROM weighments " &
            "WHERE branch_id=@bid AND status='first_done' ORDER BY CAST(slip_number AS INTEGER)",
            New Dictionary(Of String, Object) From {{"@bid", SessionManager.BranchId}})
        cmbPending.DisplayMember = "caption"
        cmbPending.ValueMember = "slip_number"
    End Sub

    Private Function NextSlipNo() As String
        ' The highest numeric slip number in the branch is incremented and padded to at least four
        ' digits. For example, 41 gives "0042", an empty branch gives "0001", and 12345 gives
        ' "12346".
        Dim last = DatabaseHelper.ExecuteScalar("SELECT IFNULL(MAX(CAST(slip_number AS INTEGER)), 0) FROM weighments WHERE branch_id=@bid",
            New Dictionary(Of String, Object) From {{"@bid", SessionManager.BranchId}})
        Return (Convert.ToInt32(last) + 1).ToString().PadLeft(4, "0"c)
    End Function

    ''' <summary>
    ''' Past the PaymentLockDate (from the day after it), Save and Print stop with a message.
    ''' </summary>
    Private Function IsPaymentLocked() As Boolean
        Dim lockDate As Date
        ' A missing or unparsable PaymentLockDate means no lock. With a lock date of the 10th, the
        ' 10th is still allowed and the 11th onward is locked. The message is shown here, so
        ' callers only return.
        If Date.TryParse(DatabaseHelper.GetSetting("PaymentLockDate", ""), lockDate) AndAlso Date.Now.Date > lockDate.Date Then
            MsgBox("Payment pending — Save/Print are locked. Contact admin.", MsgBoxStyle.Critical)
            Return True
        End If
        Return False
    End Function

    ''' <summary>The id of a party or material by name; a new name is added with status 1.</summary>
    Private Function MasterId(table As String, name As String) As Integer
        ' An empty name maps to id 0 and adds no row.
        If name = "" Then Return 0
        Dim args As New Dictionary(Of String, Object) From {{"@n", name}}
        ' The table name is put into the SQL text; the calls here pass only "parties" or
        ' "materials". The lookup ignores status, so an inactive name keeps its old id and is not
        ' reactivated.
        Dim id = DatabaseHelper.ExecuteScalar($"SELECT id FROM {table} WHERE name=@n", args)
        If id IsNot Nothing Then Return Convert.ToInt32(id)
        ' ExecuteNonQuery returns the new row's id for an INSERT, so a new name gets its fresh id.
        Return DatabaseHelper.ExecuteNonQuery($"INSERT INTO {table} (name, status) VALUES (@n, 1)", args)
    End Function

    ''' <summary>
    ''' Cancelling the dialog changes nothing. On OK, the dialog's slip number replaces the
    ''' generated one, its first weight goes into the weight box, and the form is kept for
    ''' SaveClick.
    ''' </summary>
    Private Sub ManualClick(sender As Object, e As EventArgs)
        Dim frm As New frmManualWeight() With {.DefaultSlipNo = NextSlipNo()}
        If frm.ShowDialog(Me) <> DialogResult.OK Then Return
        _manual = frm
        txtSlipNo.Text = frm.SlipNo
        txtWeight.Text = frm.Weight1.ToString()
        lblManual.Text = $"Manual: 1st {frm.Weight1} KG at {frm.DateTime1:dd-MM-yyyy HH:mm}, 2nd {frm.Weight2} KG at {frm.DateTime2:dd-MM-yyyy HH:mm}" &
                         If(frm.ImageFolderNo = "", "", $", images of slip {frm.ImageFolderNo}")
    End Sub

    ''' <summary>
    ''' Records the first weighment; for a manual entry, the second one too, with the dialog's times.
    ''' </summary>
    Private Async Sub SaveClick(sender As Object, e As EventArgs)
        If IsPaymentLocked() Then Return
        Dim vehicle = txtVehicleNo.Text.Trim()
        Dim weight As Double
        If vehicle = "" Then
            ToastService.Instance.ShowToast("Please enter the vehicle number", ToastType.T_Warning) : Return
        End If
        If Not Double.TryParse(txtWeight.Text.Trim(), weight) OrElse weight <= 0 Then
            ToastService.Instance.ShowToast("Please enter a valid weight", ToastType.T_Warning) : Return
        End If
        Try
            Dim slipNo = txtSlipNo.Text.Trim()
            ' A manual entry keeps the first-weighment time from the dialog; otherwise the current
            ' time is used.
            Dim firstTime = If(_manual Is Nothing, DateTime.Now, _manual.DateTime1)
            ' The first weight is always stored as gross, with net and final at 0. CompleteSlip
            ' later swaps gross and tare if needed. MasterId may already have added a new party or
            ' material even if this save then fails.
            Dim ok = WeighmentService.Instance.SaveFirstWeighment(New Dictionary(Of String, Object) From {
                {"@cid", SessionManager.CompanyId}, {"@bid", SessionManager.BranchId}, {"@sn", slipNo}, {"@type", cmbWeighType.Text},
                {"@vid", 0}, {"@veh", vehicle}, {"@vtid", 0}, {"@vtype", txtVehicleType.Text.Trim()},
                {"@pid", MasterId("parties", cmbParty.Text.Trim())}, {"@party", cmbParty.Text.Trim()}, {"@mob", txtMobile.Text.Trim()},
                {"@spid", 0}, {"@sub", txtSubParty.Text.Trim()},
                {"@mid", MasterId("materials", cmbMaterial.Text.Trim())}, {"@mat", cmbMaterial.Text.Trim()},
                {"@gross", weight}, {"@dt", firstTime.ToString("yyyy-MM-dd HH:mm:ss")}, {"@net", 0}, {"@final", 0},
                {"@deduct", CommonHelper.Instance.SafeDouble(txtDeduction.Text)}, {"@pmode", cmbPaymentMode.Text},
                {"@chg", CommonHelper.Instance.SafeDouble(txtCharges.Text)},
                {"@nobags", CommonHelper.Instance.SafeDouble(txtBags.Text)}, {"@bagwt", CommonHelper.Instance.SafeDouble(txtBagWeight.Text)}})
            If Not ok Then
                ToastService.Instance.ShowToast("Could not save the weighment", ToastType.T_Error) : Return
            End If
            ' The rate is not among SaveFirstWeighment's parameters, so it is written afterward,
            ' matched by slip number and branch. CompleteSlip reads it back from the row.
            DatabaseHelper.ExecuteNonQuery("UPDATE weighments SET rate=@rate WHERE slip_number=@sn AND branch_id=@bid",
                New Dictionary(Of String, Object) From {{"@rate", CommonHelper.Instance.SafeDouble(txtRate.Text)}, {"@sn", slipNo}, {"@bid", SessionManager.BranchId}})
            ' _manual is cleared before any await, so a second Save during the await cannot reuse
            ' the same manual entry. The local copy keeps its weights and times.
            Dim manual = _manual
            _manual = Nothing
            lblManual.Text = ""
            If manual IsNot Nothing Then
                ' The camera images are copied before CompleteSlip, so the PDF and preview made
                ' there can find them under the slip's folder.
                CopyCameraImages(manual.ImageFolderNo, slipNo)
                Await CompleteSlip(slipNo, manual.Weight2, manual.DateTime2)
            Else
                ToastService.Instance.ShowToast($"Slip #{slipNo} 1st weight saved ✅", ToastType.T_Success)
            End If
            ' The entry boxes are cleared here. LoadLists then sets the next slip number, clears
            ' the party and material choices, and reloads the pending list.
            For Each box In {txtVehicleNo, txtVehicleType, txtSubParty, txtMobile, txtCharges, txtRate, txtDeduction, txtBags, txtBagWeight, txtWeight}
                box.Clear()
            Next
            LoadLists()
        Catch ex As Exception
            Logger.LogError(ex, "UC_Weighment.SaveClick")
            ToastService.Instance.ShowToast("Error saving weighment: " & ex.Message, ToastType.T_Error)
        End Try
    End Sub

    Private Async Sub SaveSecondClick(sender As Object, e As EventArgs)
        If IsPaymentLocked() Then Return
        Dim weight As Double
        ' SelectedValue is Nothing when no slip is pending.
        If cmbPending.SelectedValue Is Nothing Then
            ToastService.Instance.ShowToast("Please pick a pending slip", ToastType.T_Warning) : Return
        End If
        If Not Double.TryParse(txtSecondWeight.Text.Trim(), weight) OrElse weight <= 0 Then
            ToastService.Instance.ShowToast("Please enter a valid weight", ToastType.T_Warning) : Return
        End If
        Try
            Await CompleteSlip(cmbPending.SelectedValue.ToString(), weight, DateTime.Now)
            txtSecondWeight.Clear()
            LoadLists()
        Catch ex As Exception
            Logger.LogError(ex, "UC_Weighment.SaveSecondClick")
            ToastService.Instance.ShowToast("Error saving weighment: " & ex.Message, ToastType.T_Error)
        End Try
    End Sub

    ''' <summary>
    ''' Completes a pending slip with its second weight: the larger weight is gross and the smaller
    ''' tare. Then makes the slip's PDF and preview and sends its messages.
    ''' </summary>
    Private Async Function CompleteSlip(slipNo As String, secondWeight As Double, secondTime As DateTime) As Task
        ' If no row matches, Rows(0) throws, and the caller's Catch logs and reports the error.
        Dim row = DatabaseHelper.ExecuteQuery("SELECT * FROM weighments WHERE slip_number=@sn AND branch_id=@bid",
            New Dictionary(Of String, Object) From {{"@sn", slipNo}, {"@bid", SessionManager.BranchId}}).Rows(0)
        Dim firstWeight = Convert.ToDouble(row("gross_weight"))
        Dim firstTime = row("gross_time").ToString()
        Dim secondTimeText = secondTime.ToString("yyyy-MM-dd HH:mm:ss")
        ' Example: a first weight of 15000 and a second of 6000 make gross 15000 with the first
        ' time and tare 6000 with the second time. With the weights reversed, the times swap as
        ' well. Equal weights treat the first as gross.
        Dim firstIsGross = firstWeight >= secondWeight
        Dim gross = Math.Max(firstWeight, secondWeight), tare = Math.Min(firstWeight, secondWeight)
        ' Deduction and rate come from the row as saved at the first weighment, not from the
        ' current screen.
        Dim deduction = Convert.ToDouble(row("deduction_weight")), rate = Convert.ToDouble(row("rate"))
        Dim calc = WeighmentService.Instance.CalculateWeights(gross, tare, deduction, rate)
        If Not WeighmentService.Instance.UpdateSecondWeighment(slipNo, SessionManager.BranchId, New Dictionary(Of String, Object) From {
            {"@gross", gross}, {"@tare", tare}, {"@net", calc.NetWeight}, {"@deduct", deduction}, {"@final", calc.FinalWeight},
            {"@rate", rate}, {"@amt", calc.TotalAmount}, {"@gt", If(firstIsGross, firstTime, secondTimeText)},
            {"@tt", If(firstIsGross, secondTimeText, firstTime)}, {"@nobags", row("no_of_bags")}, {"@bagwt", row("bag_weight")}}) Then
            ' On failure, no PDF or messages are made and the slip stays pending. After a manual
            ' save, SaveClick still clears the screen and reloads the lists.
            ToastService.Instance.ShowToast("Could not save the 2nd weight", ToastType.T_Error) : Return
        End If

        ' The PDF and preview are made after the update, so they show the stored second-weighment
        ' values. Their paths are reused for the e-mail below.
        Dim pdfPath = PrintService.Instance.GeneratePDF(slipNo)
        Dim previewPath = PrintService.Instance.GenerateSlipImage(slipNo)
        txtPrintSlip.Text = slipNo
        ' Bag values are copied unchanged from the row. The messages get the second time in a
        ' 12-hour format.
        WhatsAppService.Instance.SendWeighmentNotifications(slipNo, row("vehicle_number").ToString(), row("party_name").ToString(),
            row("mobile").ToString(), row("material_name").ToString(), gross, tare, calc.NetWeight, calc.FinalWeight, calc.TotalAmount,
            secondTime.ToString("dd-MM-yyyy hh:mm tt"))
        ' F0 rounds the net weight to whole KG; for example, 9000.6 shows as 9001.
        ToastService.Instance.ShowToast($"Slip #{slipNo} saved ✅ Net {calc.NetWeight:F0} KG", ToastType.T_Success)
        If txtEmail.Text.Trim() <> "" Then
            ' E-mail is sent only when an address was typed. The slip folder holding the copied
            ' camera images goes with it, and the box is cleared whether or not sending worked.
            Dim sent = Await EmailService.SendSlipEmailAsync(txtEmail.Text.Trim(), slipNo, Path.Combine(AppPathManager.SlipsPath, slipNo), pdfPath, previewPath)
            If Not sent Then ToastService.Instance.ShowToast("Slip e-mail could not be sent", ToastType.T_Warning)
            txtEmail.Clear()
        End If
    End Function

    ''' <summary>
    ''' Copies the camera pictures of the given slip folder under this slip's folder, keeping their
    ''' 1\ and 2\ sub-folders, where PrintService looks for them.
    ''' </summary>
    Private Sub CopyCameraImages(folderNo As String, slipNo As String)
        If folderNo = "" Then Return
        ' The folder number is padded like a slip number, so "7" points to slips\0007.
        Dim source = Path.Combine(AppPathManager.SlipsPath, folderNo.PadLeft(4, "0"c))
        If Not Directory.Exists(source) Then Return
        For Each file In Directory.GetFiles(source, "cam*.jpg", SearchOption.AllDirectories)
            ' The path below the source folder is kept. For example, source\1\cam1.jpg becomes
            ' slips\<slipNo>\1\cam1.jpg, and an existing file there is overwritten.
            Dim target = Path.Combine(AppPathManager.SlipsPath, slipNo, file.Substring(source.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(file, target, True)
        Next
    End Sub

    Private Sub PrintClick(isDuplicate As Boolean)
        If IsPaymentLocked() Then Return
        If txtPrintSlip.Text.Trim() = "" Then
            ToastService.Instance.ShowToast("Please enter a slip number", ToastType.T_Warning) : Return
        End If
        ' The duplicate flag is handed on to PrintService. The slip number box is also filled by
        ' CompleteSlip after a completed save.
        PrintService.Instance.PrintSlip(txtPrintSlip.Text.Trim(), isDuplicate)
    End Sub
End Class
