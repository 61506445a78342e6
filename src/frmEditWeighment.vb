''' <summary>
''' frmEditWeighment - ఇప్పటికే ప్రింట్ అయిన slip యొక్క weight మార్చడానికి ఉపయోగించే ఫారం.
'''
''' - ఒక్క Slip Number ఇచ్చి పాత transaction ని మళ్లీ open చేసి
'''   gross/tare/deduction/bags వగైరా సరి చేసి save చేయొచ్చు.
''' - Save తర్వాత: weighments row update + activity_log entry + toast.
''' - Queries branch_id తో filter అవుతాయి.
''' </summary>
Public Class frmEditWeighment

    ''' <summary>
    ''' Slip number the caller sets before showing the form. When it is non-empty, OnLoad copies it
    ''' into the text box and loads that slip at once; otherwise the user types a number and presses
    ''' Load.
    ''' </summary>
    Public Property DefaultSlipNo As String = ""

    Public Sub New()
        SetupUI()
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' slip నెంబర్ ముందే పంపితే వెంటనే load అవుతుంది
        If Not String.IsNullOrEmpty(DefaultSlipNo) Then
            txtSlipNo.Text = DefaultSlipNo
            ' Calls the Load button's handler directly with no sender or event args. Opening with
            ' a preset slip therefore goes through the same lookup, validation and field filling
            ' as a manual load.
            LoadSlip(Nothing, Nothing)
        Else
            txtSlipNo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Weighments row found by the last successful LoadSlip, or Nothing when the lookup failed.
    ''' DoSave does nothing without it, and takes both the slip number and the before-values for the
    ''' audit text from it.
    ''' </summary>
    Private _loadedRow As DataRow
    ''' <summary>
    ''' Rate read from the loaded row. It stays fixed while the weights are edited, so both the
    ''' preview and the saved amount are recalculated with the slip's stored rate.
    ''' </summary>
    Private _rate As Double = 0

    Private Sub SetupUI()
        Text = "⚖️ Edit Weighment (Admin/Engineer)"
        Size = New Size(480, 560)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        BackColor = Color.White
        KeyPreview = True
        ' Esc closes the dialog whichever control has focus, because KeyPreview sends key presses
        ' to the form first.
        AddHandler KeyDown, Sub(s, ev)
                                  If ev.KeyCode = Keys.Escape Then Close()
                              End Sub

        Dim y = 20
        Dim lx = 20
        Controls.Add(New Label With {.Text = "⚖️ Edit Weighment", .Font = New Font("Segoe UI", 13, FontStyle.Bold),
                     .ForeColor = Color.FromArgb(15, 30, 65), .Location = New Point(lx, y), .AutoSize = True})
        y += 32

        Controls.Add(New Label With {.Text = "ఇక్కడ మార్చిన బరువులు ఇప్పటికే ప్రింట్ అయిన స్లిప్ డేటాను శాశ్వతంగా మారుస్తాయి. ప్రతి మార్పు Activity Log లో నమోదవుతుంది.",
                                    .Font = New Font("Segoe UI", 8.5, FontStyle.Italic), .ForeColor = Color.DarkRed,
                                    .Location = New Point(lx, y), .Size = New Size(420, 34)})
        y += 40

        Controls.Add(New Label With {.Text = "Slip Number:", .Location = New Point(lx, y + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9)})
        txtSlipNo = New TextBox With {.Location = New Point(lx + 110, y), .Width = 120, .Font = New Font("Segoe UI", 10),
                     .BorderStyle = BorderStyle.FixedSingle}
        Controls.Add(txtSlipNo)
        btnLoad = New Button With {.Text = "🔍 Load", .Location = New Point(lx + 240, y - 1),
                     .Size = New Size(90, 27), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(47, 126, 245), .ForeColor = Color.White}
        btnLoad.FlatAppearance.BorderSize = 0
        AddHandler btnLoad.Click, AddressOf LoadSlip
        Controls.Add(btnLoad)
        y += 36

        ' Vehicle / Party / Material read-only labels
        lblVehicle = New Label With {.Location = New Point(lx, y), .AutoSize = True, .Font = New Font("Segoe UI", 9), .ForeColor = Color.FromArgb(60, 80, 120)}
        Controls.Add(lblVehicle)
        y += 20
        lblParty = New Label With {.Location = New Point(lx, y), .AutoSize = True, .Font = New Font("Segoe UI", 9), .ForeColor = Color.FromArgb(60, 80, 120)}
        Controls.Add(lblParty)
        y += 20
        lblMaterial = New Label With {.Location = New Point(lx, y), .AutoSize = True, .Font = New Font("Segoe UI", 9), .ForeColor = Color.FromArgb(60, 80, 120)}
        Controls.Add(lblMaterial)
        y += 30

        ' Editable fields panel
        pnlEditArea = New Panel With {.Location = New Point(lx, y), .Size = New Size(420, 260), .Enabled = False}
        Controls.Add(pnlEditArea)
        Dim pnlY = 0
        ' Each call builds a label and a text box at pnlY and stores the new box into the passed
        ' field through ByRef. These fields are only set once these calls have run.
        AddEditRow(pnlEditArea, "Gross Weight (KG):", pnlY, txtGross)
        pnlY += 34
        AddEditRow(pnlEditArea, "Tare Weight (KG):", pnlY, txtTare)
        pnlY += 34
        AddEditRow(pnlEditArea, "Deduction Weight (KG):", pnlY, txtDeduction)
        pnlY += 34
        AddEditRow(pnlEditArea, "No of Bags:", pnlY, txtNoOfBags)
        pnlY += 34
        AddEditRow(pnlEditArea, "Bag Weight (KG):", pnlY, txtBagWeight)
        pnlY += 42

        ' Preview labels (read-only computations shown to the user)
        pnlEditArea.Controls.Add(New Label With {.Text = "Net Weight:", .Location = New Point(0, pnlY + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)})
        lblNetPreview = New Label With {.Location = New Point(160, pnlY + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold), .ForeColor = Color.FromArgb(26, 100, 255)}
        pnlEditArea.Controls.Add(lblNetPreview)
        pnlY += 26
        pnlEditArea.Controls.Add(New Label With {.Text = "Final Weight:", .Location = New Point(0, pnlY + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)})
        lblFinalPreview = New Label With {.Location = New Point(160, pnlY + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold), .ForeColor = Color.FromArgb(26, 100, 255)}
        pnlEditArea.Controls.Add(lblFinalPreview)

        ' Hook TextChanged -> recalc preview
        For Each tb In {txtGross, txtTare, txtDeduction, txtNoOfBags, txtBagWeight}
            AddHandler tb.TextChanged, AddressOf RecalculatePreview
        Next

        y += 270
        lblStatus = New Label With {.Location = New Point(lx, y), .Size = New Size(420, 22), .ForeColor = Color.Red, .Font = New Font("Segoe UI", 8.5)}
        Controls.Add(lblStatus)
        y += 34
        btnCancel = New Button With {.Text = "Cancel", .Location = New Point(lx, y),
                     .Size = New Size(100, 38), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(220, 220, 220), .ForeColor = Color.Black}
        btnCancel.FlatAppearance.BorderSize = 0
        AddHandler btnCancel.Click, Sub(s, ev) Close()
        Controls.Add(btnCancel)

        btnSave = New Button With {.Text = "💾  Save Changes", .Location = New Point(lx + 150, y),
                     .Size = New Size(250, 38), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(26, 51, 83), .ForeColor = Color.White,
                     .Font = New Font("Segoe UI", 10, FontStyle.Bold), .Enabled = False}
        btnSave.FlatAppearance.BorderSize = 0
        AddHandler btnSave.Click, AddressOf DoSave
        Controls.Add(btnSave)
    End Sub

    ''' <summary>
    ''' ByRef lets one helper create the text box and assign it to whichever form field the caller
    ''' passes in.
    ''' </summary>
    Private Sub AddEditRow(parent As Panel, label As String, py As Integer, ByRef tb As TextBox)
        parent.Controls.Add(New Label With {.Text = label, .Location = New Point(0, py + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9)})
        Dim t As New TextBox With {.Location = New Point(160, py), .Width = 140, .Font = New Font("Segoe UI", 10),
             .BorderStyle = BorderStyle.FixedSingle}
        parent.Controls.Add(t)
        tb = t
    End Sub

    ' ─── Load existing slip from DB ───
    Private Sub LoadSlip(sender As Object, e As EventArgs)
        lblStatus.Text = ""
        ' Trimmed so a slip number with stray spaces still matches, and an entry of only spaces
        ' counts as empty.
        Dim sn = txtSlipNo.Text.Trim()
        If sn = "" Then
            lblStatus.Text = "⚠️ Slip Number ఎంటర్ చేయండి!" : Return
        End If

        ' Look in weighments table
        Dim dt = DatabaseHelper.ExecuteQuery("SELECT * FROM weighments WHERE slip_number=@sn AND branch_id=@bid", _
            New Dictionary(Of String, Object) From {{"@sn", sn}, {"@bid", SessionManager.BranchId}})
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            lblStatus.Text = "⚠️ ఈ Slip Number దొరకలేదు!"
            ' Also drops any previously loaded row, so after a failed lookup there is nothing left
            ' for DoSave to overwrite.
            pnlEditArea.Enabled = False : btnSave.Enabled = False : _loadedRow = Nothing
            Return
        End If

        _loadedRow = dt.Rows(0)
        _rate = CommonHelper.Instance.SafeDouble(CommonHelper.Instance.SafeGet(_loadedRow, "rate"))
        lblVehicle.Text = "Vehicle: " & CommonHelper.Instance.SafeGet(_loadedRow, "vehicle_number")
        lblParty.Text = "Party: " & CommonHelper.Instance.SafeGet(_loadedRow, "party_name")
        lblMaterial.Text = "Material: " & CommonHelper.Instance.SafeGet(_loadedRow, "material_name")
        ' Assigning these boxes fires TextChanged and recalculates the preview. If a value is
        ' unchanged from the previous slip, however, no event fires, so the explicit
        ' RecalculatePreview call below still brings the preview up to date.
        txtGross.Text = CommonHelper.Instance.SafeGet(_loadedRow, "gross_weight")
        txtTare.Text = CommonHelper.Instance.SafeGet(_loadedRow, "tare_weight")
        txtDeduction.Text = CommonHelper.Instance.SafeGet(_loadedRow, "deduction_weight")
        txtNoOfBags.Text = CommonHelper.Instance.SafeGet(_loadedRow, "no_of_bags")
        txtBagWeight.Text = CommonHelper.Instance.SafeGet(_loadedRow, "bag_weight")

        pnlEditArea.Enabled = True : btnSave.Enabled = True
        RecalculatePreview(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Only gross, tare and deduction, plus the rate from the loaded row, go into CalculateWeights.
    ''' Bag count and bag weight play no part in this preview and are saved as typed.
    ''' </summary>
    Private Sub RecalculatePreview(sender As Object, e As EventArgs)
        Dim g = CommonHelper.Instance.SafeDouble(txtGross.Text)
        Dim t = CommonHelper.Instance.SafeDouble(txtTare.Text)
        Dim d = CommonHelper.Instance.SafeDouble(txtDeduction.Text)
        Dim calc = WeighmentService.Instance.CalculateWeights(g, t, d, _rate)
        lblNetPreview.Text = calc.NetWeight.ToString("0.##") & " kg"
        lblFinalPreview.Text = calc.FinalWeight.ToString("0.##") & " kg"
    End Sub

    Private Sub DoSave(sender As Object, e As EventArgs)
        lblStatus.Text = ""
        If _loadedRow Is Nothing Then Return

        ' Inputs are read again from the boxes rather than from the preview labels, and the values
        ' are recomputed from the same fields the preview uses.
        Dim g = CommonHelper.Instance.SafeDouble(txtGross.Text)
        Dim t = CommonHelper.Instance.SafeDouble(txtTare.Text)
        Dim d = CommonHelper.Instance.SafeDouble(txtDeduction.Text)
        Dim bags = CommonHelper.Instance.SafeDouble(txtNoOfBags.Text)
        Dim bw = CommonHelper.Instance.SafeDouble(txtBagWeight.Text)

        ' Gross is the only field checked here. A value that SafeDouble yields as zero or less
        ' stops the save with a message, while tare and deduction are taken as given.
        If g <= 0 Then lblStatus.Text = "⚠️ Gross Weight సరిగ్గా ఎంటర్ చేయండి!" : Return

        ' Capture old values for audit log
        Dim oldGross = CommonHelper.Instance.SafeGet(_loadedRow, "gross_weight")
        Dim oldTare = CommonHelper.Instance.SafeGet(_loadedRow, "tare_weight")
        Dim oldFinal = CommonHelper.Instance.SafeGet(_loadedRow, "final_weight")
        Dim oldSlip = CommonHelper.Instance.SafeGet(_loadedRow, "slip_number")

        ' Any answer other than Yes cancels without writing anything. For example, changing gross
        ' from 12000 to 12500 shows "Gross: 12000 → 12500" in the prompt.
        If MsgBox($"Slip #{oldSlip} weight మార్చాలా?" & vbCrLf & _
               $"Gross: {oldGross} → {g}" & vbCrLf & _
               $"Tare: {oldTare} → {t}" & vbCrLf & _
               "ఈ మార్పు permanent గా save అవుతుంది.",
               MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "నిర్ధారించండి") <> MsgBoxResult.Yes Then Return

        ' Recalculate all dependent values
        Dim calc = WeighmentService.Instance.CalculateWeights(g, t, d, _rate)

        ' Update the weighments table (admin edit)
        Dim rows = DatabaseHelper.ExecuteNonQuery(
            "UPDATE weighments SET gross_weight=@g, tare_weight=@t, deduction_weight=@d, net_weight=@n, final_weight=@f, " & _
            "no_of_bags=@nb, bag_weight=@bw, amount=@amt, sync_status='pending' " & _
            "WHERE slip_number=@sn AND branch_id=@bid",
            New Dictionary(Of String, Object) From {
                {"@g", g}, {"@t", t}, {"@d", d}, {"@n", calc.NetWeight}, {"@f", calc.FinalWeight},
                {"@nb", bags}, {"@bw", bw}, {"@amt", calc.TotalAmount}, {"@sn", oldSlip}, {"@bid", SessionManager.BranchId}})

        ' The activity log entry, toast and OK result happen only when at least one row was
        ' updated. With zero rows, the form stays open with its data so the user can try again.
        If rows > 0 Then
            ' Audit log - before→after line shown in the activity log
            DatabaseHelper.LogActivity("EDIT_WEIGHT", $"Slip #{oldSlip}: Gross {oldGross}->{g} kg, Tare {oldTare}->{t} kg, Final {oldFinal}->{calc.FinalWeight} kg")
            ToastService.Instance.ShowToast($"✅ Slip #{oldSlip} weight updated!", ToastType.T_Success)
            ' An OK DialogResult lets a caller that used ShowDialog know the slip was changed.
            DialogResult = DialogResult.OK : Close()
        Else
            lblStatus.Text = "⚠️ Save విఫలమైంది, మళ్ళీ ప్రయత్నించండి!"
        End If
    End Sub
End Class
