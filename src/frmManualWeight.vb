''' <summary>
''' Modal dialog for entering a weighment by hand: a slip number, two weights, the date and time of
''' each weighment, and an image folder number. BuildUI lays the controls out from top to bottom
''' with a running y offset. Changes to the loading minutes or to the first date and time run
''' CalculateSecondTime, which moves the second date and time pickers. The OK button runs DoSave,
''' which validates the inputs, copies them into the public properties and sets DialogResult to OK,
''' so the caller should read those properties only after an OK result. DefaultSlipNo must be
''' assigned before the dialog is shown, because OnLoad copies it into the slip box.
''' </summary>
Public Class frmManualWeight
    Inherits Form

    Public Property DefaultSlipNo As String = ""

    Public Property SlipNo As String
    Public Property Weight1 As Double
    Public Property Weight2 As Double
    Public Property DateTime1 As DateTime
    Public Property DateTime2 As DateTime
    Public Property ImageFolderNo As String

    Public Sub New()
        InitializeComponent()
        BuildUI()
    End Sub

    Private Sub BuildUI()
        Me.Text = " Weight Entry "
        Me.Size = New Size(500, 680)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.BackColor = Color.White
        ' KeyPreview lets the form's KeyDown handler see Escape even when a text box or picker has
        ' focus.
        KeyPreview = True
        AutoScroll = True
        ' y is the vertical cursor: it grows by 30 after each row, by 35 before a new section and
        ' by 25 below a section header.
        Dim y As Integer = 20
        Dim x As Integer = 20
        Dim w As Integer = 180 ' Text box width adjusted

        ' Title
        Dim lblTitle As New Label() With {
            .Text = "⚖️ Weight Entry",
            .Font = New Font("Segoe UI", 13, FontStyle.Bold),
            .ForeColor = Color.FromArgb(15, 30, 65),
            .Location = New Point(x, y),
            .AutoSize = True
        }
        Me.Controls.Add(lblTitle)
        y += 35

        ' Slip No
        AddLabel("Slip Number:", x, y)
        ' Labels sit at x and inputs at x+130, which keeps the inputs in one column.
        txtSlipNo = AddTextBox(x + 130, y, 100)
        y += 30

        ' ── 1st Weighment ────────────────────────────────────────────
        AddSectionHeader("1st Weighment", x, y)
        y += 25

        AddLabel("Weight (KG):", x, y)
        txt1stWt = AddTextBox(x + 130, y, w)
        y += 30

        AddLabel("Date:", x, y)
        dtp1stDate = New DateTimePicker() With {
            .Location = New Point(x + 130, y),
            .Width = w,
            .Format = DateTimePickerFormat.Short,
            .Value = DateTime.Now
        }
        Me.Controls.Add(dtp1stDate)
        y += 30

        AddLabel("Time:", x, y)
        dtp1stTime = New DateTimePicker() With {
            .Location = New Point(x + 130, y),
            .Width = w,
            .Format = DateTimePickerFormat.Time,
            .ShowUpDown = True,
            .Value = DateTime.Now
        }
        Me.Controls.Add(dtp1stTime)
        y += 35

        ' ── 2nd Weighment ────────────────────────────────────────────
        AddSectionHeader("2nd Weighment", x, y)
        y += 25

        AddLabel("Weight (KG):", x, y)
        txt2ndWt = AddTextBox(x + 130, y, w)
        y += 30

        AddLabel("Loading/Unloading Time (min):", x, y)
        ' This label is longer, so its box starts at x+180 instead of x+130.
        txtLoadingTime = AddTextBox(x + 180, y, 80)
        ' The default is set before the TextChanged handler is attached, so it does not run the
        ' handler. The call to CalculateSecondTime at the end of BuildUI applies it.
        txtLoadingTime.Text = "20"

        ' A change to the loading minutes recalculates the second date and time.
        AddHandler txtLoadingTime.TextChanged, AddressOf CalculateSecondTime
        AddHandler dtp1stTime.ValueChanged, AddressOf CalculateSecondTime
        AddHandler dtp1stDate.ValueChanged, AddressOf CalculateSecondTime
        y += 30

        AddLabel("2nd Date:", x, y)
        dtp2ndDate = New DateTimePicker() With {
        .Location = New Point(x + 130, y),
        .Width = w,
        .Format = DateTimePickerFormat.Short,
        .Value = DateTime.Now
        }
        Me.Controls.Add(dtp2ndDate)
        y += 30

        AddLabel("2nd Time:", x, y)
        ' The +45 minute value is replaced by that final call, which leaves the second time at the
        ' first time plus 20 minutes.
        dtp2ndTime = New DateTimePicker() With {
            .Location = New Point(x + 130, y),
            .Width = w,
            .Format = DateTimePickerFormat.Time,
            .ShowUpDown = True,
            .Value = DateTime.Now.AddMinutes(45)
        }
        Me.Controls.Add(dtp2ndTime)
        y += 35

        ' Image Folder
        AddSectionHeader("Camera Images", x, y)
        y += 25
        AddLabel("Image Folder No:", x, y)
        txtImageFolder = AddTextBox(x + 130, y, 100)
        txtImageFolder.Text = ""
        y += 35

        ' Status label
        lblStatus = New Label() With {
            .Location = New Point(x, y),
            .Size = New Size(430, 22),
            .ForeColor = Color.Red,
            .Font = New Font("Segoe UI", 8.5)
        }
        Me.Controls.Add(lblStatus)
        y += 45

        ' Cancel button
        btnCancel = New Button() With {
            .Text = "Cancel",
            .Location = New Point(x, y),
            .Size = New Size(100, 36),
            .FlatStyle = FlatStyle.Flat,
            .BackColor = Color.FromArgb(220, 220, 220),
            .ForeColor = Color.Black
        }
        btnCancel.FlatAppearance.BorderSize = 0
        ' Cancel closes without setting DialogResult to OK, so the result properties stay
        ' unassigned.
        AddHandler btnCancel.Click, Sub(s, ev) Me.Close()
        Me.Controls.Add(btnCancel)

        ' OK button — SINGLE CLICK FILL kare ga
        btnSave = New Button() With {
            .Text = "✔ OK — Fill Form",
            .Location = New Point(x + 150, y),
            .Size = New Size(250, 36),
            .FlatStyle = FlatStyle.Flat,
            .BackColor = Color.FromArgb(26, 100, 255),
            .ForeColor = Color.White,
            .Font = New Font("Segoe UI", 10, FontStyle.Bold)
        }
        btnSave.FlatAppearance.BorderSize = 0
        AddHandler btnSave.Click, AddressOf DoSave
        Me.Controls.Add(btnSave)

        ' Escape key closes
        AddHandler Me.KeyDown, Sub(s, ev)
                                   If ev.KeyCode = Keys.Escape Then Me.Close()
                               End Sub

        ' ✅ Initial call — 2nd time bhi automatically calculate ho jaye
        CalculateSecondTime(Nothing, Nothing)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' An empty DefaultSlipNo leaves the slip box blank for the user to fill in.
        If Not String.IsNullOrEmpty(DefaultSlipNo) Then txtSlipNo.Text = DefaultSlipNo
        txtSlipNo.Focus()
    End Sub

    Private Sub CalculateSecondTime(sender As Object, e As EventArgs)
        ' Any exception is swallowed, for example a value outside a picker's MinDate or MaxDate.
        ' The pickers then keep their previous values.
        Try
            Dim minutes As Integer = 0
            ' Text that is not an integer leaves the second pickers unchanged. A negative number
            ' is accepted and moves the second time earlier than the first.
            If Integer.TryParse(txtLoadingTime.Text.Trim(), minutes) Then
                ' The date part comes from the date picker and the time of day from the time
                ' picker. For example, a date of 5 March with a time of 23:50 and 20 minutes gives
                ' 00:10 on 6 March, so the second date picker also moves forward a day.
                Dim firstDT = dtp1stDate.Value.Date.Add(dtp1stTime.Value.TimeOfDay)
                Dim secondDT = firstDT.AddMinutes(minutes)
                dtp2ndDate.Value = secondDT.Date
                ' The time picker receives the full DateTime, but only its time of day is shown
                ' and later read by DoSave.
                dtp2ndTime.Value = secondDT
            End If
        Catch
        End Try
    End Sub

    Private Sub DoSave(sender As Object, e As EventArgs)
        ' Clears the message from any earlier failed attempt, so only the first failing check is
        ' shown.
        lblStatus.Text = ""

        ' Validate Slip No
        If txtSlipNo.Text.Trim() = "" Then
            lblStatus.Text = "Please enter ⚠️ Slip Number!"
            Return
        End If

        ' Validate 1st Weight
        Dim wt1 As Double
        ' Rejects text that is not a number as well as zero or negative weights. The text is
        ' parsed with the current culture.
        If Not Double.TryParse(txt1stWt.Text.Trim(), wt1) OrElse wt1 <= 0 Then
            lblStatus.Text = "Please enter ⚠️ Valid 1st Weight!"
            Return
        End If

        ' Validate 2nd Weight
        Dim wt2 As Double
        If Not Double.TryParse(txt2ndWt.Text.Trim(), wt2) OrElse wt2 <= 0 Then
            lblStatus.Text = "Please enter ⚠️ Valid 2nd Weight!"
            Return
        End If

        ' Set all values
        SlipNo = txtSlipNo.Text.Trim().PadLeft(4, "0"c)
        Weight1 = wt1
        Weight2 = wt2
        ' Combines the date and time pickers in the same way as CalculateSecondTime.
        DateTime1 = dtp1stDate.Value.Date.Add(dtp1stTime.Value.TimeOfDay)
        ' The second values are read from the pickers, so manual edits made after the automatic
        ' calculation are kept.
        DateTime2 = dtp2ndDate.Value.Date.Add(dtp2ndTime.Value.TimeOfDay)
        ' The folder number is not validated and may be empty.
        ImageFolderNo = txtImageFolder.Text.Trim()

        ' OK — caller will fill form
        Me.DialogResult = DialogResult.OK
        ' The OK result tells the caller of ShowDialog that the properties now hold validated
        ' values.
        Me.Close()
    End Sub

    Private Sub AddLabel(text As String, x As Integer, y As Integer)
        ' The label is drawn 3 pixels lower than y so its text lines up with the input placed at
        ' the same y.
        Dim lbl As New Label() With {
            .Text = text,
            .Location = New Point(x, y + 3),
            .AutoSize = True,
            .Font = New Font("Segoe UI", 9),
            .ForeColor = Color.FromArgb(60, 80, 120)
        }
        Me.Controls.Add(lbl)
    End Sub

    ''' <summary>
    ''' Returns the new box so BuildUI can keep a reference to read or prefill it.
    ''' </summary>
    Private Function AddTextBox(x As Integer, y As Integer, w As Integer) As TextBox
        Dim txt As New TextBox() With {
            .Location = New Point(x, y),
            .Width = w,
            .Font = New Font("Segoe UI", 10),
            .BorderStyle = BorderStyle.FixedSingle
        }
        Me.Controls.Add(txt)
        Return txt
    End Function

    Private Sub AddSectionHeader(text As String, x As Integer, y As Integer)
        ' Each section header is a 430-pixel tinted band. Its label fills the band, and the two
        ' leading spaces indent the text.
        Dim pnl As New Panel() With {
            .Location = New Point(x, y),
            .Size = New Size(430, 24),
            .BackColor = Color.FromArgb(230, 238, 255)
        }
        Dim lbl As New Label() With {
            .Text = "  " & text,
            .Font = New Font("Segoe UI", 9, FontStyle.Bold),
            .ForeColor = Color.FromArgb(26, 60, 140),
            .Dock = DockStyle.Fill
        }
        pnl.Controls.Add(lbl)
        Me.Controls.Add(pnl)
    End Sub

End Class
