Imports System.Windows.Forms

Module Program
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        ' 1. Check First Run / Setup Settings
        If AppPathManager.IsFirstRun Then
            Dim setupFrm As New frmSetup()
            If setupFrm.ShowDialog() <> DialogResult.OK Then
                MessageBox.Show("Setup complete చేయకుండా WeighDATA start కాదు.", "Setup Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        End If

        ' 2. Database Initialization & Migrations (Runs every time to ensure consistency)
        DatabaseHelper.InitializeDatabase()

        ' 3. Show Splash
        Dim splash As New frmSplash()
        splash.ShowDialog()

        ' 4. License Check flow
        Dim ser = LicenseHelper.ValidateLicense()
        If Not ser.IsValid Then
            Dim actFrm As New frmActivation()
            actFrm.ShowDialog()
            ser = LicenseHelper.ValidateLicense()
            If Not ser.IsValid Then Return
        End If

        ' 5. MOVE TO LOGIN FLOW
        Application.Run(New frmLogin())
    End Sub
End Module
