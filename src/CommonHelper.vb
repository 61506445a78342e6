Public Class CommonHelper
    Private Shared _instance As CommonHelper

    Public Shared ReadOnly Property Instance() As CommonHelper
        Get
            If _instance Is Nothing Then
                _instance = New CommonHelper()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Converts DB Datetime string to a readable format (dd.MM.yyyy hh:mm:ss tt)
    ''' </summary>
    Public Function FormatDbDateTime(ByVal dateStr As String) As String
        ' Blank input shows "---", and text that does not parse is returned unchanged.
        If String.IsNullOrWhiteSpace(dateStr) Then Return "---"
        Dim dt As DateTime
        If DateTime.TryParse(dateStr, dt) Then
            ' hh is a 12-hour clock with tt, so 14:07:09 becomes "02:07:09 PM".
            Return dt.ToString("dd.MM.yyyy hh:mm:ss tt")
        End If
        Return dateStr
    End Function

    ''' <summary>
    ''' Safely retrieves string value from DataRow to prevent NullReference/InvalidCast
    ''' </summary>
    Public Function SafeGet(ByVal row As DataRow, ByVal columnName As String) As String
        If row Is Nothing Then Return ""
        ' A missing column returns "" instead of throwing, so callers cannot tell it from an empty
        ' value.
        If Not row.Table.Columns.Contains(columnName) Then Return ""
        Dim val As Object = row(columnName)
        If val Is DBNull.Value OrElse val Is Nothing Then Return ""
        Return val.ToString().Trim()
    End Function

    ''' <summary>
    ''' Safely parses a string to double.
    ''' </summary>
    Public Function SafeDouble(ByVal value As String) As Double
        Dim result As Double
        If String.IsNullOrWhiteSpace(value) Then Return 0.0
        ' Parses with the current culture. Text that does not parse gives 0, the same as a real
        ' zero.
        If Double.TryParse(value, result) Then
            Return result
        End If
        Return 0.0
    End Function

End Class
