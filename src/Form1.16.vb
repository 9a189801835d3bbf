Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Reads the accelerator pump map from the controller into a new pump editor.
    Private Sub ReadPumpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadPumpToolStripMenuItem.Click
        readPumpdata()
    End Sub
End Class
