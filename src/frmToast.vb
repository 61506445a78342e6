''' <summary>
''' Small notification form that, on load, places itself 20 pixels inside the bottom-right corner of
''' the primary screen's working area and closes after four seconds; ShowMessage sets its text and
''' background.
''' </summary>
Public Class frmToast

    Private Sub frmToast_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Position: bottom-right corner
        Dim area = Screen.PrimaryScreen.WorkingArea

        Me.Location = New Point(area.Right - Me.Width - 20, area.Bottom - Me.Height - 20)

        ' Auto close after 4 seconds
        tmrClose.Interval = 4000
        tmrClose.Start()

    End Sub

    Private Sub tmrClose_Tick(sender As Object, e As EventArgs) Handles tmrClose.Tick
        tmrClose.Stop()
        Me.Close()
    End Sub

    Public Sub ShowMessage(msg As String, bgColor As Color)
        lblMessage.Text = msg
        Me.BackColor = bgColor
    End Sub

End Class
