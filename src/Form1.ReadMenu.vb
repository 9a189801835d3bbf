Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Read items of the controller menu: each reads its map table type into a new editor.
    Private Sub ReadInjectionAdjToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadInjectionAdjToolStripMenuItem.Click
        readMap1(0)
    End Sub

    Private Sub ReadInjectionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadInjectionToolStripMenuItem.Click
        readMap1(1)
    End Sub

    Private Sub ReadIgnitionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadIgnitionToolStripMenuItem.Click
        readMap1(2)
    End Sub

    Private Sub ReadIgnitionAdjToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadIgnitionAdjToolStripMenuItem.Click
        readMap1(3)
    End Sub

    Private Sub ReadIgnitionLimitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadIgnitionLimitToolStripMenuItem.Click
        readMap1(6)
    End Sub

    ''' <summary>
    ''' Offers the ignition map the Open dialog offers for the current mode: type 2 when appMode
    ''' is True, type 3 when it is False. Runs each time the controller menu opens.
    ''' </summary>
    Private Sub ReadItems_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ControllerToolStripMenuItem.DropDownOpening
        ReadIgnitionToolStripMenuItem.Visible = appMode
        ReadIgnitionAdjToolStripMenuItem.Visible = Not appMode
    End Sub

    ' Controller menu: reads the injection timing map (type 5) into a new timing editor.
    Private Sub ReadTimingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReadTimingToolStripMenuItem.Click
        readTimingData(5)
    End Sub

    ' Reads the accelerator pump map from the controller into a new pump editor.
    Private Sub ReadPumpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadPumpToolStripMenuItem.Click
        readPumpdata()
    End Sub
End Class
