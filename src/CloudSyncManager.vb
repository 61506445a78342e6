' Uploads weighment records still marked pending to a cloud endpoint, then writes each outcome
' back to the local database. SyncPendingRecords reads a batch of at most five pending rows.
' CreateRecordJson turns each row into JSON, and UploadToCloud posts it and returns a SyncResponse
' saying whether it succeeded and whether a failure is critical. Instance lazily creates one
' shared object, and the _isSyncing flag makes a call that arrives while a batch is running return
' False at once.
Imports System.Net.Http
Imports System.Text
Imports System.Threading.Tasks
Imports Newtonsoft.Json

Public Class CloudSyncManager
    Private Shared _instance As CloudSyncManager
    Private _isSyncing As Boolean = False
    Private _httpClient As HttpClient

    ''' <summary>
    ''' Result of one upload; IsCriticalError decides whether a failed row leaves the pending queue.
    ''' </summary>
    Private Class SyncResponse
        Public Property Success As Boolean
        Public Property ErrorMessage As String
        Public Property IsCriticalError As Boolean
    End Class

    Public Shared ReadOnly Property Instance As CloudSyncManager
        Get
            If _instance Is Nothing Then _instance = New CloudSyncManager()
            Return _instance
        End Get
    End Property

    Public Sub New()
        _httpClient = New HttpClient()
        ' A request that exceeds 30 seconds raises an exception, which UploadToCloud turns into a
        ' non-critical failure, so the row stays pending.
        _httpClient.Timeout = TimeSpan.FromSeconds(30)
    End Sub

    Public Async Function SyncPendingRecords() As Task(Of Boolean)
        ' Returning here skips the database entirely, so a concurrent caller gets False.
        If _isSyncing Then Return False
        Try
            _isSyncing = True
            Dim pendingRows As DataTable = DatabaseHelper.ExecuteQuery("SELECT * FROM weighments WHERE sync_status = 'pending' LIMIT 5", Nothing)
            ' An empty batch counts as success.
            If pendingRows.Rows.Count = 0 Then Return True

            ' Starts True and flips to False on the first failed row, so the result is True only
            ' if every row in the batch uploaded.
            Dim hasPending As Boolean = True
            For Each row As DataRow In pendingRows.Rows
                Dim id = row("id")
                Dim json As String = CreateRecordJson(row)

                ' Call Sync Function
                Dim result As SyncResponse = Await UploadToCloud(json)

                If result.Success Then
                    DatabaseHelper.ExecuteNonQuery("UPDATE weighments SET sync_status = 'synced' WHERE id = @id", New Dictionary(Of String, Object) From {{"@id", id}})
                    Logger.LogInfo(String.Format("Record {0}: Synced Successfully ✅", id))
                Else
                    hasPending = False
                    Logger.LogWarning(String.Format("Record {0}: Sync Failed ❌ - Error: {1}", id, result.ErrorMessage))

                    ' Non-critical failures (empty URL, non-success HTTP status, any exception)
                    ' leave sync_status as 'pending' so a later call retries them. A critical
                    ' failure sets 'sync_error', which removes the row from the pending query for
                    ' good.
                    If result.IsCriticalError Then
                        DatabaseHelper.ExecuteNonQuery("UPDATE weighments SET sync_status = 'sync_error' WHERE id = @id", New Dictionary(Of String, Object) From {{"@id", id}})
                    End If
                End If
            Next
            Return hasPending
        Catch ex As Exception
            Logger.LogError(ex, "CloudSyncManager.SyncPendingRecords")
            Return False
        Finally
            ' Runs on the early Return and on exceptions alike, so the flag never stays set.
            _isSyncing = False
        End Try
    End Function

    Private Function CreateRecordJson(row As DataRow) As String
        ' Several columns are renamed on the way out, for example slip_number becomes slip_no.
        ' Only the ID fields and the bag fields are replaced with 0 when they are DBNull.
        Dim record As New Dictionary(Of String, Object) From {
            {"company_id", row("company_id")},
            {"branch_id", row("branch_id")},
            {"slip_no", row("slip_number")},
            {"weigh_date", row("weigh_date")},
            {"weigh_type", row("weigh_type")},
            {"vehicle_id", If(IsDBNull(row("vehicle_id")), 0, row("vehicle_id"))},
            {"vehicle_no", row("vehicle_number")},
            {"vehicle_type_id", If(IsDBNull(row("vehicle_type_id")), 0, row("vehicle_type_id"))},
            {"vehicle_type", row("vehicle_type")},
            {"party_id", If(IsDBNull(row("party_id")), 0, row("party_id"))},
            {"party_name", row("party_name")},
            {"mobile", row("mobile")},
            {"sub_party_id", If(IsDBNull(row("sub_party_id")), 0, row("sub_party_id"))},
            {"sub_party", row("sub_party")},
            {"material_id", If(IsDBNull(row("material_id")), 0, row("material_id"))},
            {"material_name", row("material_name")},
            {"rate", row("rate")},
            {"amount", row("amount")},
            {"charges", row("charges")},
            {"payment_mode", row("payment_mode")},
            {"gross", row("gross_weight")},
            {"tare", row("tare_weight")},
            {"net", row("net_weight")},
            {"deduction", row("deduction_weight")},
            {"final", row("final_weight")},
            {"gross_time", row("gross_time")},
            {"tare_time", row("tare_time")},
            {"status", row("status")},
            {"sync_status", row("sync_status")},
            {"no_of_bags", If(IsDBNull(row("no_of_bags")), 0, row("no_of_bags"))},
            {"bag_weight", If(IsDBNull(row("bag_weight")), 0, row("bag_weight"))}
        }
        Return JsonConvert.SerializeObject(record)
    End Function

    Private Async Function UploadToCloud(json As String) As Task(Of SyncResponse)
        Dim response As New SyncResponse()
        Try
            Dim url As String = DatabaseHelper.GetSetting("Company_CloudURL", "")
            ' A missing URL is marked non-critical so records stay pending until the setting is
            ' filled in.
            If String.IsNullOrEmpty(url) Then
                response.Success = False
                response.ErrorMessage = "API URL is empty in settings!"
                response.IsCriticalError = False
                Return response
            End If

            Dim content As New StringContent(json, Encoding.UTF8, "application/json")
            Dim httpResponse As HttpResponseMessage = Await _httpClient.PostAsync(url, content)
            Dim responseContent As String = Await httpResponse.Content.ReadAsStringAsync()

            If httpResponse.IsSuccessStatusCode Then
                ' A body such as {"status":"success"} succeeds, while {"status":"error"} counts as
                ' a critical server rejection. A body that is not valid JSON throws here instead
                ' and ends up as a non-critical exception.
                Dim resultData = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(responseContent)
                If resultData IsNot Nothing AndAlso resultData.ContainsKey("status") AndAlso resultData("status") = "success" Then
                    response.Success = True
                Else
                    response.Success = False
                    response.ErrorMessage = "Server returned failure: " & responseContent
                    response.IsCriticalError = True
                End If
            Else
                response.Success = False
                ' A 500 reply yields "HTTP Error: 500".
                response.ErrorMessage = "HTTP Error: " & CInt(httpResponse.StatusCode).ToString()
                response.IsCriticalError = False
            End If
        Catch ex As Exception
            response.Success = False
            response.ErrorMessage = "Exception: " & ex.Message
            response.IsCriticalError = False
        End Try
        Return response
    End Function
End Class
