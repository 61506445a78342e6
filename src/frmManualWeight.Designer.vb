<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManualWeight
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Text = "frmManualWeight"
    End Sub

    ' Fields
    Private txtSlipNo As TextBox
    Private txt1stWt As TextBox
    Private dtp1stDate As DateTimePicker
    Private dtp1stTime As DateTimePicker
    Private txt2ndWt As TextBox
    Private txtLoadingTime As TextBox
    Private dtp2ndDate As DateTimePicker
    Private dtp2ndTime As DateTimePicker
    Private txtImageFolder As TextBox
    Private btnSave As Button
    Private btnCancel As Button
    Private lblStatus As Label

End Class
