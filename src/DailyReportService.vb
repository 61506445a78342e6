' Emails a daily summary of completed weighments as an HTML message posted to an HTTP mail API.
' Something outside this class must call CheckAndSendReport often enough to land inside the
' configured minute. Each call checks whether today is due or a pending date needs retrying, then
' hands each send to a background task. SendDailyReportAsync loads settings, fetches totals
' through GetDailyReportData, renders them with BuildReportHtml and posts the JSON. Its Boolean
' result decides whether a date is stored as last sent or queued in the comma-separated pending
' list, which lives in database settings alongside one shared HttpClient.
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json

Public Class DailyReportService

    Private Shared _instance As DailyReportService
    Public Shared ReadOnly Property Instance As DailyReportService
        Get
            ' The single instance is created lazily on first access and reused by later calls.
            If _instance Is Nothing Then _instance = New DailyReportService()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Shared by every send. A request that runs past 30 seconds throws, and SendDailyReportAsync's
    ''' Catch turns that into a False result, so the date is queued as pending.
    ''' </summary>
    Private Shared ReadOnly _httpClient As New HttpClient() With {.Timeout = TimeSpan.FromSeconds(30)}

    Public Sub CheckAndSendReport()
        Try
            ' The comparison is exact and case-sensitive, so only the text "True" enables the
            ' report; "true" or a missing setting returns at once.
            If DatabaseHelper.GetSetting("DailyReport_Enabled", "False") <> "True" Then Return

            Dim reportTimeStr As String = DatabaseHelper.GetSetting("DailyReport_Time", "22:00")
            ' Parse HH:mm
            Dim parts = reportTimeStr.Split(":"c)
            ' Defaults apply when the setting does not split into exactly two parts. For example,
            ' "0730" keeps 22:00, while "7:30" gives hour 7 and minute 30.
            Dim targetHour As Integer = 22
            Dim targetMinute As Integer = 0
            If parts.Length = 2 Then
                ' A failed Integer.TryParse sets its output to 0 rather than keeping the default,
                ' so "ab:15" yields a target of 00:15.
                Integer.TryParse(parts(0), targetHour)
                Integer.TryParse(parts(1), targetMinute)
            End If

            Dim now = DateTime.Now
            ' The send only starts if this check runs during the exact target minute; a day whose
            ' minute is missed is not sent by this branch. Failed days wait as pending dates.
            Dim isTargetTime = (now.Hour = targetHour AndAlso now.Minute = targetMinute)
            ' This is the same yyyy-MM-dd form stored in DailyReport_LastSent and the pending
            ' list, so plain string comparison works against both.
            Dim todayStr As String = now.ToString("yyyy-MM-dd")

            ' Check if already sent today
            Dim lastSent As String = DatabaseHelper.GetSetting("DailyReport_LastSent", "")

            ' Matching lastSent keeps a day that was already sent successfully from going out
            ' again if the check runs more than once in the target minute.
            If isTargetTime AndAlso lastSent <> todayStr Then
                ' Run in background
                Task.Run(Async Function()
                             Try
                                 Dim sent As Boolean = Await SendDailyReportAsync(todayStr)
                                 If sent Then
                                     ' Only a successful send records the date here. That is what
                                     ' the lastSent check above compares against on the next call.
                                     DatabaseHelper.SaveSetting("DailyReport_LastSent", todayStr)
                                     Logger.LogInfo($"Daily report sent for {todayStr}")
                                 Else
                                     ' A failure joins the pending dates, after any older ones
                                     ' still waiting, so no failed day is lost.
                                     Dim waiting As String = DatabaseHelper.GetSetting("DailyReport_PendingDate", "")
                                     ' The Contains check avoids duplicates. An empty list becomes
                                     ' just today's date; otherwise today's date is appended after
                                     ' a comma, e.g. "D1" becomes "D1,D2". The first entry
                                     ' therefore stays the oldest.
                                     If Not waiting.Split(","c).Contains(todayStr) Then DatabaseHelper.SaveSetting("DailyReport_PendingDate", If(waiting = "", todayStr, waiting & "," & todayStr))
                                     Logger.LogWarning($"Daily report failed for {todayStr} — will retry")
                                 End If
                             Catch ex As Exception
                                 Logger.LogError(ex, "DailyReportService.CheckAndSendReport.Background")
                             End Try
                         End Function)
            End If

            ' ── Pending retry (failed last attempt) ────────
            ' The oldest pending date is retried on every check, not just at the target time, and
            ' only once it is no longer today, so a failure is first retried on a later day.
            Dim pendingDate As String = DatabaseHelper.GetSetting("DailyReport_PendingDate", "").Split(","c)(0)
            ' With no pending dates, Split of "" returns a single empty string, so pendingDate is
            ' empty and this branch is skipped.
            If Not String.IsNullOrEmpty(pendingDate) AndAlso pendingDate <> todayStr Then
                Task.Run(Async Function()
                             Try
                                 Dim sent As Boolean = Await SendDailyReportAsync(pendingDate)
                                 If sent Then
                                     ' The date leaves the pending dates only on success, so a
                                     ' failing retry repeats on each check.
                                     DatabaseHelper.SaveSetting("DailyReport_PendingDate", String.Join(",", DatabaseHelper.GetSetting("DailyReport_PendingDate", "").Split(","c).Where(Function(d) d <> pendingDate)))
                                     Logger.LogInfo($"Pending daily report sent for {pendingDate}")
                                 End If
                             Catch ex As Exception
                                 Logger.LogError(ex, "DailyReportService.PendingRetry")
                             End Try
                         End Function)
            End If

        Catch ex As Exception
            Logger.LogError(ex, "DailyReportService.CheckAndSendReport")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the mail API accepts the request, or when the day has no completed slips.
    ''' Returns False for missing settings, query errors, a non-success HTTP status or any
    ''' exception. Callers rely on this to decide between recording and queuing the date.
    ''' </summary>
    Public Async Function SendDailyReportAsync(reportDate As String) As Task(Of Boolean)
        Try
            ' Values are trimmed, so a setting of only spaces counts as empty in the check below.
            Dim email As String = DatabaseHelper.GetSetting("DailyReport_Email", "").Trim()

            Dim apiKey As String = DatabaseHelper.GetSetting("Email_API_Key", "").Trim()
            Dim senderEmail As String = DatabaseHelper.GetSetting("Email_SenderEmail", "").Trim()
            ' The sender name and company name fall back to "WeighDATA" when unset; the company
            ' name appears in both the subject and the HTML header.
            Dim senderName As String = DatabaseHelper.GetSetting("Email_SenderName", "WeighDATA").Trim()
            Dim companyName As String = DatabaseHelper.GetSetting("Company_Name", "WeighDATA").Trim()

            If String.IsNullOrWhiteSpace(email) OrElse String.IsNullOrWhiteSpace(apiKey) Then
                Logger.LogWarning("DailyReport: Email or API Key not configured")
                Return False
            End If

            ' ── Fetch report data ───────────────────────────
            Dim reportData = GetDailyReportData(reportDate)
            ' Nothing means a query error, which ends as a failed send. A day with no completed
            ' slips has nothing to send, so it counts as done and is not retried.
            If reportData Is Nothing Then Return False
            If reportData.SummaryRow Is Nothing Then Return True

            ' ── Send email ──────────────────────────────────
            Dim subject As String = $"📊 Daily Report — {companyName} — {FormatDate(reportDate)}"
            ' This runs only after the SummaryRow check, which matters because BuildReportHtml
            ' reads SummaryRow columns without testing for Nothing.
            Dim htmlBody As String = BuildReportHtml(companyName, reportDate, reportData)

            ' A stored Email_API_URL overrides the default endpoint. The payload shape below
            ' (personalizations, from, content) is built for that default API.
            Dim apiUrl As String = DatabaseHelper.GetSetting("Email_API_URL", "https://api.sendgrid.com/v3/mail/send")
            ' Each text goes through JsonConvert, which adds its own quotes and escaping.
            Dim payload = $"{{
                ""personalizations"": [{{
                    ""to"": [{{""email"": {JsonConvert.SerializeObject(email)}}}],
                    ""subject"": {JsonConvert.SerializeObject(subject)}
                }}],
                ""from"": {{""email"": {JsonConvert.SerializeObject(senderEmail)}, ""name"": {JsonConvert.SerializeObject(senderName)}}},
                ""content"": [{{
                    ""type"": ""text/html"",
                    ""value"": {JsonConvert.SerializeObject(htmlBody)}
                }}]
            }}"

            ' UTF-8 encoding carries the emoji and rupee sign in the subject and body intact.
            Dim content = New StringContent(payload, Encoding.UTF8, "application/json")
            ' The client is shared, so the key goes on this request alone: a target-time send and
            ' a pending retry running at once each keep their own Authorization value.
            Dim request As New HttpRequestMessage(HttpMethod.Post, apiUrl) With {.Content = content}
            request.Headers.Add("Authorization", $"Bearer {apiKey}")
            Dim response = Await _httpClient.SendAsync(request)

            ' Only the status code is checked and the response body is not read, so any non-2xx
            ' reply counts as a failed send.
            Return response.IsSuccessStatusCode

        Catch ex As Exception
            Logger.LogError(ex, "DailyReportService.SendDailyReportAsync")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the report from three queries over the same filter: the given date, the session's
    ''' BranchId and status 'completed'. Returns Nothing on error or an empty summary table, an
    ''' object with no SummaryRow when the count is zero, and full data otherwise.
    ''' </summary>
    Private Function GetDailyReportData(reportDate As String) As DailyReportData
        Try
            ' reportDate = "2026-04-02" e.g. today

            Dim branchId As Integer = SessionManager.BranchId

            ' ── Summary ──────────────────────────────────────
            Dim sumTable = DatabaseHelper.ExecuteQuery(
            "SELECT COUNT(*) as total_slips, COUNT(DISTINCT vehicle_number) as total_vehicles, SUM(final_weight) as total_net_weight, SUM(amount) as total_amount, SUM(charges) as total_charges FROM weighments WHERE weigh_date=@dt AND branch_id=@bid AND status='completed'",
            New Dictionary(Of String, Object) From {{"@dt", reportDate}, {"@bid", branchId}})

            ' ── Payment Mode Wise ─────────────────────────────
            Dim payTable = DatabaseHelper.ExecuteQuery(
            "SELECT payment_mode, COUNT(*) as slips, SUM(charges) as total_charges FROM weighments WHERE weigh_date=@dt AND branch_id=@bid AND status='completed' GROUP BY payment_mode ORDER BY total_charges DESC",
            New Dictionary(Of String, Object) From {{"@dt", reportDate}, {"@bid", branchId}})

            ' ── Material Wise ─────────────────────────────────
            Dim matTable = DatabaseHelper.ExecuteQuery(
            "SELECT material_name, " & "COUNT(*) as slips, " & "SUM(final_weight) as total_net_weight " & "FROM weighments " & "WHERE weigh_date=@dt AND branch_id=@bid AND status='completed' " & "GROUP BY material_name " & "ORDER BY total_net_weight DESC",
                New Dictionary(Of String, Object) From {
                    {"@dt", reportDate},
                    {"@bid", branchId}
                })
            ' ── Check if data exists ────────────────────────
            If sumTable Is Nothing OrElse sumTable.Rows.Count = 0 Then Return Nothing

            ' COUNT(*) yields a row even when nothing matches, so the count, not the row count,
            ' tells an empty day apart from a day with slips.
            Dim totalSlips As Integer = 0
            Integer.TryParse(sumTable.Rows(0)("total_slips").ToString(), totalSlips)
            ' Returning an object rather than Nothing separates "no slips" from a query failure,
            ' which SendDailyReportAsync treats differently.
            If totalSlips = 0 Then Return New DailyReportData() With {.ReportDate = reportDate}  ' No data — skip sending

            Return New DailyReportData() With {
                .SummaryRow = sumTable.Rows(0),
                .PaymentTable = payTable,
                .MaterialTable = matTable,
                .ReportDate = reportDate
            }

        Catch ex As Exception
            Logger.LogError(ex, "DailyReportService.GetDailyReportData")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends one HTML document in fixed order: the summary cards, optional payment and material
    ''' tables, then the footer. The opening and closing tags come from the first and last Append
    ''' calls.
    ''' </summary>
    Private Function BuildReportHtml(companyName As String,
                                      reportDate As String,
                                      data As DailyReportData) As String
        Dim sb As New StringBuilder()

        Dim totalSlips As String = data.SummaryRow("total_slips").ToString()
        Dim totalVehicles As String = data.SummaryRow("total_vehicles").ToString()
        Dim totalNetKg As Double = 0
        ' SUM columns can come back as DBNull, whose ToString is empty. TryParse then fails and
        ' leaves 0, so such a total shows as 0.
        Double.TryParse(data.SummaryRow("total_net_weight").ToString(), totalNetKg)
        Dim totalAmount As Double = 0
        Double.TryParse(data.SummaryRow("total_amount").ToString(), totalAmount)
        Dim totalCharges As Double = 0
        Double.TryParse(data.SummaryRow("total_charges").ToString(), totalCharges)

        ' Doubled braces in this interpolated string are written out as single braces, which keeps
        ' the CSS rules intact while still inserting values. F0 rounds to whole numbers, e.g.
        ' 1234.6 KG shows as 1235 KG.
        sb.Append($"
<!DOCTYPE html>
<html>
<head>
<meta charset='utf-8'>
<style>
  body {{ font-family: 'Segoe UI', Arial, sans-serif; background: #f0f4fa; margin: 0; padding: 20px; }}
  .container {{ max-width: 600px; margin: 0 auto; background: white; border-radius: 12px; overflow: hidden; box-shadow: 0 4px 20px rgba(0,0,0,0.1); }}
  .header {{ background: linear-gradient(135deg, #1a3353, #2f7ef5); color: white; padding: 24px; text-align: center; }}
  .header h1 {{ margin: 0; font-size: 22px; }}
  .header p {{ margin: 6px 0 0; opacity: 0.85; font-size: 14px; }}
  .section {{ padding: 20px 24px; }}
  .section h3 {{ color: #1a3353; font-size: 14px; text-transform: uppercase; letter-spacing: 1px; margin: 0 0 12px; border-bottom: 2px solid #2f7ef5; padding-bottom: 6px; }}
  .stat-grid {{ display: grid; grid-template-columns: repeat(2, 1fr); gap: 12px; }}
  .stat-card {{ background: #f0f4fa; border-radius: 8px; padding: 14px; text-align: center; }}
  .stat-card .value {{ font-size: 22px; font-weight: bold; color: #1a3353; }}
  .stat-card .label {{ font-size: 12px; color: #7a8caa; margin-top: 4px; }}
  table {{ width: 100%; border-collapse: collapse; font-size: 13px; }}
  th {{ background: #1a3353; color: white; padding: 10px 12px; text-align: left; }}
  td {{ padding: 9px 12px; border-bottom: 1px solid #eef0f5; }}
  tr:nth-child(even) td {{ background: #f8faff; }}
  .footer {{ background: #f0f4fa; padding: 16px 24px; text-align: center; font-size: 12px; color: #7a8caa; }}
  .badge-cash {{ background: #d1fae5; color: #065f46; padding: 2px 8px; border-radius: 4px; font-size: 11px; }}
  .badge-credit {{ background: #fee2e2; color: #991b1b; padding: 2px 8px; border-radius: 4px; font-size: 11px; }}
  .badge-upi {{ background: #dbeafe; color: #1e40af; padding: 2px 8px; border-radius: 4px; font-size: 11px; }}
</style>
</head>
<body>
<div class='container'>

  <div class='header'>
    <h1>📊 {companyName}</h1>
    <p>Daily Summary Report — {FormatDate(reportDate)}</p>
  </div>

  <div class='section'>
    <h3>Today's Overview</h3>
    <div class='stat-grid'>
      <div class='stat-card'>
        <div class='value'>{totalSlips}</div>
        <div class='label'>Total Slips</div>
      </div>
      <div class='stat-card'>
        <div class='value'>{totalVehicles}</div>
        <div class='label'>Total Vehicles</div>
      </div>
      <div class='stat-card'>
        <div class='value'>{totalNetKg:F0} KG</div>
        <div class='label'>Total Net Weight</div>
      </div>
      <div class='stat-card'>
        <div class='value'>₹{totalCharges:F0}</div>
        <div class='label'>Total Charges</div>
      </div>
    </div>
  </div>")

        ' ── Payment Mode Wise ─────────────────────────────
        If data.PaymentTable IsNot Nothing AndAlso data.PaymentTable.Rows.Count > 0 Then
            ' The section is left out entirely when the query failed or returned no rows. Rows
            ' arrive ordered by highest charges first.
            sb.Append("<div class='section'><h3>💰 Payment Mode Wise Charges</h3><table>")
            sb.Append("<tr><th>Payment Mode</th><th>Slips</th><th>Charges</th></tr>")
            For Each row As DataRow In data.PaymentTable.Rows
                ' Upper-casing makes badge matching ignore case, so "upi" shows as UPI with the
                ' blue badge. Any mode other than CASH or UPI, including an empty one, gets the
                ' credit badge.
                Dim mode As String = row("payment_mode").ToString().ToUpper()
                Dim badgeClass As String = If(
                    mode = "CASH", "badge-cash",
                    If(mode = "UPI", "badge-upi", "badge-credit"))
                Dim charges As Double = 0
                Double.TryParse(row("total_charges").ToString(), charges)
                sb.Append($"<tr><td><span class='{badgeClass}'>{mode}</span></td>")
                sb.Append($"<td>{row("slips")}</td>")
                ' Per-mode charges show two decimals, while the summary card rounds the day's
                ' total to whole rupees.
                sb.Append($"<td><strong>₹{charges:F2}</strong></td></tr>")
            Next
            sb.Append("</table></div>")
        End If

        ' ── Material Wise ─────────────────────────────────
        If data.MaterialTable IsNot Nothing AndAlso data.MaterialTable.Rows.Count > 0 Then
            sb.Append("<div class='section'><h3>📦 Material Wise Net Weight</h3><table>")
            sb.Append("<tr><th>Material</th><th>Slips</th><th>Net Weight</th></tr>")
            ' Rows arrive ordered by highest net weight first. A missing or DBNull material name
            ' renders as an empty cell.
            For Each row As DataRow In data.MaterialTable.Rows
                Dim netKg As Double = 0
                Double.TryParse(row("total_net_weight").ToString(), netKg)
                sb.Append($"<tr><td>{row("material_name")}</td>")
                sb.Append($"<td>{row("slips")}</td>")
                sb.Append($"<td><strong>{netKg:F0} KG</strong></td></tr>")
            Next
            sb.Append("</table></div>")
        End If

        ' The footer timestamp is the moment of rendering, so a pending day sent later shows when
        ' it was retried, not the report date.
        sb.Append($"
  <div class='footer'>
    Generated by WeighDATA · {DateTime.Now:dd-MM-yyyy hh:mm tt}<br>
    This is an automated daily report.
  </div>
</div>
</body>
</html>")

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Turns the stored yyyy-MM-dd date into a day, short month name, year and weekday for the
    ''' subject and header. Text that does not parse is returned unchanged.
    ''' </summary>
    Private Function FormatDate(dateStr As String) As String
        Dim d As DateTime
        If DateTime.TryParse(dateStr, d) Then
            Return d.ToString("dd MMM yyyy, dddd")
        End If
        Return dateStr
    End Function

End Class

''' <summary>
''' Query results for one report day; SummaryRow is the single aggregate row, or Nothing for a day
''' with no completed slips, and the tables may be empty.
''' </summary>
Public Class DailyReportData
    Public Property SummaryRow As DataRow
    Public Property PaymentTable As DataTable
    Public Property MaterialTable As DataTable
    ''' <summary>
    ''' Filled in both non-Nothing returns of GetDailyReportData, including the empty-day case where
    ''' the other properties stay Nothing.
    ''' </summary>
    Public Property ReportDate As String
End Class
