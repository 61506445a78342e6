' Computes weighment figures and stores a weighment in two stages in the weighments table through
' DatabaseHelper. The first save inserts a row with status 'first_done'. The second update finds
' that row by slip number and branch and sets status 'completed'. Both stages set sync_status back
' to 'pending'. Both database methods catch every exception and return False, so a failure looks
' the same as zero affected rows.
Imports System.Data.SQLite

Public Class WeighmentService
    Private Shared _instance As WeighmentService
    Public Shared ReadOnly Property Instance As WeighmentService
        Get
            If _instance Is Nothing Then _instance = New WeighmentService()
            Return _instance
        End Get
    End Property

    Public Structure WeightCalculationResult
        Public NetWeight As Double
        Public FinalWeight As Double
        Public TotalAmount As Double
    End Structure

    Public Function CalculateWeights(gross As Double, tare As Double, deduction As Double, rate As Double) As WeightCalculationResult
        Dim res As New WeightCalculationResult()
        ' The absolute value makes the order of the two readings irrelevant: gross 1200 and tare
        ' 5000 give net 3800.
        Dim net = Math.Abs(gross - tare)
        res.NetWeight = net

        Dim final = net - deduction
        ' Deductions larger than net are clamped to zero. For example, net 3800, deduction 50 and
        ' rate 2 give final 3750 and amount 7500.
        res.FinalWeight = If(final < 0, 0, final)

        res.TotalAmount = res.FinalWeight * rate

        Return res
    End Function

    Public Function SaveFirstWeighment(data As Dictionary(Of String, Object)) As Boolean
        Try
            ' The data dictionary must supply every @ parameter. weigh_date comes from SQLite's
            ' date('now'), which is UTC.
            Dim q = "INSERT INTO weighments (company_id, branch_id, slip_number, weigh_date, weigh_type, vehicle_id, vehicle_number, vehicle_type_id, vehicle_type, party_id, party_name, mobile, sub_party_id, sub_party, material_id, material_name, gross_weight, gross_time, net_weight, deduction_weight, final_weight, payment_mode, charges, status, sync_status, no_of_bags, bag_weight) " &
                    "VALUES (@cid, @bid, @sn, date('now'), @type, @vid, @veh, @vtid, @vtype, @pid, @party, @mob, @spid, @sub, @mid, @mat, @gross, @dt, @net, @deduct, @final, @pmode, @chg, 'first_done', 'pending', @nobags, @bagwt)"
            Return DatabaseHelper.ExecuteNonQuery(q, data) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function UpdateSecondWeighment(slipNo As String, branchId As Integer, data As Dictionary(Of String, Object)) As Boolean
        Try
            Dim q = "UPDATE weighments SET gross_weight=@gross, tare_weight=@tare, net_weight=@net, deduction_weight=@deduct, final_weight=@final, rate=@rate, amount=@amt, gross_time=@gt, tare_time=@tt, status='completed', sync_status='pending', no_of_bags=@nobags, bag_weight=@bagwt WHERE slip_number=@sn AND branch_id=@bid"
            ' Add changes the caller's dictionary and throws if the key is already present. That
            ' exception returns False, so reusing one dictionary fails on the second call.
            data.Add("@sn", slipNo)
            data.Add("@bid", branchId)
            Return DatabaseHelper.ExecuteNonQuery(q, data) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
