' Sends WhatsApp notifications for a finished weighment through an HTTP chat-message API.
' SendWeighmentNotifications reads the on/off switches and credentials from stored settings. It
' then hands the work to a background task that normalises each phone number, builds a customer or
' owner text, and posts it through SendMessageAsync. Every post goes through one shared HttpClient
' with a 15-second timeout. Results are reported only to the logger and activity log, never back
' to the caller. TestConnectionAsync reuses the same cleaning and sending path with a fixed
' message, so credentials can be checked before use.
Imports System.Net.Http
Imports System.Text

Public Class WhatsAppService

    ''' <summary>
    ''' Lazily created shared instance. The class keeps only shared fields, so every caller works
    ''' through the same object.
    ''' </summary>
    Private Shared _instance As WhatsAppService = Nothing
    Public Shared ReadOnly Property Instance As WhatsAppService
        Get
            If _instance Is Nothing Then _instance = New WhatsAppService()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' One client is reused for every post. A request running past 15 seconds throws, is caught in
    ''' SendMessageAsync, and counts as a failed send.
    ''' </summary>
    Private Shared ReadOnly _httpClient As New HttpClient() With {.Timeout = TimeSpan.FromSeconds(15)}

    ' ==========================================================================
    ' MAIN ENTRY POINT
    ' ==========================================================================
    Public Sub SendWeighmentNotifications(
        slipNo As String, vehicleNo As String, partyName As String,
        partyMobile As String, materialName As String,
        grossWeight As Double, tareWeight As Double, netWeight As Double,
        finalWeight As Double, amount As Double, weighTime As String)

        Try
            Dim enabled As String = DatabaseHelper.GetSetting("WA_Enabled", "False")
            ' Any value other than True turns the feature off, including a missing setting, which
            ' defaults to False. The method then returns before any other setting is read.
            If enabled <> "True" Then Return

            Dim instanceId As String = DatabaseHelper.GetSetting("WA_InstanceId", "").Trim()
            Dim token As String = DatabaseHelper.GetSetting("WA_Token", "").Trim()
            Dim ownerPhone As String = DatabaseHelper.GetSetting("WA_OwnerPhone", "").Trim()
            ' Both recipient switches default to on when their setting is absent.
            Dim sendToCustomer As Boolean = DatabaseHelper.GetSetting("WA_SendToCustomer", "True") = "True"
            Dim sendToOwner As Boolean = DatabaseHelper.GetSetting("WA_SendToOwner", "True") = "True"
            Dim companyName As String = DatabaseHelper.GetSetting("Company_Name", "WeighDATA")

            ' Without an instance ID and a token no request can be built, so the method logs a
            ' warning and returns without starting the background task.
            If String.IsNullOrWhiteSpace(instanceId) OrElse String.IsNullOrWhiteSpace(token) Then
                Logger.LogWarning("WhatsApp: Instance ID or Token missing — Please configure in Settings")
                Return
            End If

            ' Fire and forget — never blocks weighment save
            Task.Run(Async Function()
                         ' The task is never awaited, so the caller returns at once. Failures
                         ' inside cannot reach the outer Catch and are logged by this inner one
                         ' instead.
                         Try
                             If sendToCustomer AndAlso Not String.IsNullOrWhiteSpace(partyMobile) Then
                                 Dim cleanPhone = CleanPhoneNumber(partyMobile)
                                 ' Recognised formats come back as 12 digits starting with 91. For
                                 ' example, 98765 43210 becomes 919876543210 and passes. A 9-digit
                                 ' entry stays 9 digits and is skipped without a log entry.
                                 If cleanPhone.Length >= 12 Then
                                     Dim custMsg = BuildCustomerMessage(companyName, slipNo, vehicleNo,
                                             partyName, netWeight, finalWeight, amount, weighTime)
                                     ' The customer send is awaited before the owner send starts,
                                     ' so the two messages go out one after the other. A failed
                                     ' customer send still lets the owner message go.
                                     Dim sent = Await SendMessageAsync(instanceId, token, cleanPhone, custMsg)
                                     If sent Then
                                         Logger.LogInfo($"WhatsApp sent to customer: {cleanPhone} slip #{slipNo}")
                                         DatabaseHelper.LogActivity("WHATSAPP_CUSTOMER",
                                             $"Slip #{slipNo} | Vehicle: {vehicleNo} | To: {cleanPhone}")
                                     End If
                                 End If
                             End If

                             If sendToOwner AndAlso Not String.IsNullOrWhiteSpace(ownerPhone) Then
                                 Dim cleanOwner = CleanPhoneNumber(ownerPhone)
                                 If cleanOwner.Length >= 12 Then
                                     Dim ownerMsg = BuildOwnerMessage(companyName, slipNo, vehicleNo,
                                             partyName, materialName, grossWeight, tareWeight,
                                             netWeight, finalWeight, amount, weighTime)
                                     Dim sent = Await SendMessageAsync(instanceId, token, cleanOwner, ownerMsg)
                                     If sent Then
                                         Logger.LogInfo($"WhatsApp sent to owner: {cleanOwner} slip #{slipNo}")
                                         ' The owner activity entry records net weight and amount
                                         ' instead of the destination number.
                                         DatabaseHelper.LogActivity("WHATSAPP_OWNER",
                                             $"Slip #{slipNo} | Vehicle: {vehicleNo} | Net: {netWeight:F0} KG | Amt: ₹{amount:F2}")
                                     End If
                                 End If
                             End If
                         Catch ex As Exception
                             Logger.LogError(ex, "WhatsAppService.Background")
                         End Try
                     End Function)

        Catch ex As Exception
            Logger.LogError(ex, "WhatsAppService.SendWeighmentNotifications")
        End Try
    End Sub

    ' ==========================================================================
    ' MESSAGE BUILDERS
    ' ==========================================================================
    Private Function BuildCustomerMessage(companyName As String, slipNo As String,
                                          vehicleNo As String, partyName As String,
                                          netWeight As Double, finalWeight As Double,
                                          amount As Double, weighTime As String) As String
        Dim sb As New StringBuilder()
        ' Asterisks around a value render it bold in WhatsApp.
        sb.AppendLine($"✅ *{companyName}*")
        sb.AppendLine("Weighment Completed!")
        sb.AppendLine("─────────────────")
        sb.AppendLine($"🎫 Slip No    : *{slipNo}*")
        sb.AppendLine($"🚛 Vehicle    : *{vehicleNo}*")
        sb.AppendLine($"👤 Party      : {partyName}")
        sb.AppendLine($"⚖️ Net Weight  : *{netWeight:F0} KG*")
        ' The final-weight line appears only when it differs from net. For example, net 12000 and
        ' final 11950 adds the line, while equal values omit it. The amount line appears only for
        ' positive amounts.
        If finalWeight <> netWeight Then sb.AppendLine($"📦 Final Wt   : *{finalWeight:F0} KG*")
        If amount > 0 Then sb.AppendLine($"💰 Amount     : *₹{amount:F2}*")
        sb.AppendLine($"🕐 Time       : {weighTime}")
        sb.AppendLine("─────────────────")
        sb.AppendLine("Thank you! 🙏")
        ' Trim removes the trailing newline left by the last AppendLine.
        Return sb.ToString().Trim()
    End Function

    ''' <summary>
    ''' Adds material, gross and tare to the customer fields, and uses the same conditional
    ''' final-weight and amount lines.
    ''' </summary>
    Private Function BuildOwnerMessage(companyName As String, slipNo As String,
                                       vehicleNo As String, partyName As String,
                                       materialName As String, grossWeight As Double,
                                       tareWeight As Double, netWeight As Double,
                                       finalWeight As Double, amount As Double,
                                       weighTime As String) As String
        Dim sb As New StringBuilder()
        sb.AppendLine($"📊 *{companyName} — Weighment Alert*")
        sb.AppendLine("══════════════════")
        sb.AppendLine($"🎫 *Slip No*    : {slipNo}")
        sb.AppendLine($"🚛 *Vehicle*    : {vehicleNo}")
        sb.AppendLine($"👤 *Party*      : {partyName}")
        sb.AppendLine($"📦 *Material*   : {materialName}")
        sb.AppendLine("──────────────────")
        sb.AppendLine($"⬆️  Gross Wt    : {grossWeight:F0} KG")
        sb.AppendLine($"⬇️  Tare Wt     : {tareWeight:F0} KG")
        sb.AppendLine($"⚖️  Net Wt      : *{netWeight:F0} KG*")
        If finalWeight <> netWeight Then sb.AppendLine($"📦 Final Wt    : *{finalWeight:F0} KG*")
        If amount > 0 Then sb.AppendLine($"💰 Amount      : *₹{amount:F2}*")
        sb.AppendLine("──────────────────")
        sb.AppendLine($"🕐 Date/Time   : {weighTime}")
        sb.AppendLine("══════════════════")
        Return sb.ToString().Trim()
    End Function

    ' ==========================================================================
    ' PHONE NUMBER CLEANER — converts to 91XXXXXXXXXX
    ' ==========================================================================
    Private Function CleanPhoneNumber(phone As String) As String
        ' Keeps only the digits, so +91 98765-43210 becomes 919876543210 and is returned unchanged
        ' by the 12-digit rule below.
        Dim digits = New String(phone.Where(Function(c) Char.IsDigit(c)).ToArray())
        If digits.Length = 10 Then Return "91" & digits
        If digits.Length = 12 AndAlso digits.StartsWith("91") Then Return digits
        ' A leading 0 is replaced by 91, so 09876543210 becomes 919876543210.
        If digits.Length = 11 AndAlso digits.StartsWith("0") Then Return "91" & digits.Substring(1)
        ' Any other length is returned as bare digits. The caller's length check then decides
        ' whether the number is used.
        Return digits
    End Function

    ' ==========================================================================
    ' CORE — Send via UltraMsg REST API
    ' ==========================================================================
    Private Async Function SendMessageAsync(
        instanceId As String, token As String,
        phone As String, message As String) As Task(Of Boolean)

        Try
            ' The base address is read from settings on every send and falls back to the built-in
            ' default when unset. The instance ID forms the first path segment.
            Dim url As String = $"{DatabaseHelper.GetSetting("WA_API_URL", "https://api.ultramsg.com")}/{instanceId}/messages/chat"
            ' Posted as form-encoded fields: the token authenticates, to is the cleaned number,
            ' and body is the message text.
            Dim content As New FormUrlEncodedContent(New Dictionary(Of String, String) From {
            {"token", token},
            {"to", phone},
            {"body", message},
            {"priority", "10"}
        })

            Dim response = Await _httpClient.PostAsync(url, content)
            Dim result = Await response.Content.ReadAsStringAsync()

            ' Success needs both a 2xx status and the text true somewhere in the response body.
            ' Anything else is logged with the status code and raw body, and returns False.
            If response.IsSuccessStatusCode AndAlso result.Contains("true") Then
                Return True
            Else
                Logger.LogWarning($"UltraMsg error [{response.StatusCode}]: {result}")
                Return False
            End If

        Catch ex As Exception
            ' Network errors and timeouts end here as False, so callers never receive an exception
            ' from a send.
            Logger.LogError(ex, "WhatsAppService.SendMessageAsync")
            Return False
        End Try
    End Function

    ' ==========================================================================
    ' TEST CONNECTION
    ' ==========================================================================
    Public Async Function TestConnectionAsync(instanceId As String,
                                               token As String, phone As String) As Task(Of Boolean)
        Try
            ' The test number is cleaned the same way but is not length-checked here, so whatever
            ' digits remain are posted.
            Dim cleanPhone = CleanPhoneNumber(phone)
            Dim msg = $"✅ *WeighDATA* WhatsApp connected!{vbCrLf}UltraMsg API working successfully. 🎉"
            ' The send result is returned directly, so the caller can report whether the entered
            ' instance ID and token work.
            Return Await SendMessageAsync(instanceId, token, cleanPhone, msg)
        Catch ex As Exception
            Logger.LogError(ex, "WhatsAppService.TestConnectionAsync")
            Return False
        End Try
    End Function

End Class
