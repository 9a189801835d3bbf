''' <summary>
''' The map grid TableForm's Load builds in code and styles itself: a DataGridView, so Load can set
''' DataGridView's non-public DoubleBuffered on it. Its CellMouseClick comes once for every click
''' on a cell or on a row or column header (the header's other index -1), as .NET's grid reports
''' it; Mono's grid reports no header clicks there and fails if asked to, so this grid raises the
''' event itself. Mono's grid also begins editing the current cell when any button presses it;
''' .NET's never does on the right button, so a right press here begins no edit.
''' </summary>
Public Class DataGridViewUserControl
    Inherits System.Windows.Forms.DataGridView

    Public Shadows Event CellMouseClick As DataGridViewCellMouseEventHandler

    Private cellMouseClickRaised As Boolean
    Private rightButtonDown As Boolean

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        rightButtonDown = e.Button = MouseButtons.Right
        MyBase.OnMouseDown(e)
        rightButtonDown = False
    End Sub

    Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
        e.Cancel = rightButtonDown
        If Not e.Cancel Then MyBase.OnCellBeginEdit(e)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        cellMouseClickRaised = False
        MyBase.OnMouseClick(e)
        If cellMouseClickRaised Then Return

        Dim hit As HitTestInfo = HitTest(e.X, e.Y)
        If hit.Type = DataGridViewHitTestType.RowHeader Or hit.Type = DataGridViewHitTestType.ColumnHeader Then
            Dim bounds As Rectangle = GetCellDisplayRectangle(hit.ColumnIndex, hit.RowIndex, False)
            RaiseEvent CellMouseClick(Me, New DataGridViewCellMouseEventArgs(hit.ColumnIndex, hit.RowIndex, e.X - bounds.X, e.Y - bounds.Y, e))
        End If
    End Sub

    Protected Overrides Sub OnCellMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        cellMouseClickRaised = True
        MyBase.OnCellMouseClick(e)
        RaiseEvent CellMouseClick(Me, e)
    End Sub
End Class
