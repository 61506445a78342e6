''' <summary>
''' Drives the weighing screen the way a user would and checks what it stores. Each test hosts
''' UC_Weighment in a plain form, sets its private controls and invokes its private handlers through
''' reflection. It then checks the weighments row, the parties table and the files under SlipsPath.
''' Modal dialogs that a handler opens are answered by an AnswerDialogs timer started before the
''' call and stopped after it, and refusals shown as toasts are read back from the open frmToast
''' forms.
''' </summary>
Public Class WeighmentTests

    ''' <summary>
    ''' Rows(0) throws when no slip matches, so a missing slip fails the test here.
    ''' </summary>
    Private Shared Function Row(slipNo As String) As DataRow
        Return DatabaseHelper.ExecuteQuery("SELECT * FROM weighments WHERE slip_number=@sn",
            New Dictionary(Of String, Object) From {{"@sn", slipNo}}).Rows(0)
    End Function

    ''' <summary>
    ''' Only toasts still open are seen, so a check must come soon after the handler that raised
    ''' them.
    ''' </summary>
    Private Shared Function Toasts() As List(Of String)
        Return Application.OpenForms.OfType(Of frmToast)().Select(Function(t) Ui.Field(Of Label)(t, "lblMessage").Text).ToList()
    End Function

    ''' <summary>
    ''' Party, material, rate 2.5, deduction 200 and charges 100 are fixed, so tests vary only the
    ''' vehicle and the weight.
    ''' </summary>
    Private Shared Sub FillFirst(scr As UC_Weighment, vehicle As String, weight As String)
        Ui.Field(Of TextBox)(scr, "txtVehicleNo").Text = vehicle
        Ui.Field(Of ComboBox)(scr, "cmbParty").Text = "Ravi Traders"
        Ui.Field(Of ComboBox)(scr, "cmbMaterial").Text = "Sand"
        Ui.Field(Of TextBox)(scr, "txtRate").Text = "2.5"
        Ui.Field(Of TextBox)(scr, "txtDeduction").Text = "200"
        Ui.Field(Of TextBox)(scr, "txtCharges").Text = "100"
        Ui.Field(Of TextBox)(scr, "txtWeight").Text = weight
    End Sub

    <Fact>
    Public Sub FirstThenSecondWeighmentCompletesTheSlipWithItsFiles()
        Ui.Run(Sub()
                   ' With slip 0041 already stored, the screen is expected to propose 0042 as the
                   ' next number.
                   Data.AddSlip("0041", "Old", "Sand", 9000, 3000)
                   Dim scr As New UC_Weighment()
                   Dim frm = Data.Host(scr)
                   Assert.Equal("0042", Ui.Field(Of TextBox)(scr, "txtSlipNo").Text)
                   FillFirst(scr, "AP01AB1234", "4000")
                   Ui.Call(scr, "SaveClick")
                   Assert.Equal("first_done", Row("0042")("status"))
                   ' Saving a first weighment with a new party name must also add that party as
                   ' active.
                   Assert.Equal(1L, Ui.Scalar("SELECT COUNT(*) FROM parties WHERE name='Ravi Traders' AND status=1"))

                   Dim pending = Ui.Field(Of ComboBox)(scr, "cmbPending")
                   pending.SelectedValue = "0042"
                   Ui.Field(Of TextBox)(scr, "txtSecondWeight").Text = "12000"
                   ' The first weight of 4000 and the second of 12000 must be stored as tare 4000
                   ' and gross 12000. The expected figures come from CalculateWeights rather than
                   ' constants, so they follow the service's own formula.
                   Ui.Call(scr, "SaveSecondClick")
                   Dim r = Row("0042")
                   Dim calc = WeighmentService.Instance.CalculateWeights(12000, 4000, 200, 2.5)
                   Assert.Equal("completed", r("status"))
                   Assert.Equal({12000.0, 4000.0, calc.NetWeight, calc.FinalWeight, calc.TotalAmount},
                                {r("gross_weight"), r("tare_weight"), r("net_weight"), r("final_weight"), r("amount")})
                   ' Times are kept as yyyy-MM-dd HH:mm:ss text, which sorts like time, so a
                   ' string comparison orders them.
                   Assert.True(String.Compare(r("tare_time").ToString(), r("gross_time").ToString()) <= 0)
                   Assert.True(File.Exists(Path.Combine(AppPathManager.SlipsPath, "0042", "Slip_0042.pdf")))
                   Assert.True(File.Exists(Path.Combine(AppPathManager.SlipsPath, "0042", "images", "slip_preview.jpg")))
                   ' Completing the only pending slip must empty the pending list.
                   Assert.Equal(0, pending.Items.Count)
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ManualEntrySavesBothWeighmentsWithTheDialogsTimes()
        Ui.Run(Sub()
                   ' A camera image under folder 0007\2 must end up under the new slip 0001 once
                   ' the dialog's image folder is set to 7.
                   Dim camera = Path.Combine(AppPathManager.SlipsPath, "0007", "2")
                   Directory.CreateDirectory(camera)
                   File.WriteAllBytes(Path.Combine(camera, "cam1.jpg"), {1, 2})
                   Dim scr As New UC_Weighment()
                   Dim frm = Data.Host(scr)
                   Dim t1 = New DateTime(2026, 3, 4, 10, 15, 0)
                   ' ManualClick blocks in ShowDialog, so the dialog is filled from the timer's
                   ' tick and closed by DoSave. Any other dialog is left alone.
                   Dim tmr = Ui.AnswerDialogs(Sub(f)
                                                  If TypeOf f IsNot frmManualWeight Then Return
                                                  Assert.Equal("0001", Ui.Field(Of TextBox)(f, "txtSlipNo").Text)
                                                  Ui.Field(Of TextBox)(f, "txt1stWt").Text = "3000"
                                                  Ui.Field(Of TextBox)(f, "txt2ndWt").Text = "10000"
                                                  Ui.Field(Of DateTimePicker)(f, "dtp1stDate").Value = t1.Date
                                                  Ui.Field(Of DateTimePicker)(f, "dtp1stTime").Value = t1
                                                  Ui.Field(Of TextBox)(f, "txtImageFolder").Text = "7"
                                                  Ui.Call(f, "DoSave")
                                              End Sub)
                   Ui.Call(scr, "ManualClick")
                   ' Stopping the timer here keeps later saves from being intercepted.
                   tmr.Stop()
                   Ui.Field(Of TextBox)(scr, "txtVehicleNo").Text = "TS09XY1"
                   Ui.Call(scr, "SaveClick")
                   Dim r = Row("0001")
                   Assert.Equal("completed", r("status"))
                   Assert.Equal(10000.0, r("gross_weight"))
                   Assert.Equal(3000.0, r("tare_weight"))
                   Assert.Equal("2026-03-04 10:15:00", r("tare_time"))
                   ' Only the first time is entered, yet gross_time is expected twenty minutes
                   ' after tare_time.
                   Assert.Equal("2026-03-04 10:35:00", r("gross_time"))
                   Assert.True(File.Exists(Path.Combine(AppPathManager.SlipsPath, "0001", "2", "cam1.jpg")))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub PaymentLockStopsSaveFromTheDayAfterItsDate()
        Ui.Run(Sub()
                   Dim scr As New UC_Weighment()
                   Dim frm = Data.Host(scr)
                   Dim refused = 0
                   Dim tmr = Ui.AnswerDialogs(Sub(f)
                                                  ' Each modal dialog counts as one refusal and is
                                                  ' answered Yes.
                                                  refused += 1
                                                  Data.Answer(f)
                                              End Sub)
                   ' With the lock dated yesterday, saving today must show one dialog and store
                   ' nothing.
                   DatabaseHelper.SaveSetting("PaymentLockDate", Date.Today.AddDays(-1).ToString("yyyy-MM-dd"))
                   FillFirst(scr, "AP01AB1234", "4000")
                   Ui.Call(scr, "SaveClick")
                   Assert.Equal(1, refused)
                   Assert.Equal(0L, Ui.Scalar("SELECT COUNT(*) FROM weighments"))

                   ' With the lock dated today, saving goes through with no further dialog.
                   DatabaseHelper.SaveSetting("PaymentLockDate", Date.Today.ToString("yyyy-MM-dd"))
                   Ui.Call(scr, "SaveClick")
                   tmr.Stop()
                   Assert.Equal(1, refused)
                   Assert.Equal(1L, Ui.Scalar("SELECT COUNT(*) FROM weighments"))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub MissingVehicleOrWeightIsRefused()
        Ui.Run(Sub()
                   Dim scr As New UC_Weighment()
                   Dim frm = Data.Host(scr)
                   FillFirst(scr, "", "4000")
                   Ui.Call(scr, "SaveClick")
                   ' Toasts from the first refusal may still be open, so Contains searches the
                   ' whole list.
                   Assert.Contains("Please enter the vehicle number", Toasts())
                   FillFirst(scr, "AP01AB1234", "abc")
                   Ui.Call(scr, "SaveClick")
                   Assert.Contains("Please enter a valid weight", Toasts())
                   ' Neither refusal may write a row.
                   Assert.Equal(0L, Ui.Scalar("SELECT COUNT(*) FROM weighments"))
                   frm.Close()
               End Sub)
    End Sub
End Class
