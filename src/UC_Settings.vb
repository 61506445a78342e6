''' <summary>
''' Settings screen: one labelled box for each setting that the services read, filled with its
''' stored value or the default the code uses, and saved with SaveSetting.
''' </summary>
Public Class UC_Settings

    ''' <summary>
    ''' Each row is a setting key and the text shown when nothing is stored for it. Row order sets
    ''' the layout: the first half fills the left column and the rest fills the right.
    ''' </summary>
    Private Shared ReadOnly _defaults As String(,) = {
        {"Company_Name", "WeighDATA"}, {"Company_Address", ""}, {"Company_Phone", ""}, {"Company_LogoPath", ""},
        {"Company_CloudURL", ""}, {"Company_BagMode", "False"}, {"Camera_Mode", "4 Cameras"},
        {"Email_API_Key", ""}, {"Email_SenderEmail", ""}, {"Email_SenderName", "WeighDATA"},
        {"Email_API_URL", "https://api.sendgrid.com/v3/mail/send"},
        {"WA_Enabled", "False"}, {"WA_InstanceId", ""}, {"WA_Token", ""}, {"WA_OwnerPhone", ""},
        {"WA_SendToCustomer", "True"}, {"WA_SendToOwner", "True"}, {"WA_API_URL", "https://api.ultramsg.com"},
        {"DailyReport_Enabled", "False"}, {"DailyReport_Time", "22:00"}, {"DailyReport_Email", ""}
    }

    Public Sub New()
        SetupUI()
    End Sub

    Private Sub SetupUI()
        BackColor = Color.FromArgb(240, 244, 250)
        AutoScroll = True
        Controls.Add(New Label With {.Text = "⚙️ Settings", .Font = New Font("Segoe UI", 16, FontStyle.Bold),
                                     .ForeColor = Color.FromArgb(26, 51, 83), .Location = New Point(20, 12), .AutoSize = True})
        ' rows is half the entry count, rounded up. The 21 entries give 11 rows, so the left
        ' column holds 11 boxes and the right holds 10.
        Dim rows = (_defaults.GetLength(0) + 1) \ 2
        For i = 0 To _defaults.GetLength(0) - 1
            Dim key = _defaults(i, 0)
            ' i \ rows picks the column and i Mod rows picks the row. For example, i = 10 lands at
            ' (20, 400) and i = 11 starts the right column at (500, 60).
            Dim x = 20 + (i \ rows) * 480, y = 60 + (i Mod rows) * 34
            Controls.Add(New Label With {.Text = key, .Location = New Point(x, y + 3), .AutoSize = True, .Font = New Font("Segoe UI", 9)})
            Dim box As New TextBox With {.Location = New Point(x + 160, y), .Width = 290,
                                         .Text = DatabaseHelper.GetSetting(key, _defaults(i, 1))}
            ' Boxes are kept by setting key. SaveClick writes every entry back, and
            ' TestWhatsAppClick reads the WA_ boxes by name.
            _boxes(key) = box
            Controls.Add(box)
        Next

        ' The buttons go one 34-pixel step plus 10 below the last row. With 11 rows that is y =
        ' 444, while the last box sits at 400.
        Dim by = 70 + rows * 34
        btnSave = New Button With {.Text = "💾 Save Settings", .Location = New Point(20, by), .Size = New Size(180, 38),
                                   .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(26, 51, 83), .ForeColor = Color.White}
        AddHandler btnSave.Click, AddressOf SaveClick
        Controls.Add(btnSave)
        btnTestWhatsApp = New Button With {.Text = "📱 Test WhatsApp", .Location = New Point(220, by), .Size = New Size(180, 38),
                                           .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(34, 160, 90), .ForeColor = Color.White}
        AddHandler btnTestWhatsApp.Click, AddressOf TestWhatsAppClick
        Controls.Add(btnTestWhatsApp)
    End Sub

    Private Sub SaveClick(sender As Object, e As EventArgs)
        Try
            ' Every box is written, changed or not, after trimming. Each SaveSetting is its own
            ' statement, so if one fails, the settings saved before it stay saved and the rest are
            ' skipped.
            For Each kvp In _boxes
                DatabaseHelper.SaveSetting(kvp.Key, kvp.Value.Text.Trim())
            Next
            ToastService.Instance.ShowToast("Settings saved ✅", ToastType.T_Success)
        Catch ex As Exception
            Logger.LogError(ex, "UC_Settings.SaveClick")
            ToastService.Instance.ShowToast("Error saving settings: " & ex.Message, ToastType.T_Error)
        End Try
    End Sub

    ''' <summary>
    ''' The test uses the values typed in the boxes rather than the stored ones, so it works before
    ''' Save. The button is disabled while the await runs so the test cannot be started twice at
    ''' once.
    ''' </summary>
    Private Async Sub TestWhatsAppClick(sender As Object, e As EventArgs)
        btnTestWhatsApp.Enabled = False
        Dim ok = Await WhatsAppService.Instance.TestConnectionAsync(_boxes("WA_InstanceId").Text.Trim(),
                                                                   _boxes("WA_Token").Text.Trim(), _boxes("WA_OwnerPhone").Text.Trim())
        btnTestWhatsApp.Enabled = True
        If ok Then
            MsgBox("WhatsApp test message sent ✅", MsgBoxStyle.Information)
        Else
            MsgBox("WhatsApp test failed — check the instance id, token and phone.", MsgBoxStyle.Exclamation)
        End If
    End Sub
End Class
