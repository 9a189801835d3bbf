''' <summary>
''' The progress of a read or write: Label2 the title, Label1 the percent, ProgressBar1 the bar.
''' Abort sets DialogResult to Abort, which the running read or write checks between blocks.
''' </summary>
Public Class ProgDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As New Label
    Friend WithEvents Label2 As New Label
    Friend WithEvents ProgressBar1 As New ProgressBar
    Friend WithEvents Abort_Button As New Button

    Public Sub New()
        Text = "Semi-Full"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(320, 110)
        Label2.SetBounds(10, 10, 300, 20)
        ProgressBar1.SetBounds(10, 35, 250, 22)
        Label1.SetBounds(265, 38, 50, 20)
        Abort_Button.Text = "Abort"
        Abort_Button.SetBounds(235, 72, 75, 26)
        Controls.AddRange(New Control() {Label1, Label2, ProgressBar1, Abort_Button})
    End Sub

    Private Sub Abort_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Abort_Button.Click
        DialogResult = DialogResult.Abort
    End Sub

    Private Sub ProgDialog_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' A new read or write starts with no abort pending.
        If Visible Then DialogResult = DialogResult.None
    End Sub
End Class
