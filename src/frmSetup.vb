''' <summary>
''' Builds a fixed-size first-run dialog entirely in code, where the user types or browses to a data
''' folder and confirms it. The constructor calls BuildUI, which creates every control and wires the
''' two button handlers. BrowseClick only fills the path text box. ConfirmClick validates the
''' trimmed text, passes it to AppPathManager.SavePath and reports the outcome in the status label.
''' On success it sets DialogResult to OK after a short pause, which ends a modal ShowDialog call
''' and returns OK to the caller.
''' </summary>
Public Class frmSetup

    Private txtPath As TextBox
    Private btnBrowse As Button
    Private btnConfirm As Button
    Private lblStatus As Label

    Public Sub New()
        BuildUI()
    End Sub

    Private Sub BuildUI()

        Me.Text = "WeighDATA — Initial Setup"
        Size = New Size(620, 400)
        StartPosition = FormStartPosition.CenterScreen
        ' A fixed border with no maximize or minimize keeps the absolute control positions below
        ' valid, since nothing lays the controls out again on resize.
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        MinimizeBox = False
        BackColor = Color.FromArgb(18, 26, 48)

        ' Title
        Dim lblTitle As New Label With {
            .Text = "WeighDATA Setup",
            .Font = New Font("Segoe UI", 18, FontStyle.Bold),
            .ForeColor = Color.White,
            .AutoSize = True,
            .Location = New Point(40, 35)
        }
        Controls.Add(lblTitle)

        Dim lblSub As New Label With {
            .Text = "Select where to save your database and slip files",
            .Font = New Font("Segoe UI", 10),
            .ForeColor = Color.FromArgb(160, 180, 220),
            .AutoSize = True,
            .Location = New Point(40, 80)
        }
        Controls.Add(lblSub)

        ' Info panel
        Dim pnlInfo As New Panel With {
            .Location = New Point(40, 120),
            .Size = New Size(530, 60),
            .BackColor = Color.FromArgb(30, 45, 80)
        }
        Controls.Add(pnlInfo)

        Dim lblInfo As New Label With {
            .Text = "💡  Tip: To keep data safe even if C: drive fails, select D: or E: drive." & vbCrLf & _
                    "     e.g.  D:\WeighDATA_Data   or   E:\MyData\WeighDATA",
            .Font = New Font("Segoe UI", 9),
            .ForeColor = Color.FromArgb(180, 210, 255),
            .AutoSize = False,
            .Size = New Size(510, 50),
            .Location = New Point(10, 7)
        }
        pnlInfo.Controls.Add(lblInfo)

        ' Path label
        Dim lblPath As New Label With {
            .Text = "Data Folder Path:",
            .Font = New Font("Segoe UI", 9, FontStyle.Bold),
            .ForeColor = Color.White,
            .AutoSize = True,
            .Location = New Point(40, 200)
        }
        Controls.Add(lblPath)

        ' Path textbox
        txtPath = New TextBox With {
            .Location = New Point(40, 222),
            .Size = New Size(390, 30),
            .Font = New Font("Segoe UI", 10),
            .BackColor = Color.FromArgb(35, 50, 90),
            .ForeColor = Color.White,
            .BorderStyle = BorderStyle.FixedSingle,
            .Text = "D:\WeighDATA_Data"
        }
        Controls.Add(txtPath)

        ' Browse button
        btnBrowse = New Button With {
            .Text = "Browse...",
            .Location = New Point(440, 220),
            .Size = New Size(130, 34),
            .BackColor = Color.FromArgb(50, 70, 120),
            .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat,
            .Font = New Font("Segoe UI", 9)
        }
        btnBrowse.FlatAppearance.BorderColor = Color.FromArgb(80, 110, 180)
        AddHandler btnBrowse.Click, AddressOf BrowseClick
        Controls.Add(btnBrowse)

        ' Status label
        lblStatus = New Label With {
            .Text = "",
            .Font = New Font("Segoe UI", 9),
            .ForeColor = Color.FromArgb(80, 220, 120),
            .AutoSize = True,
            .Location = New Point(40, 262)
        }
        Controls.Add(lblStatus)

        ' Confirm button
        btnConfirm = New Button With {
            .Text = "✔  Confirm & Start",
            .Location = New Point(40, 300),
            .Size = New Size(200, 42),
            .BackColor = Color.FromArgb(26, 140, 255),
            .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat,
            .Font = New Font("Segoe UI", 11, FontStyle.Bold)
        }
        btnConfirm.FlatAppearance.BorderSize = 0
        AddHandler btnConfirm.Click, AddressOf ConfirmClick
        Controls.Add(btnConfirm)
    End Sub

    Private Sub BrowseClick(sender As Object, e As EventArgs)
        ' The Using block disposes the dialog once it closes, whether the user confirmed or
        ' cancelled.
        Using fbd As New FolderBrowserDialog()
            fbd.Description = "WeighDATA data folder select చేయండి"
            fbd.ShowNewFolderButton = True
            ' The dialog opens at D:\ only when that root exists; otherwise it keeps its own
            ' default start folder.
            If IO.Directory.Exists("D:\") Then fbd.SelectedPath = "D:\"
            If fbd.ShowDialog() = DialogResult.OK Then
                ' A WeighDATA_Data subfolder is appended to the chosen folder, so picking
                ' E:\MyData yields E:\MyData\WeighDATA_Data. Nothing is created here; the text
                ' only feeds ConfirmClick.
                txtPath.Text = IO.Path.Combine(fbd.SelectedPath, "WeighDATA_Data")
            End If
        End Using
    End Sub

    Private Sub ConfirmClick(sender As Object, e As EventArgs)
        ' Trimming first means surrounding spaces never reach SavePath. The box starts pre-filled
        ' with a default path, so the empty check below fires only if the user cleared it or left
        ' nothing but spaces.
        Dim path = txtPath.Text.Trim()

        If String.IsNullOrWhiteSpace(path) Then
            lblStatus.ForeColor = Color.FromArgb(255, 90, 90)
            lblStatus.Text = "❌  Please enter a folder path!"
            Exit Sub
        End If

        ' The result is used as a pair: the first item decides success, and the second is the text
        ' shown to the user on failure.
        Dim result = AppPathManager.SavePath(path)
        If result.Item1 Then
            lblStatus.ForeColor = Color.FromArgb(80, 220, 120)
            lblStatus.Text = $"✅  Folders created at: {path}"
            ' The 1.2-second delay keeps the success message visible. The continuation runs off
            ' the UI thread, so Invoke marshals the DialogResult assignment back onto it.
            Task.Delay(1200).ContinueWith(Sub()
                                              Me.Invoke(Sub()
                                                            DialogResult = DialogResult.OK
                                                        End Sub)
                                          End Sub)
        Else
            ' On failure the form stays open in red, so the user can correct the path and confirm
            ' again.
            lblStatus.ForeColor = Color.FromArgb(255, 90, 90)
            lblStatus.Text = "❌  " & result.Item2
        End If
    End Sub
End Class
