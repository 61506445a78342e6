Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Single shared instance that renders weighment slips and sends them to a printer, a PDF file or a
''' JPEG preview; all three outputs draw through RenderSlip, so a layout change made there reaches
''' every output.
''' </summary>
Public Class PrintService
    Private Shared _instance As PrintService
    Public Shared ReadOnly Property Instance As PrintService
        Get
            ' Created on first access and then reused; the class keeps no per-slip state, so each
            ' call works only from its arguments and database lookups.
            If _instance Is Nothing Then _instance = New PrintService()
            Return _instance
        End Get
    End Property

    ' --- Common Rendering Logic ---
    Public Sub RenderSlip(g As Graphics, row As DataRow, isDuplicate As Boolean)
        ' RenderSlip draws one page in fixed coordinates laid out for an 827-wide, 1169-high page;
        ' a Nothing row leaves the Graphics untouched.
        If row Is Nothing Then Return

        ' These fonts and the centring format serve the fixed header, signature and footer text,
        ' and the Finally block releases them even when a draw call or settings lookup throws.
        Dim fontTitle As New Font("Segoe UI", 16, FontStyle.Bold)
        Dim fontData As New Font("Segoe UI", 10, FontStyle.Regular)
        Dim fontHead As New Font("Segoe UI", 12, FontStyle.Bold)
        Dim sf As New StringFormat() With {.Alignment = StringAlignment.Center}

        Try
            Dim marginX As Integer = 50
            ' The content band runs from x 50 to 777 (50 + 727), leaving a 50-unit margin on each
            ' side of the 827-wide page the callers supply.
            Dim paperWidth As Integer = 727
            Dim currentY As Integer = 0

            ' HEADER
            Dim companyName As String = DatabaseHelper.GetSetting("Company_Name", SessionManager.CompanyName)
            Dim companyAddress As String = DatabaseHelper.GetSetting("Company_Address", "")
            Dim companyPhone As String = DatabaseHelper.GetSetting("Company_Phone", "")
            Dim logoPath As String = DatabaseHelper.GetCompanyLogoPath()

            ' A missing or unreadable logo is skipped without stopping the slip; the logo sits
            ' 80x80 at the top left, while name, address and phone are centred across the whole
            ' band.
            If File.Exists(logoPath) Then
                Try
                    Using img As Image = Image.FromFile(logoPath)
                        g.DrawImage(img, marginX, 20, 80, 80)
                    End Using
                Catch : End Try
            End If

            g.DrawString(companyName, fontTitle, Brushes.Black, New RectangleF(marginX, 30, paperWidth, 40), sf)
            If Not String.IsNullOrEmpty(companyAddress) Then
                g.DrawString(companyAddress, fontData, Brushes.Black, New RectangleF(marginX, 70, paperWidth, 20), sf)
            End If
            If Not String.IsNullOrEmpty(companyPhone) Then
                g.DrawString("Mobile No: " & companyPhone, fontData, Brushes.Black, New RectangleF(marginX, 90, paperWidth, 20), sf)
            End If

            ' The print date sits at y 120, inside the strip between the dividers drawn at y 115
            ' and y 145.
            g.DrawString("Print Date :  " & DateTime.Now.ToString("dd-MM-yyyy hh:mm tt"), fontData, Brushes.Black, 560, 120)

            ' Reprints are labelled in red and first copies in dark green at the top right.
            Dim copyText As String = If(isDuplicate, "DUPLICATE COPY", "ORIGINAL COPY")
            Dim copyBrush As Brush = If(isDuplicate, Brushes.Red, Brushes.DarkGreen)
            g.DrawString(copyText, fontHead, copyBrush, 630, 90)

            currentY = 115
            g.DrawLine(Pens.Black, marginX, currentY, marginX + paperWidth, currentY)
            currentY = 145
            g.DrawLine(Pens.Black, marginX, currentY, marginX + paperWidth, currentY)

            ' DATA GRID FROM PRINT_SETTINGS
            Dim keyNames As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                {"slip_number", "Serial No                         :"}, {"weighment_type", "Weighment Type :"},
                {"vehicle_number", "Vehicle No                      :"}, {"vehicle_type", "Vehicle Type        :"},
                {"party_name", "Party / Customer Name  :"}, {"sub_party", "Sub - Party          :"},
                {"phone", "Phone                            :"}, {"material_name", "Material               :"},
                {"gross_weight", "Gross Weight             :"}, {"gross_time", " "},
                {"tare_weight", "Tare Weight               :"}, {"tare_time", " "},
                {"net_weight", "Net Weight                :"}, {"deduction_weight", "Deduction Weight     :"},
                {"no_of_bags", "No of Bags               :"}, {"bag_weight", "Bag Weight               :"},
                {"final_weight", "Final Net Weight       :"}, {"rate", "Rate             :"}, {"amount", "Amount       :"},
                {"charges", "Charges       :"}, {"payment_mode", "Payment Mode   :"}
            }

            ' Keys here must match keyNames and the field_name values in print_settings;
            ' weighment_type reads the weigh_type column and phone reads mobile. Weights get " kg"
            ' and money fields "/-" appended to whatever SafeGet returns, so the suffix still
            ' prints when the value is blank.
            Dim keyValues As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                {"slip_number", CommonHelper.Instance.SafeGet(row, "slip_number")},
                {"weighment_type", CommonHelper.Instance.SafeGet(row, "weigh_type")},
                {"vehicle_number", CommonHelper.Instance.SafeGet(row, "vehicle_number")},
                {"vehicle_type", CommonHelper.Instance.SafeGet(row, "vehicle_type")},
                {"party_name", CommonHelper.Instance.SafeGet(row, "party_name")},
                {"sub_party", CommonHelper.Instance.SafeGet(row, "sub_party")},
                {"phone", CommonHelper.Instance.SafeGet(row, "mobile")},
                {"material_name", CommonHelper.Instance.SafeGet(row, "material_name")},
                {"gross_weight", CommonHelper.Instance.SafeGet(row, "gross_weight") & " kg"},
                {"gross_time", CommonHelper.Instance.FormatDbDateTime(CommonHelper.Instance.SafeGet(row, "gross_time"))},
                {"tare_weight", CommonHelper.Instance.SafeGet(row, "tare_weight") & " kg"},
                {"tare_time", CommonHelper.Instance.FormatDbDateTime(CommonHelper.Instance.SafeGet(row, "tare_time"))},
                {"net_weight", CommonHelper.Instance.SafeGet(row, "net_weight") & " kg"},
                {"deduction_weight", CommonHelper.Instance.SafeGet(row, "deduction_weight") & " kg"},
                {"no_of_bags", CommonHelper.Instance.SafeGet(row, "no_of_bags")},
                {"bag_weight", CommonHelper.Instance.SafeGet(row, "bag_weight") & " kg"},
                {"final_weight", CommonHelper.Instance.SafeGet(row, "final_weight") & " kg"},
                {"rate", CommonHelper.Instance.SafeGet(row, "rate") & "/-"},
                {"amount", CommonHelper.Instance.SafeGet(row, "amount") & "/-"},
                {"charges", CommonHelper.Instance.SafeGet(row, "charges") & "/-"},
                {"payment_mode", CommonHelper.Instance.SafeGet(row, "payment_mode")}
            }

            For Each kvp As KeyValuePair(Of String, String) In keyValues
                Dim fieldName As String = kvp.Key
                ' Bag count and bag weight appear only when the Company_BagMode setting is exactly
                ' the string "True"; any other value, including "true", hides both.
                Dim isBagMode As Boolean = (DatabaseHelper.GetSetting("Company_BagMode", "False") = "True")
                If (fieldName = "no_of_bags" Or fieldName = "bag_weight") And Not isBagMode Then Continue For

                Dim valText As String = kvp.Value
                Dim configSql As String = "SELECT * FROM print_settings WHERE field_name=@fn"
                ' Each field's layout comes from its own print_settings row, and only the first
                ' matching row is used. A field with no row is not drawn at all. Label and value
                ' have separate visibility flags (1 shows), font size, bold flag and absolute x/y,
                ' so a value can appear without its label or the reverse.
                Dim configTable As DataTable = DatabaseHelper.ExecuteQuery(configSql, New Dictionary(Of String, Object) From {{"@fn", fieldName}})

                If configTable.Rows.Count > 0 Then
                    Dim configRow As DataRow = configTable.Rows(0)
                    If Convert.ToInt32(configRow("label_is_visible")) = 1 Then
                        Using lFont As New Font("Segoe UI", Convert.ToInt32(configRow("label_font_size")), If(Convert.ToInt32(configRow("label_is_bold")) = 1, FontStyle.Bold, FontStyle.Regular))
                            ' A field missing from keyNames gets an empty label; gross_time and
                            ' tare_time map to a single space, so only their formatted timestamps
                            ' show, at their own configured positions.
                            g.DrawString(If(keyNames.ContainsKey(fieldName), keyNames(fieldName), ""), lFont, Brushes.Black, Convert.ToInt32(configRow("label_x")), Convert.ToInt32(configRow("label_y")))
                        End Using
                    End If
                    If Convert.ToInt32(configRow("data_is_visible")) = 1 Then
                        Using dFont As New Font("Segoe UI", Convert.ToInt32(configRow("data_font_size")), If(Convert.ToInt32(configRow("data_is_bold")) = 1, FontStyle.Bold, FontStyle.Regular))
                            g.DrawString(valText, dFont, Brushes.Black, Convert.ToInt32(configRow("data_x")), Convert.ToInt32(configRow("data_y")))
                        End Using
                    End If
                End If
            Next

            ' SIGNATURES & DIVIDERS
            g.DrawLine(Pens.Black, marginX, 245, marginX + paperWidth, 245)
            ' These dividers, like the one at y 245, use fixed coordinates that print_settings
            ' does not move. The signature lines at y 490 span x 50 to 200 on the left and x 600
            ' to 777 on the right.
            g.DrawLine(Pens.Black, marginX, 420, marginX + paperWidth, 420)
            g.DrawLine(Pens.Black, marginX, 455, marginX + paperWidth, 455)
            g.DrawLine(Pens.Black, marginX, 490, marginX + 150, 490)
            g.DrawString("Operator Signature", fontData, Brushes.Black, marginX + 20, 490)
            g.DrawLine(Pens.Black, marginX + 550, 490, marginX + paperWidth, 490)
            g.DrawString("Customer Signature", fontData, Brushes.Black, marginX + 580, 490)

            ' EVIDENCE IMAGES
            Dim cameraMode As String = DatabaseHelper.GetSetting("Camera_Mode", "4 Cameras")
            ' "2 Cameras" gives two 320-wide images per row; any other value, including the
            ' default "4 Cameras", gives three 220-wide images. With three, c = 3 gives drawX 70 +
            ' 2 × 240 = 550, ending at 770, inside the 777 edge.
            Dim camsPerRow As Integer = If(cameraMode = "2 Cameras", 2, 3)
            Dim imgWidth As Integer = If(cameraMode = "2 Cameras", 320, 220)
            Dim imgCols As Integer = If(cameraMode = "2 Cameras", 2, 3)
            Dim imgHeight As Integer = 160
            Dim imgGapX As Integer = 20
            Dim imgGapY As Integer = 20
            Dim imgStartX As Integer = marginX + 20
            Dim imgStartY As Integer = 530

            ' A completed weighment gets a second image row, read from the folder named 2; other
            ' statuses get one. Row 2 starts at y 530 + 180 = 710 and ends at 870, above the
            ' footer line at 1020.
            Dim rowsNeeded As Integer = If(CommonHelper.Instance.SafeGet(row, "status") = "completed", 2, 1)
            For r As Integer = 1 To rowsNeeded
                For c As Integer = 1 To camsPerRow
                    ' Because camsPerRow and imgCols are always equal, colIdx is simply c - 1.
                    Dim colIdx As Integer = (c - 1) Mod imgCols
                    Dim drawX As Integer = imgStartX + (colIdx * (imgWidth + imgGapX))
                    Dim drawY As Integer = imgStartY + ((r - 1) * (imgHeight + imgGapY))

                    ' Images are read from SlipsPath\<slip_number>\<row>\cam<c>.jpg. A missing
                    ' file shows as a grey outlined box with an R/C label, while a file that
                    ' exists but fails to load leaves the slot blank.
                    Dim imgPath As String = Path.Combine(AppPathManager.SlipsPath, CommonHelper.Instance.SafeGet(row, "slip_number"), r.ToString(), $"cam{c}.jpg")
                    If File.Exists(imgPath) Then
                        Try
                            Using img As Image = Image.FromFile(imgPath)
                                g.DrawImage(img, drawX, drawY, imgWidth, imgHeight)
                            End Using
                        Catch : End Try
                    Else
                        g.DrawRectangle(Pens.Gray, drawX, drawY, imgWidth, imgHeight)
                        g.DrawString($"R{r} C{c} Not Found", fontData, Brushes.Gray, drawX + 40, drawY + 60)
                    End If
                Next
            Next

            ' FOOTER
            g.DrawLine(Pens.Black, marginX, 1020, marginX + paperWidth, 1020)
            ' The footer text sits at y 1030 and 1050, below the closing line and within the
            ' 1169-high page.
            g.DrawString("*This is computer generated weighment slip ", fontData, Brushes.Gray, marginX + 250, 1030)
            g.DrawString("- Powered by Sample Vendor Ltd, +91 00000 00000. | copyrights @ WeighDATA - 2026", fontData, Brushes.Gray, marginX + 60, 1050)
        Finally
            fontTitle.Dispose() : fontData.Dispose() : fontHead.Dispose() : sf.Dispose()
        End Try
    End Sub

    ' --- 1. Universal Print Function ---
    Public Sub PrintSlip(slipNo As String, isDuplicate As Boolean)
        ' Any failure from the lookup through printing is shown to the user in a message box
        ' rather than raised to the caller.
        Try
            ' The lookup is limited to the session's branch, so the same slip number in another
            ' branch counts as not found; only the first matching row is printed.
            Dim sql As String = "SELECT * FROM weighments WHERE slip_number=@sn AND branch_id=@bid"
            Dim dt As DataTable = DatabaseHelper.ExecuteQuery(sql, New Dictionary(Of String, Object) From {{"@sn", slipNo}, {"@bid", SessionManager.BranchId}})

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                MsgBox("Slip Number not found!", vbCritical) : Return
            End If
            Dim row As DataRow = dt.Rows(0)

            Dim pd As New PrintDocument()
            ' PaperSize takes hundredths of an inch, so 827 × 1169 is 8.27 × 11.69 in, an A4 sheet
            ' matching the coordinates RenderSlip draws in.
            Dim customSize As New PaperSize("A4", 827, 1169)
            pd.DefaultPageSettings.PaperSize = customSize

            ' The handler draws a single page and never sets HasMorePages, so each job prints one
            ' page; the lambda captures the row and the copy flag for when the printer requests
            ' the page.
            AddHandler pd.PrintPage, Sub(s, e) RenderSlip(e.Graphics, row, isDuplicate)

            Dim ppd As New PrintDialog With {.Document = pd}
            ' Printing runs only if the user confirms the dialog; cancelling returns quietly.
            If ppd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        Catch ex As Exception
            MsgBox("Printing Error: " & ex.Message, vbCritical)
        End Try
    End Sub

    ' --- 2. PDF Logic ---
    Public Function GeneratePDF(slipNo As String) As String
        ' Returns the PDF path, or an empty string when the slip is not in the current branch or
        ' any step fails; errors are logged, not shown.
        Try
            Dim sql As String = "SELECT * FROM weighments WHERE slip_number=@sn AND branch_id=@bid"
            Dim dt As DataTable = DatabaseHelper.ExecuteQuery(sql, New Dictionary(Of String, Object) From {{"@sn", slipNo}, {"@bid", SessionManager.BranchId}})

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return ""
            Dim row As DataRow = dt.Rows(0)

            ' The slip is rasterised at 827 × 1169 pixels on white and always labelled as an
            ' original copy; the Graphics is disposed before the bitmap is saved so all drawing is
            ' finished.
            Using bmp As New Bitmap(827, 1169)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    RenderSlip(g, row, False)
                End Using

                Dim imgFolder = Path.Combine(AppPathManager.SlipsPath, slipNo)
                If Not Directory.Exists(imgFolder) Then Directory.CreateDirectory(imgFolder)
                Dim pdfPath As String = Path.Combine(imgFolder, "Slip_" & slipNo & ".pdf")

                ' The bitmap passes through a JPEG in the temp folder because XImage.FromFile
                ' loads from a path; the GUID name keeps separate calls from sharing a file.
                Dim tempImgPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".jpg")
                bmp.Save(tempImgPath, System.Drawing.Imaging.ImageFormat.Jpeg)

                Dim pdfDoc As New PdfSharp.Pdf.PdfDocument()
                Dim pdfPage As PdfSharp.Pdf.PdfPage = pdfDoc.AddPage()
                ' 595 × 842 points is A4, so the 827 × 1169 raster is scaled by about 0.72 to fill
                ' the page exactly.
                Dim w As Double = 595.0, h As Double = 842.0

                Using xgr As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pdfPage)
                    Using xImg As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromFile(tempImgPath)
                        xgr.DrawImage(xImg, 0, 0, w, h)
                    End Using
                End Using
                pdfDoc.Save(pdfPath)

                ' The temp file is removed only after the XImage has been disposed and the PDF
                ' saved.
                If File.Exists(tempImgPath) Then File.Delete(tempImgPath)
                Return pdfPath
            End Using
        Catch ex As Exception
            Logger.LogError(ex, "PrintService.GeneratePDF")
            Return ""
        End Try
    End Function

    ' --- 3. Image Logic ---
    Public Function GenerateSlipImage(slipNo As String) As String
        ' Uses the same branch-limited lookup and rendering as GeneratePDF but saves the raster
        ' directly as JPEG, returning its path, or an empty string for a missing slip or a logged
        ' error.
        Try
            Dim sql As String = "SELECT * FROM weighments WHERE slip_number=@sn AND branch_id=@bid"
            Dim dt As DataTable = DatabaseHelper.ExecuteQuery(sql, New Dictionary(Of String, Object) From {{"@sn", slipNo}, {"@bid", SessionManager.BranchId}})

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return ""
            Dim row As DataRow = dt.Rows(0)

            Using bmp As New Bitmap(827, 1169)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    RenderSlip(g, row, False)
                End Using

                ' The preview goes to an images subfolder of the slip's folder under a fixed name,
                ' so every call for one slip targets the same path.
                Dim imgFolder = Path.Combine(AppPathManager.SlipsPath, slipNo, "images")
                If Not Directory.Exists(imgFolder) Then Directory.CreateDirectory(imgFolder)
                Dim finalImgPath As String = Path.Combine(imgFolder, "slip_preview.jpg")

                bmp.Save(finalImgPath, System.Drawing.Imaging.ImageFormat.Jpeg)
                Return finalImgPath
            End Using
        Catch ex As Exception
            Logger.LogError(ex, "PrintService.GenerateSlipImage")
            Return ""
        End Try
    End Function

End Class
