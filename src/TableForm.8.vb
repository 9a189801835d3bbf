Partial Public Class TableForm
    Inherits System.Windows.Forms.Form
    Public Sub datagridresize()
    End Sub
    Public Sub chartForm_PictureBox5_Refresh()
    End Sub
    Private Sub GraphToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub DwellToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub Subform2ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub Subform3ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
    End Sub
End Class
