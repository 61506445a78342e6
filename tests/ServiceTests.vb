''' <summary>
''' Runs the services that post to outside APIs against the local service stub, and judges them by
''' the files the stub writes into its outbox and by the settings and table values they leave. Cloud
''' sync is checked record by record, then again once the stub has stopped. The daily report is
''' checked for a day with slips and one without, then through its scheduled path with a failing
''' mail URL and a queue of pending dates. The slip email is tried without and with an API key,
''' WhatsApp with its switch off and on, and the settings screen through its save and WhatsApp test.
''' Every test stops its stub listener before it ends.
''' </summary>
Public Class ServiceTests

    ''' <summary>
    ''' The stub writes each mail into its own folder, mail_1, mail_2 and so on, so the folder count
    ''' equals the number of mails received.
    ''' </summary>
    Private Shared Function Mails(outbox As String) As String()
        Return Directory.GetDirectories(outbox, "mail_*")
    End Function

    <Fact>
    Public Async Function CloudSyncMarksEachRecordByTheReply() As Task
        Ui.Fresh()
        Dim stub As Net.HttpListener = Nothing
        Dim outbox = Ui.StartStub(stub)
        Data.AddSlip("0001", "Ravi", "Sand", 12000, 4000)
        ' An empty slip number makes the stub answer status error for this record.
        Data.AddSlip("", "Sita", "Rice", 9000, 3000)
        Try
            ' The call returns False even though 0001 went through; the refused record is marked
            ' sync_error and the accepted one synced.
            Assert.False(Await CloudSyncManager.Instance.SyncPendingRecords())
            Assert.Equal("synced", Ui.Scalar("SELECT sync_status FROM weighments WHERE slip_number='0001'"))
            Assert.Equal("sync_error", Ui.Scalar("SELECT sync_status FROM weighments WHERE slip_number=''"))
            ' The stub files the posted JSON under its slip number, and the net field carries
            ' 12000 − 4000 = 8000.
            Assert.Contains("""net"":8000.0", File.ReadAllText(Path.Combine(outbox, "cloud", "0001.json")))
        Finally
            stub.Stop()
        End Try
        ' With the stub stopped, the call still returns False and the new slip stays pending
        ' rather than becoming sync_error.
        Data.AddSlip("0002", "Ravi", "Sand", 5000, 1000)
        Assert.False(Await CloudSyncManager.Instance.SyncPendingRecords())
        Assert.Equal("pending", Ui.Scalar("SELECT sync_status FROM weighments WHERE slip_number='0002'"))
    End Function

    <Fact>
    Public Async Function DailyReportMailsTheDaysTotalsOnceInItsMinute() As Task
        Ui.Fresh()
        Dim stub As Net.HttpListener = Nothing
        Dim outbox = Ui.StartStub(stub)
        DatabaseHelper.SaveSetting("Email_API_Key", "key1")
        DatabaseHelper.SaveSetting("Email_SenderEmail", "office@example.com")
        DatabaseHelper.SaveSetting("DailyReport_Email", "owner@example.com")
        ' Two complete slips carry 300 (cash) and 150 (UPI) after the rate; the incomplete third
        ' slip is left out of the report.
        Data.AddSlip("0001", "Ravi", "Sand", 12000, 4000, 200, 2.5, 300, "CASH")
        Data.AddSlip("0002", "Sita", "Rice", 9000, 3000, 0, 1, 150, "UPI")
        Data.AddSlip("0003", "Sita", "Rice", 5000, 0, complete:=False)
        Dim today = DateTime.Now.ToString("yyyy-MM-dd")
        Try
            ' A day with no completed slips has nothing to send and counts as done.
            Assert.True(Await DailyReportService.Instance.SendDailyReportAsync("2001-01-01"))
            Assert.Empty(Mails(outbox))
            ' Today's mail counts the two complete slips, a final weight of 7800 + 6000 = 13800
            ' KG, and ₹450, the sum of 300 and 150.
            Assert.True(Await DailyReportService.Instance.SendDailyReportAsync(today))
            Dim mail = File.ReadAllText(Path.Combine(Mails(outbox).Single(), "message.txt"))
            Assert.Contains("To: owner@example.com", mail)
            Assert.Contains("<div class='value'>2</div>", mail)
            Assert.Contains($"{13800:F0} KG", mail)
            Assert.Contains($"₹{450:F0}", mail)

            ' The report time is set to the current minute below, so near the end of a minute the
            ' test waits 16 s to keep all the scheduled checks inside one minute.
            If DateTime.Now.Second > 45 Then Threading.Thread.Sleep(16000)
            DatabaseHelper.SaveSetting("DailyReport_Enabled", "True")
            DatabaseHelper.SaveSetting("DailyReport_Time", DateTime.Now.ToString("HH:mm"))
            ' With the mail API down, today's failure waits behind an older failed day.
            Dim url = DatabaseHelper.GetSetting("Email_API_URL", "")
            DatabaseHelper.SaveSetting("Email_API_URL", "http://127.0.0.1:9/v3/mail/send")
            ' Moving slip 0002 to 2001-01-02 gives the older pending day a slip to report.
            DatabaseHelper.ExecuteNonQuery("UPDATE weighments SET weigh_date='2001-01-02' WHERE slip_number='0002'", Nothing)
            DatabaseHelper.SaveSetting("DailyReport_PendingDate", "2001-01-02")
            DailyReportService.Instance.CheckAndSendReport()
            ' After a failing check, the pending list holds the older date first, with today
            ' appended after a comma.
            Assert.True(Ui.WaitFor(Function() DatabaseHelper.GetSetting("DailyReport_PendingDate", "") = "2001-01-02," & today))
            DatabaseHelper.SaveSetting("Email_API_URL", url)
            ' With the URL restored, one check works through the queue, and the test expects
            ' LastSent and PendingDate both to read today.
            DailyReportService.Instance.CheckAndSendReport()
            Assert.True(Ui.WaitFor(Function() DatabaseHelper.GetSetting("DailyReport_LastSent", "") = today AndAlso
                                              DatabaseHelper.GetSetting("DailyReport_PendingDate", "") = today))
            ' A third check in the same minute must send nothing more. The half-second sleep gives
            ' any stray send time to land, and the three mails are the earlier manual one plus the
            ' two queued days.
            DailyReportService.Instance.CheckAndSendReport()
            Threading.Thread.Sleep(500)
            Assert.Equal(3, Mails(outbox).Length)
        Finally
            stub.Stop()
        End Try
    End Function

    <Fact>
    Public Async Function SlipEmailCarriesThePdfPreviewAndPhotosOnlyWithAKey() As Task
        Ui.Fresh()
        Dim stub As Net.HttpListener = Nothing
        Dim outbox = Ui.StartStub(stub)
        Dim photos = Path.Combine(AppPathManager.SlipsPath, "0001", "1")
        Directory.CreateDirectory(photos)
        File.WriteAllBytes(Path.Combine(photos, "cam1.jpg"), {1, 2, 3})
        Dim pdf = Path.Combine(AppPathManager.SlipsPath, "0001", "Slip_0001.pdf")
        File.WriteAllText(pdf, "%PDF-1.4")
        Dim preview = Path.Combine(AppPathManager.SlipsPath, "0001", "slip_preview.jpg")
        File.WriteAllBytes(preview, {9, 9})
        Try
            ' Without an API key, no mail reaches the stub and the call returns False.
            Assert.False(Await EmailService.SendSlipEmailAsync("cust@example.com", "0001", photos, pdf, preview))
            Assert.Empty(Mails(outbox))
            DatabaseHelper.SaveSetting("Email_API_Key", "key1")
            DatabaseHelper.SaveSetting("Email_SenderEmail", "office@example.com")
            Assert.True(Await EmailService.SendSlipEmailAsync("cust@example.com", "0001", photos, pdf, preview))
            Dim folder = Mails(outbox).Single()
            ' Ordinal order puts the capital S of Slip_0001.pdf ahead of the lowercase names. The
            ' folder holds the PDF, the photo from the photos folder, the preview and the stub's
            ' message text.
            Assert.Equal({"Slip_0001.pdf", "cam1.jpg", "message.txt", "slip_preview.jpg"},
                         Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n, StringComparer.Ordinal))
            ' The PDF bytes come through the Base64 round trip unchanged.
            Assert.Equal("%PDF-1.4", File.ReadAllText(Path.Combine(folder, "Slip_0001.pdf")))
            Assert.Contains("Subject: Weighment Slip - 0001", File.ReadAllText(Path.Combine(folder, "message.txt")))
        Finally
            stub.Stop()
        End Try
    End Function

    <Fact>
    Public Sub WhatsAppSendsToCustomerAndOwnerOnlyWhenEnabled()
        Ui.Fresh()
        Dim stub As Net.HttpListener = Nothing
        Dim outbox = Ui.StartStub(stub)
        DatabaseHelper.SaveSetting("WA_InstanceId", "inst1")
        DatabaseHelper.SaveSetting("WA_Token", "tok1")
        DatabaseHelper.SaveSetting("WA_OwnerPhone", "98480 12345")
        Dim send = Sub() WhatsAppService.Instance.SendWeighmentNotifications("0001", "AP01AB1234", "Ravi", "9876543210", "Sand",
                                                                            12000, 4000, 8000, 7800, 19500, "15-12-2026 10:00")
        Try
            ' With WA_Enabled unset this call must send nothing, or the count below would reach
            ' three.
            send()
            DatabaseHelper.SaveSetting("WA_Enabled", "True")
            send()
            ' Waiting for two files and then another half second lets a late third message show up
            ' before the count is checked.
            Assert.True(Ui.WaitFor(Function() Directory.GetFiles(outbox, "whatsapp_*").Length >= 2))
            Threading.Thread.Sleep(500)
            Dim msgs = Directory.GetFiles(outbox, "whatsapp_*").OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f)).ToList()
            Assert.Equal(2, msgs.Count)
            ' Numbers reach the API with spaces removed and 91 in front: 9876543210 becomes
            ' 919876543210 and 98480 12345 becomes 919848012345. The customer's message is written
            ' before the owner's.
            Assert.StartsWith("To: 919876543210", msgs(0))
            Assert.Contains("Weighment Completed", msgs(0))
            Assert.StartsWith("To: 919848012345", msgs(1))
            Assert.Contains("Weighment Alert", msgs(1))
        Finally
            stub.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SettingsScreenSavesWhatIsTypedAndTestsWhatsApp()
        Ui.Run(Sub()
                   Dim stub As Net.HttpListener = Nothing
                   Dim outbox = Ui.StartStub(stub)
                   Dim screen As New UC_Settings()
                   Dim frm = Data.Host(screen)
                   ' The screen keeps one text box per setting key in _boxes.
                   Dim boxes = Ui.Field(Of Dictionary(Of String, TextBox))(screen, "_boxes")
                   ' On a fresh database the report-time box shows 22:00, and the URL box shows
                   ' the stored WA_API_URL.
                   Assert.Equal("22:00", boxes("DailyReport_Time").Text)
                   Assert.Equal(DatabaseHelper.GetSetting("WA_API_URL", ""), boxes("WA_API_URL").Text)
                   boxes("DailyReport_Time").Text = "21:30"
                   boxes("Company_Name").Text = " Acme Weighing "
                   Ui.Call(screen, "SaveClick")
                   Assert.Equal("21:30", DatabaseHelper.GetSetting("DailyReport_Time", ""))
                   ' The company name is saved with its surrounding spaces trimmed.
                   Assert.Equal("Acme Weighing", DatabaseHelper.GetSetting("Company_Name", ""))

                   ' The test doesn't save these values before the click, yet the message that
                   ' reaches the stub carries the typed owner number.
                   boxes("WA_InstanceId").Text = "inst9"
                   boxes("WA_Token").Text = "tok9"
                   boxes("WA_OwnerPhone").Text = "9848012345"
                   Dim answered = 0
                   Dim tmr = Ui.AnswerDialogs(Sub(f)
                                                  answered += 1
                                                  Data.Answer(f)
                                              End Sub)
                   Ui.Call(screen, "TestWhatsAppClick")
                   ' The callback counts each form it is handed, and the wait ends once one has
                   ' arrived.
                   Assert.True(Ui.WaitFor(Function() answered > 0))
                   tmr.Stop()
                   stub.Stop()
                   ' Exactly one message arrives: the WhatsApp test goes only to the owner number.
                   Dim msg = File.ReadAllText(Directory.GetFiles(outbox, "whatsapp_*").Single())
                   Assert.StartsWith("To: 919848012345", msg)
                   Assert.Contains("WhatsApp connected", msg)
                   frm.Close()
               End Sub)
    End Sub
End Class
