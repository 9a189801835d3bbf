''' <summary>
''' Replacer setting: the stock ECU's signals as the replacer sees them, which Form1's Timer1
''' decodes (injector on time, dwell, igniter in tenths of a degree), refreshed while open.
''' </summary>
Public Class Form22
    Inherits System.Windows.Forms.Form

    Friend WithEvents InjecterLabel As New Label
    Friend WithEvents DwellLabel As New Label
    Friend WithEvents IgniterLabel As New Label
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Timer1 As New Timer With {.Interval = 200}

    Public Sub New()
        Text = "Replacer setting"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 136)
        InjecterLabel.SetBounds(10, 14, 240, 20)
        DwellLabel.SetBounds(10, 40, 240, 20)
        IgniterLabel.SetBounds(10, 66, 240, 20)
        OK_Button.Text = "Close"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(175, 101, 75, 26)
        AcceptButton = OK_Button
        CancelButton = OK_Button
        Controls.AddRange(New Control() {InjecterLabel, DwellLabel, IgniterLabel, OK_Button})
        ShowValues()
        Timer1.Start()
    End Sub

    Private Sub ShowValues() Handles Timer1.Tick
        InjecterLabel.Text = "ECU injector on time: " & Form1.nowECUInjecterOn
        DwellLabel.Text = "ECU dwell: " & Form1.nowECUDwell
        IgniterLabel.Text = "ECU igniter: " & (Form1.nowECUIgniter / 10).ToString("0.0") & " deg"
    End Sub

    Private Sub Form22_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Stop()
    End Sub
End Class
