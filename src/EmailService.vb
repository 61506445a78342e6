' Sends a weighment slip to a customer as one HTML email through an HTTP mail API whose request
' body follows the SendGrid v3 mail send shape. The sender details, API key, endpoint and company
' name come from stored settings, which are read on every call. Files on disk become base64
' attachments, and the whole payload is serialized with Json.NET and posted with a bearer token.
' Every outcome, including missing configuration and exceptions, is reported as a Boolean rather
' than thrown.
Imports System.Net.Http
Imports System.IO
Imports Newtonsoft.Json

Public Class EmailService
    Private Shared ReadOnly _httpClient As New HttpClient()

    ''' <summary>
    ''' Returns True only when the API answers with a success status. A missing key or sender, any
    ''' exception and any non-success response all return False, so callers cannot tell these cases
    ''' apart.
    ''' </summary>
    Public Shared Async Function SendSlipEmailAsync(customerEmail As String, slipNo As String, photosFolder As String, pdfPath As String, previewImagePath As String) As Task(Of Boolean)
        Try
            Dim apiKey As String = DatabaseHelper.GetSetting("Email_API_Key", "").Trim()
            Dim senderEmail As String = DatabaseHelper.GetSetting("Email_SenderEmail", "").Trim()
            Dim senderName As String = DatabaseHelper.GetSetting("Email_SenderName", "WeighDATA")
            Dim apiUrl As String = DatabaseHelper.GetSetting("Email_API_URL", "https://api.sendgrid.com/v3/mail/send")

            ' Both values were trimmed, so a setting holding only spaces also stops the send here,
            ' before any file is read.
            If String.IsNullOrEmpty(apiKey) OrElse String.IsNullOrEmpty(senderEmail) Then
                Return False
            End If

            ' Prepare attachments
            Dim attachments As New List(Of Object)

            ' 1. PDF Slip
            If Not String.IsNullOrEmpty(pdfPath) AndAlso File.Exists(pdfPath) Then
                ' Attachments are added in a fixed order: the PDF slip, then the preview image,
                ' then each photo. A missing or empty path leaves that item out without failing
                ' the send.
                Dim pdfBytes As Byte() = File.ReadAllBytes(pdfPath)
                attachments.Add(New With {
                    .content = Convert.ToBase64String(pdfBytes),
                    .filename = $"Slip_{slipNo}.pdf",
                    .type = "application/pdf",
                    .disposition = "attachment"
                })
            End If

            ' 2. Preview Image (for direct view)
            If Not String.IsNullOrEmpty(previewImagePath) AndAlso File.Exists(previewImagePath) Then
                Dim imgBytes As Byte() = File.ReadAllBytes(previewImagePath)
                attachments.Add(New With {
                    .content = Convert.ToBase64String(imgBytes),
                    .filename = "slip_preview.jpg",
                    .type = "image/jpeg",
                    .disposition = "attachment"
                })
            End If

            ' 3. Vehicle Inside Photos
            If Directory.Exists(photosFolder) Then
                ' Only files matching *.jpg at the folder's top level are sent, and a Nothing or
                ' absent folder gives no photos.
                For Each photoFile As String In Directory.GetFiles(photosFolder, "*.jpg")
                    ' A photo that cannot be read is skipped on its own, so one unreadable file
                    ' does not cancel the email. A read failure on the PDF or preview falls to the
                    ' outer handler instead and returns False.
                    Try
                        Dim fileBytes As Byte() = File.ReadAllBytes(photoFile)
                        attachments.Add(New With {
                            .content = Convert.ToBase64String(fileBytes),
                            .filename = Path.GetFileName(photoFile),
                            .type = "image/jpeg",
                            .disposition = "attachment"
                        })
                    Catch
                    End Try
                Next
            End If

            ' The session's company name is passed as the default, and the result feeds the
            ' subject as well as the HTML heading and signature.
            Dim companyName As String = DatabaseHelper.GetSetting("Company_Name", SessionManager.CompanyName)
            ' With slipNo "1042" and a company setting of "Acme", the subject becomes "Weighment
            ' Slip - 1042 | Acme".
            Dim subject As String = $"Weighment Slip - {slipNo} | {companyName}"
            Dim htmlContent As String = $"
                <html>
                <body style='font-family: Arial, sans-serif; color: #333;'>
                    <div style='max-width: 600px; margin: auto; border: 1px solid #ddd; padding: 20px; border-radius: 10px;'>
                        <h2 style='color: #1a3353; text-align: center;'>{companyName}</h2>
                        <p>Dear Customer,</p>
                        <p>Thank you for using our services. Please find your weighment slip details below:</p>
                        <div style='background-color: #f9f9f9; padding: 15px; border-radius: 5px; text-align: center; border: 1px solid #eee;'>
                            <strong style='font-size: 16px;'>Slip Number: {slipNo}</strong><br/>
                            <p>Your official weighment slip and vehicle photos are attached to this email.</p>
                        </div>
                        <p style='margin-top: 20px;'>Regards,<br/><b>{companyName}</b></p>
                        <hr style='border: 0; border-top: 1px solid #eee; margin: 20px 0;' />
                        <p style='font-size: 12px; color: #888; text-align: center;'>This is an automatically generated email. Please do not reply.</p>
                    </div>
                </body>
                </html>"

            ' Anonymous types serialize with their declared member names, so .[to] (bracketed
            ' because To is a keyword) becomes "to". The arrays give one recipient, one HTML
            ' content part and every collected attachment, possibly none.
            Dim emailData = New With {
                .personalizations = New Object() {
                    New With {
                        .[to] = New Object() {New With {.email = customerEmail}}
                    }
                },
                .from = New With {.email = senderEmail, .name = senderName},
                .subject = subject,
                .content = New Object() {
                    New With {.type = "text/html", .value = htmlContent}
                },
                .attachments = attachments.ToArray()
            }

            Dim json As String = JsonConvert.SerializeObject(emailData)
            Dim content As New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            ' The key is read on each call and set on this request alone, so a changed setting
            ' applies from the next send and sends running at once on the shared client keep their own.
            Dim request As New HttpRequestMessage(HttpMethod.Post, apiUrl) With {.Content = content}
            request.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bearer", apiKey)
            ' Any transport failure or timeout thrown here is caught below and reported as False.
            Dim response = Await _httpClient.SendAsync(request)

            If response.IsSuccessStatusCode Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
