Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test body on its own UI thread over a fresh data folder, and reaches a screen's
''' private handlers and controls the way its own events do.
''' </summary>
Public Module Ui
    Private ReadOnly _queue As New Collections.Concurrent.BlockingCollection(Of Action)
    Private _uiThread As Thread

    ''' <summary>
    ''' Runs Fresh, then body on the one STA thread that all tests share, as WinForms keeps a single thread's
    ''' message loop for its synchronisation context.
    ''' </summary>
    Public Sub Run(body As Action)
        Fresh()
        If _uiThread Is Nothing Then
            _uiThread = New Thread(Sub()
                                       For Each work In _queue.GetConsumingEnumerable()
                                           work()
                                       Next
                                   End Sub) With {.IsBackground = True}
            _uiThread.SetApartmentState(ApartmentState.STA)
            _uiThread.Start()
        End If
        Dim err As Exception = Nothing
        Using done As New ManualResetEventSlim()
            _queue.Add(Sub()
                           Try
                               body()
                           Catch ex As Exception
                               err = ex
                           Finally
                               done.Set()
                           End Try
                       End Sub)
            done.Wait()
        End Using
        If err IsNot Nothing Then ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>A new data folder with an initialised database and a logged-in admin session.</summary>
    Public Sub Fresh()
        Dim folder = Path.Combine(Path.GetTempPath(), "wd_test_" & Guid.NewGuid().ToString("N"))
        Assert.True(AppPathManager.SavePath(folder).Item1)
        DatabaseHelper.InitializeDatabase()
        SessionManager.UserId = 1 : SessionManager.BranchId = 1 : SessionManager.CompanyId = 1
    End Sub

    ''' <summary>
    ''' Starts the service stub on a free port with an outbox in the data folder, and points the
    ''' mail, WhatsApp and cloud settings at it. Returns the outbox; stop the listener when done.
    ''' </summary>
    Public Function StartStub(ByRef listener As Net.HttpListener) As String
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim outbox = Path.Combine(AppPathManager.DataPath, "outbox")
        listener = ServiceStub.StubServer.Start(port, outbox)
        DatabaseHelper.SaveSetting("Email_API_URL", $"http://127.0.0.1:{port}/v3/mail/send")
        DatabaseHelper.SaveSetting("WA_API_URL", $"http://127.0.0.1:{port}")
        DatabaseHelper.SaveSetting("Company_CloudURL", $"http://127.0.0.1:{port}/cloud")
        Return outbox
    End Function

    Public Function Field(Of T)(owner As Object, name As String) As T
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim f = owner.GetType().GetField(name, flags)
        Return CType(If(f IsNot Nothing, f.GetValue(owner), owner.GetType().GetProperty(name, flags).GetValue(owner)), T)
    End Function

    ''' <summary>Calls a private handler with (Nothing, Nothing), as its event would.</summary>
    Public Function [Call](owner As Object, name As String) As Object
        Return owner.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(owner, {Nothing, EventArgs.Empty})
    End Function

    ''' <summary>Presses a key on a control, as the keyboard does.</summary>
    Public Sub Key(ctrl As Control, key As Keys)
        ctrl.GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, {New KeyEventArgs(key)})
        Application.DoEvents()
    End Sub

    ''' <summary>Pumps messages until cond holds or ten seconds pass.</summary>
    Public Function WaitFor(cond As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim until = DateTime.Now.AddSeconds(seconds)
        While Not cond()
            If DateTime.Now > until Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>
    ''' Answers the modal dialogs that open while the returned timer runs: each open form other
    ''' than the ones already open is handed to answer, which closes it.
    ''' </summary>
    Public Function AnswerDialogs(answer As Action(Of Form)) As System.Windows.Forms.Timer
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                     If Not before.Contains(f) AndAlso f.Visible AndAlso f.Modal Then answer(f)
                                 Next
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    Public Function Scalar(sql As String) As Object
        Return DatabaseHelper.ExecuteScalar(sql, Nothing)
    End Function
End Module

Public Module Data
    ''' <summary>Records a slip's first and second weighments through WeighmentService.</summary>
    Public Sub AddSlip(slip As String, party As String, material As String, gross As Double, tare As Double,
                       Optional deduction As Double = 0, Optional rate As Double = 0, Optional charges As Double = 0,
                       Optional mode As String = "CASH", Optional complete As Boolean = True)
        Dim svc = WeighmentService.Instance
        Assert.True(svc.SaveFirstWeighment(New Dictionary(Of String, Object) From {
            {"@cid", 1}, {"@bid", SessionManager.BranchId}, {"@sn", slip}, {"@type", "LOAD"}, {"@vid", 0}, {"@veh", "AP01" & slip},
            {"@vtid", 0}, {"@vtype", "Lorry"}, {"@pid", 0}, {"@party", party}, {"@mob", "9876543210"}, {"@spid", 0}, {"@sub", ""},
            {"@mid", 0}, {"@mat", material}, {"@gross", gross}, {"@dt", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")},
            {"@net", 0}, {"@deduct", deduction}, {"@final", 0}, {"@pmode", mode}, {"@chg", charges},
            {"@nobags", 0}, {"@bagwt", 0}}))
        If Not complete Then Return
        Dim calc = svc.CalculateWeights(gross, tare, deduction, rate)
        Assert.True(svc.UpdateSecondWeighment(slip, SessionManager.BranchId, New Dictionary(Of String, Object) From {
            {"@gross", gross}, {"@tare", tare}, {"@net", calc.NetWeight}, {"@deduct", deduction}, {"@final", calc.FinalWeight},
            {"@rate", rate}, {"@amt", calc.TotalAmount}, {"@gt", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")},
            {"@tt", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")}, {"@nobags", 0}, {"@bagwt", 0}}))
    End Sub

    ''' <summary>Shows a screen in a form, as the main window's content area does.</summary>
    Public Function Host(screen As Control) As Form
        Dim frm As New Form With {.Size = New Size(1200, 800)}
        screen.Dock = DockStyle.Fill
        frm.Controls.Add(screen)
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Answers a message box with Yes, or a save dialog with the given file.</summary>
    Public Sub Answer(f As Form, Optional saveAs As String = Nothing)
        Dim save = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Save")
        If save IsNot Nothing AndAlso saveAs IsNot Nothing Then
            f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text.EndsWith(".xlsx")).Text = saveAs
            save.PerformClick()
        Else
            f.DialogResult = DialogResult.Yes
        End If
    End Sub
End Module
