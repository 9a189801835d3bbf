''' <summary>
''' Test: the controller's second status record (readstatus2), its 18 fields as sent (hex; the
''' 70-byte reply holds only the first digit of field 17), read again while the window is open.
''' </summary>
Public Class Status2Form
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusGridView As New DataGridView
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Timer1 As New Timer With {.Interval = 200}

    Public Sub New()
        Text = "Test"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 500)
        StatusGridView.SetBounds(10, 10, 240, 445)
        StatusGridView.ReadOnly = True
        StatusGridView.AllowUserToAddRows = False
        StatusGridView.RowHeadersVisible = False
        StatusGridView.Columns.Add("No", "No")
        StatusGridView.Columns.Add("Hex", "Hex")
        StatusGridView.Rows.Add(18)
        For i As Integer = 0 To 17
            StatusGridView.Rows(i).Cells(0).Value = i
        Next
        OK_Button.Text = "Close"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(175, 465, 75, 26)
        AcceptButton = OK_Button
        CancelButton = OK_Button
        Controls.AddRange(New Control() {StatusGridView, OK_Button})
    End Sub

    ' The timer is stopped while a read is in flight, so a message box from readstatus2 cannot
    ' start another read; a failed read leaves the last values shown and stops refreshing.
    Private Sub ShowStatus2() Handles MyBase.Load, Timer1.Tick
        Timer1.Stop()
        If Form1.readstatus2() = False Then Return
        For i As Integer = 0 To 17
            StatusGridView.Rows(i).Cells(1).Value = Form1.status2_split(i).TrimEnd(Chr(0))
        Next
        Timer1.Start()
    End Sub

    Private Sub Status2Form_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Stop()
    End Sub
End Class
