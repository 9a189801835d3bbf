''' <summary>
''' TPS setting: the live throttle position and the adapted throttle position that Form1's
''' Timer1 decodes (0-1000), shown in percent and refreshed while the window is open.
''' </summary>
Public Class Form6
    Inherits System.Windows.Forms.Form

    Friend WithEvents TpsLabel As New Label
    Friend WithEvents RateLabel As New Label
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Timer1 As New Timer With {.Interval = 200}

    Public Sub New()
        Text = "TPS setting"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 110)
        TpsLabel.SetBounds(10, 14, 240, 20)
        RateLabel.SetBounds(10, 40, 240, 20)
        OK_Button.Text = "Close"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(175, 75, 75, 26)
        AcceptButton = OK_Button
        CancelButton = OK_Button
        Controls.AddRange(New Control() {TpsLabel, RateLabel, OK_Button})
        ShowValues()
        Timer1.Start()
    End Sub

    Private Sub ShowValues() Handles Timer1.Tick
        TpsLabel.Text = "Throttle position: " & (Form1.nowtps / 10).ToString("0.0") & " %"
        RateLabel.Text = "Adapted throttle: " & (Form1.nowRate / 10).ToString("0.0") & " %"
    End Sub

    Private Sub Form6_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Stop()
    End Sub
End Class
