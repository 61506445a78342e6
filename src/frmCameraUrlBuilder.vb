''' <summary>
''' Easy Camera URL Builder Dialog.
''' Instead of typing a raw RTSP URL, the user picks a camera brand and
''' enters IP, user, and password. The builder composes the full RTSP URL.
''' </summary>
Public Class frmCameraUrlBuilder

    ''' <summary>
    ''' Stays unset until the Use button is clicked, so a caller that gets Cancel back will find no
    ''' URL here.
    ''' </summary>
    Public Property ResultUrl As String

    ''' <summary>
    ''' The order matters here. SetupUI creates every control and fills the default Hikvision path.
    ''' TryPrefillFromUrl then overwrites those defaults with the parts of the incoming URL. The
    ''' final UpdatePreview makes sure the preview and the Use button reflect the fields even when
    ''' nothing was prefilled.
    ''' </summary>
    Public Sub New(existingUrl As String)
        SetupUI()
        TryPrefillFromUrl(existingUrl)
        UpdatePreview()
    End Sub

    Private Sub SetupUI()
        Me.Text = "🔧 RTSP URL Builder"
        Me.Size = New Size(460, 430)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        Me.BackColor = Color.White

        Dim padX As Integer = 24
        Dim fieldW As Integer = 392
        Dim y As Integer

        Me.Controls.Add(New Label() With {
            .Text = "Choose your camera brand and enter IP/User/Password — the RTSP URL is built automatically",
            .Location = New Point(padX, 16), .Size = New Size(fieldW, 36),
            .ForeColor = Color.FromArgb(90, 90, 90), .Font = New Font("Segoe UI", 8.5)})

        y = 58
        Me.Controls.Add(New Label() With {.Text = "Camera Brand", .Location = New Point(padX, y), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)})
        cmbBrand = New ComboBox() With {.Location = New Point(padX, y + 20), .Width = fieldW, .DropDownStyle = ComboBoxStyle.DropDownList}
        cmbBrand.Items.AddRange(New Object() {"Hikvision", "Dahua", "CP Plus (Dahua-based)", "CP Plus (Video/Live)", "Generic ONVIF", "Custom"})
        ' The first brand is selected before the handler is attached. If it were attached first,
        ' OnBrandChanged would fire while txtPath, lblPreview and btnUse do not yet exist.
        cmbBrand.SelectedIndex = 0
        AddHandler cmbBrand.SelectedIndexChanged, AddressOf OnBrandChanged
        Me.Controls.Add(cmbBrand)

        y += 58
        Me.Controls.Add(New Label() With {.Text = "Camera IP Address", .Location = New Point(padX, y), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)})
        ' The starting text is set in the initializer, before the TextChanged handler is attached.
        ' Setting it afterwards would call UpdatePreview before the preview label and Use button
        ' exist.
        txtIP = New TextBox() With {.Location = New Point(padX, y + 20), .Width = 200, .Text = "192.168.1."}
        AddHandler txtIP.TextChanged, AddressOf OnFieldChanged
        Me.Controls.Add(txtIP)
        Me.Controls.Add(New Label() With {.Text = "Port", .Location = New Point(padX + 216, y), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)})
        txtPort = New TextBox() With {.Location = New Point(padX + 216, y + 20), .Width = 176, .Text = "554"}
        AddHandler txtPort.TextChanged, AddressOf OnFieldChanged
        Me.Controls.Add(txtPort)

        y += 58
        Me.Controls.Add(New Label() With {.Text = "Username", .Location = New Point(padX, y), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)})
        txtUser = New TextBox() With {.Location = New Point(padX, y + 20), .Width = 190, .Text = "admin"}
        AddHandler txtUser.TextChanged, AddressOf OnFieldChanged
        Me.Controls.Add(txtUser)
        Me.Controls.Add(New Label() With {.Text = "Password", .Location = New Point(padX + 202, y), .AutoSize = True, .Font = New Font("Segoe UI", 9, FontStyle.Bold)})
        txtPass = New TextBox() With {.Location = New Point(padX + 202, y + 20), .Width = 190, .UseSystemPasswordChar = True}
        AddHandler txtPass.TextChanged, AddressOf OnFieldChanged
        Me.Controls.Add(txtPass)

        y += 58
        Me.Controls.Add(New Label() With {.Text = "Stream Path (auto-fills when brand changes — edit if your model differs)",
                                          .Location = New Point(padX, y), .Size = New Size(fieldW, 15),
                                          .ForeColor = Color.FromArgb(122, 140, 170), .Font = New Font("Segoe UI", 8, FontStyle.Bold)})
        txtPath = New TextBox() With {.Location = New Point(padX, y + 18), .Width = fieldW}
        AddHandler txtPath.TextChanged, AddressOf OnFieldChanged
        Me.Controls.Add(txtPath)

        y += 66
        Me.Controls.Add(New Label() With {.Text = "Preview:", .Location = New Point(padX, y), .AutoSize = True, .Font = New Font("Segoe UI", 8.5, FontStyle.Bold)})
        lblPreview = New Label() With {.Location = New Point(padX, y + 18), .Size = New Size(fieldW, 40),
            .ForeColor = Color.FromArgb(26, 51, 83), .Font = New Font("Consolas", 8.5)}
        Me.Controls.Add(lblPreview)

        y += 68
        btnUse = New Button() With {
            .Text = "✅ Use This URL", .Location = New Point(padX, y),
            .Size = New Size(190, 42),
            .BackColor = Color.FromArgb(26, 51, 83), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat
        }
        btnUse.FlatAppearance.BorderSize = 0
        AddHandler btnUse.Click, AddressOf OnUseClick
        Me.Controls.Add(btnUse)

        Dim btnCancel As New Button() With {
            .Text = "Cancel", .Location = New Point(padX + 202, y),
            .Size = New Size(190, 42),
            .BackColor = Color.FromArgb(230, 230, 230), .FlatStyle = FlatStyle.Flat
        }
        btnCancel.FlatAppearance.BorderSize = 0
        ' Besides the button click, Escape also reaches this handler through CancelButton.
        ' ResultUrl is left untouched here.
        AddHandler btnCancel.Click, Sub()
                                        DialogResult = System.Windows.Forms.DialogResult.Cancel
                                        Close()
                                    End Sub
        Me.Controls.Add(btnCancel)

        AcceptButton = btnUse
        CancelButton = btnCancel

        ' Fill default path for selected brand
        OnBrandChanged(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' "Custom" has no case, so choosing it keeps whatever path is already typed or prefilled. Each
    ''' other brand replaces the path, and Generic ONVIF clears it. Setting txtPath raises
    ''' TextChanged, which already updates the preview.
    ''' </summary>
    Private Sub OnBrandChanged(sender As Object, e As EventArgs)
        Select Case cmbBrand.Text
            Case "Hikvision" : txtPath.Text = "Streaming/Channels/101"
            Case "Dahua" : txtPath.Text = "cam/realmonitor?channel=1&subtype=0"
            Case "CP Plus (Dahua-based)" : txtPath.Text = "cam/realmonitor?channel=1&subtype=0"
            Case "CP Plus (Video/Live)" : txtPath.Text = "video/live"
            Case "Generic ONVIF" : txtPath.Text = ""
        End Select
        UpdatePreview()
    End Sub

    Private Sub OnFieldChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub

    Private Function BuildUrl() As String
        Dim ip = txtIP.Text.Trim()
        If ip = "" Then Return ""
        Dim port = txtPort.Text.Trim()
        If port = "" Then port = "554"
        Dim user = Uri.EscapeDataString(txtUser.Text.Trim())
        Dim pass = Uri.EscapeDataString(txtPass.Text)
        ' Leading slashes are stripped so that exactly one slash separates the port from the path.
        Dim path = txtPath.Text.Trim().TrimStart("/"c)
        Dim auth = ""
        If txtUser.Text.Trim() <> "" Then auth = $"{user}:{pass}@"
        Return $"rtsp://{auth}{ip}:{port}/{path}"
    End Function

    Private Sub UpdatePreview()
        Dim url = BuildUrl()
        If url = "" Then
            lblPreview.Text = "Enter IP Address..."
            btnUse.Enabled = False
        Else
            lblPreview.Text = url
            btnUse.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Any URL that Uri cannot parse raises an exception, which is swallowed, so the default field
    ''' values stay in place. Each field is overwritten only when the parsed URL supplies a value
    ''' for it.
    ''' </summary>
    Private Sub TryPrefillFromUrl(existingUrl As String)
        If String.IsNullOrWhiteSpace(existingUrl) Then Return
        Try
            Dim parsedUri As New Uri(existingUrl)
            If Not String.IsNullOrEmpty(parsedUri.Host) Then txtIP.Text = parsedUri.Host
            ' The 554 default is kept unless the parsed port is positive.
            If parsedUri.Port > 0 Then txtPort.Text = parsedUri.Port.ToString()
            If Not String.IsNullOrEmpty(parsedUri.UserInfo) Then
                ' The user info is split on raw colons: the first part is the username and the
                ' second is the password. Both are unescaped because BuildUrl escapes them.
                ' Anything after a second raw colon is dropped.
                Dim parts = parsedUri.UserInfo.Split(":"c)
                If parts.Length >= 1 Then txtUser.Text = Uri.UnescapeDataString(parts(0))
                If parts.Length >= 2 Then txtPass.Text = Uri.UnescapeDataString(parts(1))
            End If
            ' PathAndQuery keeps the query string, which paths like
            ' cam/realmonitor?channel=1&subtype=0 need.
            Dim path = parsedUri.PathAndQuery.TrimStart("/"c)
            If path <> "" Then
                txtPath.Text = path
                ' The path is written before the brand is switched. Custom has no case in
                ' OnBrandChanged, so the prefilled path survives the SelectedIndexChanged event.
                cmbBrand.SelectedItem = "Custom"
            End If
        Catch
        End Try
    End Sub

    Private Sub OnUseClick(sender As Object, e As EventArgs)
        ' The URL is rebuilt from the current fields rather than read from the preview label. The
        ' button is enabled only when BuildUrl returns a non-empty string.
        ResultUrl = BuildUrl()
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
