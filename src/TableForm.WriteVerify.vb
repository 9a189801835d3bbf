Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes this map to the controller, then reads it back and verifies it (the verify shows
    ''' data_write_complete when all agrees); the new write date shows in the status bar.
    ''' </summary>
    Private Sub WriteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WriteToolStripMenuItem.Click, WriteToolStripButton.Click
        If Form1.WriteMapDatagrid(Me) = True Then
            Form1.VerifyMapDatagrid(Me, True)
            WriteDateToolStripStatusLabel.Text = writedate
        End If
    End Sub

    Private Sub VerifyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerifyToolStripMenuItem.Click, VerifyToolStripButton.Click
        Form1.VerifyMapDatagrid(Me, False)
    End Sub
End Class
