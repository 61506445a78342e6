''' <summary>
''' Exercises first-run folder setup, database initialisation and licence activation. The first two
''' bodies go through Ui.Run, so each starts on a new temporary data folder with an initialised
''' database and an admin session, and runs on the shared STA thread. The licence test runs directly
''' on the test thread without that fresh folder, so it clears any leftover licence file itself.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub SetupSavesTheFolderAndRefusesAnEmptyPath()
        Ui.Run(Sub()
                   Dim folder = Path.Combine(Path.GetTempPath(), "wd_setup_" & Guid.NewGuid().ToString("N"))
                   ' SavePath returns a (success, reason) tuple, and a good path gives an empty
                   ' reason. The test also expects it to create the three subfolders, clear the
                   ' first-run flag and put SlipsPath under the new folder.
                   Assert.Equal((True, ""), AppPathManager.SavePath(folder))
                   Assert.False(AppPathManager.IsFirstRun)
                   For Each name In {"database", "slips", "logs"}
                       Assert.True(Directory.Exists(Path.Combine(folder, name)))
                   Next
                   Assert.StartsWith(folder, AppPathManager.SlipsPath)

                   ' A folder under a file cannot be made: the reason comes back.
                   Dim blocker = Path.Combine(folder, "file.txt")
                   File.WriteAllText(blocker, "")
                   ' Only the reason's non-emptiness is checked, not its wording.
                   Dim failed = AppPathManager.SavePath(Path.Combine(blocker, "sub"))
                   Assert.False(failed.Item1)
                   Assert.NotEqual("", failed.Item2)

                   Dim setup As New frmSetup()
                   ' A path of only spaces must count as empty, so the screen reports it in
                   ' lblStatus instead of saving.
                   Ui.Field(Of TextBox)(setup, "txtPath").Text = "   "
                   Ui.Call(setup, "ConfirmClick")
                   Assert.Contains("Please enter a folder path", Ui.Field(Of Label)(setup, "lblStatus").Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub InitializeDatabaseTwiceKeepsOneSeedAndAddsMissingColumns()
        Ui.Run(Sub()
                   ' Recreating parties with only id and name stands in for an older schema
                   ' without status, which InitializeDatabase must add.
                   DatabaseHelper.ExecuteNonQuery("DROP TABLE parties", Nothing)
                   DatabaseHelper.ExecuteNonQuery("CREATE TABLE parties (id INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT)", Nothing)
                   DatabaseHelper.InitializeDatabase()
                   ' A second run must not reseed: still one user, an admin who must change
                   ' password, and 21 print settings.
                   DatabaseHelper.InitializeDatabase()
                   Assert.Equal(1L, Ui.Scalar("SELECT COUNT(*) FROM users"))
                   Assert.Equal(1L, Ui.Scalar("SELECT must_change_password FROM users WHERE username='admin'"))
                   Assert.Equal(21L, Ui.Scalar("SELECT COUNT(*) FROM print_settings"))
                   ' Since the table was recreated empty, the inserts are expected to return 1 and
                   ' then 2, and the UPDATE the two rows it touched.
                   Assert.Equal(1, DatabaseHelper.ExecuteNonQuery("INSERT INTO parties (name, status) VALUES ('A', 1)", Nothing))
                   Assert.Equal(2, DatabaseHelper.ExecuteNonQuery("INSERT INTO parties (name, status) VALUES ('B', 1)", Nothing))
                   Assert.Equal(2, DatabaseHelper.ExecuteNonQuery("UPDATE parties SET status=0", Nothing))
                   ' An unknown key yields the given default, and a second save to the same key
                   ' overwrites the first.
                   Assert.Equal("x", DatabaseHelper.GetSetting("Missing", "x"))
                   DatabaseHelper.SaveSetting("Company_Name", "Acme")
                   DatabaseHelper.SaveSetting("Company_Name", "Acme Weighing")
                   Assert.Equal("Acme Weighing", DatabaseHelper.GetSetting("Company_Name", ""))
               End Sub)
    End Sub

    <Fact>
    Public Sub LicenceRefusesAWrongKey()
        If File.Exists(LicenseHelper.LicensePath) Then File.Delete(LicenseHelper.LicensePath)
        Assert.Equal(LicenseHelper.ActivationStatus.NotFound, LicenseHelper.ValidateLicense().Status)
        ' A key of the right shape but wrong value gets InvalidKey, writes no licence file and
        ' leaves validation failing.
        Dim r = LicenseHelper.Activate("Customer", "ABCD-EFGH-1234-5678", Date.Today.AddYears(1))
        Assert.Equal(LicenseHelper.ActivationStatus.InvalidKey, r.Status)
        Assert.False(File.Exists(LicenseHelper.LicensePath))
        Assert.False(LicenseHelper.ValidateLicense().IsValid)
    End Sub
End Class
