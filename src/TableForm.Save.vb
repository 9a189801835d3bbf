Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    ' Save (menu and toolbar): to the map's own file, or asks for one when it has none.
    Private Sub SaveSToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveSToolStripMenuItem.Click, SaveToolStripButton.Click
        If Form1.SaveMapFile(Me, False) Then savedStatusSet()
    End Sub

    ' Save As: always asks for the path.
    Private Sub SaveAsAToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveAsAToolStripMenuItem.Click
        If Form1.SaveMapFile(Me, True) Then savedStatusSet()
    End Sub

    ''' <summary>
    ''' After a save: the title, the file name and save date in the status labels, and Save, which
    ''' now has a path.
    ''' </summary>
    Private Sub savedStatusSet()
        Call formTitleSet()
        MapnameToolStripStatusLabel.Text = filename
        SaveDateToolStripStatusLabel.Text = savedate
        childToolStripStatuslabel.Text = filename
        SaveSToolStripMenuItem.Enabled = True
        SaveToolStripButton.Enabled = True
    End Sub
End Class
