Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Private pnlNav As FlowLayoutPanel
    Private pnlContent As Panel
    Private tmrSync As Timer
    Private tmrDailyReport As Timer
End Class
