Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Controller menu: reads the injection timing map (type 5) into a new timing editor.
    Private Sub ReadTimingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReadTimingToolStripMenuItem.Click
        readTimingData(5)
    End Sub
End Class
