' Stand-in for the three outside services that WeighDATA posts to, served on 127.0.0.1 at the port
' given on the command line, writing what it receives into an outbox folder:
'   .../mail/send      the mail API: needs "Authorization: Bearer <key>"; writes each message with its
'                      attachments into outbox/mail_N/ and answers 202.
'   .../messages/chat  the WhatsApp API: needs a token; writes outbox/whatsapp_N.txt and answers {"sent":"true"}.
'   /cloud             the cloud API: stores each record as outbox/cloud/<slip_no>.json and answers
'                      {"status":"success"}, or {"status":"error"} for a record without a slip number.
' Usage: mono ServiceStub.exe <port> [outbox folder, default ./outbox]
Imports System.Net
Imports System.Text
Imports System.Web
Imports Newtonsoft.Json.Linq

Public Module StubServer

    Public Sub Main(args As String())
        Dim outbox = If(args.Length > 1, args(1), "outbox")
        Start(Integer.Parse(args(0)), outbox)
        Console.WriteLine($"Service stub on http://127.0.0.1:{args(0)}/, outbox {Path.GetFullPath(outbox)}")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts serving in the background and returns the listener, which stops it.</summary>
    Public Function Start(port As Integer, outbox As String) As HttpListener
        Directory.CreateDirectory(outbox)
        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        listener.Start()
        Dim loopThread As New Threading.Thread(Sub()
                                                   While listener.IsListening
                                                       Try
                                                           Handle(listener.GetContext(), outbox)
                                                       Catch ex As Exception When Not listener.IsListening
                                                       Catch ex As Exception
                                                           Console.Error.WriteLine(ex)
                                                       End Try
                                                   End While
                                               End Sub) With {.IsBackground = True}
        loopThread.Start()
        Return listener
    End Function

    Private Sub Handle(ctx As HttpListenerContext, outbox As String)
        Dim body As String
        Using reader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim path = ctx.Request.Url.AbsolutePath
        Dim status = 200, reply = ""
        If path.EndsWith("/mail/send") Then
            Dim auth = If(ctx.Request.Headers("Authorization"), "")
            If Not auth.StartsWith("Bearer ") OrElse auth.Substring(7).Trim() = "" Then
                status = 401 : reply = "{""error"":""missing key""}"
            Else
                SaveMail(JObject.Parse(body), outbox)
                status = 202
            End If
        ElseIf path.EndsWith("/messages/chat") Then
            Dim form = HttpUtility.ParseQueryString(body)
            If String.IsNullOrEmpty(form("token")) Then
                status = 401 : reply = "{""error"":""missing token""}"
            Else
                File.WriteAllText(NextName(outbox, "whatsapp_", ".txt"), $"To: {form("to")}{vbLf}{vbLf}{form("body")}")
                reply = "{""sent"":""true""}"
            End If
        ElseIf path.StartsWith("/cloud") Then
            Dim slipNo = CStr(JObject.Parse(body)("slip_no"))
            If String.IsNullOrEmpty(slipNo) Then
                reply = "{""status"":""error""}"
            Else
                Directory.CreateDirectory(IO.Path.Combine(outbox, "cloud"))
                File.WriteAllText(IO.Path.Combine(outbox, "cloud", slipNo & ".json"), body)
                reply = "{""status"":""success""}"
            End If
        Else
            status = 404
        End If
        ctx.Response.StatusCode = status
        Dim bytes = Encoding.UTF8.GetBytes(reply)
        ctx.Response.ContentType = "application/json"
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Private Sub SaveMail(mail As JObject, outbox As String)
        Dim folder = NextName(outbox, "mail_", "")
        Directory.CreateDirectory(folder)
        Dim person = mail("personalizations")(0)
        Dim recipients = String.Join(", ", person("to").Select(Function(t) CStr(t("email"))))
        Dim subject = CStr(If(mail("subject"), person("subject")))
        Dim text = String.Join(vbLf, mail("content").Select(Function(c) CStr(c("value"))))
        File.WriteAllText(IO.Path.Combine(folder, "message.txt"), $"To: {recipients}{vbLf}Subject: {subject}{vbLf}{vbLf}{text}")
        If mail("attachments") Is Nothing Then Return
        For Each att In mail("attachments")
            File.WriteAllBytes(IO.Path.Combine(folder, IO.Path.GetFileName(CStr(att("filename")))), Convert.FromBase64String(CStr(att("content"))))
        Next
    End Sub

    ''' <summary>The next free name prefix1, prefix2, ... in the outbox.</summary>
    Private Function NextName(outbox As String, prefix As String, ext As String) As String
        Dim n = 1
        While File.Exists(IO.Path.Combine(outbox, $"{prefix}{n}{ext}")) OrElse Directory.Exists(IO.Path.Combine(outbox, $"{prefix}{n}{ext}"))
            n += 1
        End While
        Return IO.Path.Combine(outbox, $"{prefix}{n}{ext}")
    End Function
End Module
