''' <summary>
''' Rev limit: the live engine speed and the rev limit that Form1's Timer1 decodes, refreshed
''' while the window is open.
''' </summary>
Public Class Form8
    Inherits System.Windows.Forms.Form

    Friend WithEvents RpmLabel As New Label
    Friend WithEvents RevLimitLabel As New Label
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Timer1 As New Timer With {.Interval = 200}

    Public Sub New()
        Text = "Rev limit"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 110)
        RpmLabel.SetBounds(10, 14, 240, 20)
        RevLimitLabel.SetBounds(10, 40, 240, 20)
        OK_Button.Text = "Close"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(175, 75, 75, 26)
        AcceptButton = OK_Button
        CancelButton = OK_Button
        Controls.AddRange(New Control() {RpmLabel, RevLimitLabel, OK_Button})
        ShowValues()
        Timer1.Start()
    End Sub

    Private Sub ShowValues() Handles Timer1.Tick
        RpmLabel.Text = "Engine speed: " & Form1.nowrpm & " rpm"
        RevLimitLabel.Text = "Rev limit: " & Form1.revlimit & " rpm"
    End Sub

    Private Sub Form8_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Stop()
    End Sub
End Class
