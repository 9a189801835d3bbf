' Gives the table form a ten-slot undo/redo history of whole-grid snapshots, plus commands that
' insert or delete rows and insert columns in the 21-row grid. Every edit command calls
' saveUndoBuffer before it changes any cell, so the state before the edit lands in
' tableUndo(tableUndoHistory). tableRedoHistory records the highest slot that redo may still load.
' The edit commands and the undo and redo handlers share one pattern: raise refreshDisable,
' rewrite values and back colours cell by cell, lower the flag, set cell_color_flag, then redraw
' the chart once.
Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every cell in rows 0 to 20 and columns 0 to SPDCOLUM(dataType)-1 into the slot at
    ''' tableUndoHistory, then moves the index forward. Example: at index 0 the grid goes into slot
    ''' 0, tableRedoHistory becomes 0 and the index becomes 1. A new snapshot always disables redo.
    ''' </summary>
    Public Sub saveUndoBuffer()
        Dim i, j As Integer
        With DataGridViewUserControl1
            For j = 0 To SPDCOLUM(dataType) - 1
                For i = 0 To 20
                    tableUndo(tableUndoHistory)(j, i) = .Item(j, i).Value
                Next
            Next
            ' Once the index reaches 9, the snapshot is written to slot 9 and slots 1 to 9 slide
            ' down one place, which drops slot 0. Slots 8 and 9 then both hold the newest
            ' snapshot, and the index stays at 9.
            If (tableUndoHistory + 1) > 9 Then
                For j = 0 To SPDCOLUM(dataType) - 1
                    For i = 0 To 20
                        For ni = 0 To 8
                            tableUndo(ni)(j, i) = tableUndo(ni + 1)(j, i)
                        Next
                    Next
                Next
            Else
                ' Records the slot just written as the redo ceiling before the index advances.
                tableRedoHistory = tableUndoHistory
                tableUndoHistory += 1
            End If

            UndoUToolStripMenuItem.Enabled = True
            UndoToolStripMenuItem.Enabled = True
            UndoToolStripButton.Enabled = True
            RedoRToolStripMenuItem.Enabled = False
            RedoToolStripMenuItem.Enabled = False
            RedoToolStripButton.Enabled = False
        End With
    End Sub
    ''' <summary>
    ''' Writes the current grid into the slot at the index first, so redo can return to it, then
    ''' steps back one slot and loads it. Example: after two edits the index is 2. Undo saves the
    ''' grid into slot 2 and loads slot 1; since 1 &lt;= 1, redo becomes enabled.
    ''' </summary>
    Private Sub UndoToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UndoUToolStripMenuItem.Click, UndoToolStripMenuItem.Click, UndoToolStripButton.Click
        Dim i, j As Integer
        With DataGridViewUserControl1
            For j = 0 To SPDCOLUM(dataType) - 1
                For i = 0 To 20
                    tableUndo(tableUndoHistory)(j, i) = .Item(j, i).Value
                Next
            Next
            tableUndoHistory -= 1
            refreshDisable = True
            For j = 0 To SPDCOLUM(dataType) - 1
                For i = 0 To 20
                    .Item(j, i).Value = tableUndo(tableUndoHistory)(j, i)
                    .Item(j, i).Style.BackColor = igtocolorWithArea(j, i, tableColor_saturation, dataType)
                Next
            Next
            refreshDisable = False
            cell_color_flag = True
            chartForm_PictureBox5_Refresh()
            ' Redo stays available while the index has not passed the ceiling. Undo turns off at
            ' slot 0 because there is no earlier snapshot.
            If tableUndoHistory <= tableRedoHistory Then
                RedoRToolStripMenuItem.Enabled = True
                RedoToolStripMenuItem.Enabled = True
                RedoToolStripButton.Enabled = True
            Else
                RedoRToolStripMenuItem.Enabled = False
                RedoToolStripMenuItem.Enabled = False
                RedoToolStripButton.Enabled = False
            End If
            If tableUndoHistory = 0 Then
                UndoUToolStripMenuItem.Enabled = False
                UndoToolStripMenuItem.Enabled = False
                UndoToolStripButton.Enabled = False
            End If
        End With
    End Sub
    ''' <summary>
    ''' Steps forward one slot and loads it without saving the grid first; that state was already
    ''' stored by the undo that preceded it. Example: with the index at 1 and the ceiling at 1, redo
    ''' loads slot 2, and 2 &gt; 1 disables further redo.
    ''' </summary>
    Private Sub RedoToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RedoRToolStripMenuItem.Click, RedoToolStripMenuItem.Click, RedoToolStripButton.Click
        Dim i, j As Integer
        With DataGridViewUserControl1
            saveFlag = False

            tableUndoHistory += 1
            refreshDisable = True
            For j = 0 To SPDCOLUM(dataType) - 1
                For i = 0 To 20
                    .Item(j, i).Value = tableUndo(tableUndoHistory)(j, i)
                    .Item(j, i).Style.BackColor = igtocolorWithArea(j, i, tableColor_saturation, dataType)
                Next
            Next
            refreshDisable = False
            cell_color_flag = True
            chartForm_PictureBox5_Refresh()
            If tableUndoHistory <= tableRedoHistory Then
                RedoRToolStripMenuItem.Enabled = True
                RedoToolStripMenuItem.Enabled = True
                RedoToolStripButton.Enabled = True
            Else
                RedoRToolStripMenuItem.Enabled = False
                RedoToolStripMenuItem.Enabled = False
                RedoToolStripButton.Enabled = False
            End If
            If tableUndoHistory > 0 Then
                UndoUToolStripMenuItem.Enabled = True
                UndoToolStripMenuItem.Enabled = True
                UndoToolStripButton.Enabled = True
            End If
        End With
    End Sub
    Private Sub TableForm_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        ' Clearing the current cell means no cell appears selected when the form first opens.
        DataGridViewUserControl1.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' For each row flagged in Select_Row, shifts that row and the rows below it down by one, which
    ''' discards row 20, then writes zeros into the flagged row.
    ''' </summary>
    Private Sub InsertLineToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles InsertLineToolStripMenuItem.Click
        Dim i, j
        Dim c
        With DataGridViewUserControl1
            saveFlag = False
            saveUndoBuffer()
            refreshDisable = True
            For j = 0 To 20
                ' Row flags are not shifted along with the rows. A second flagged row is therefore
                ' handled at its original index, even though the first insertion has already moved
                ' its content down by one.
                If Select_Row(j) = True Then
                    Select_Row(j) = False
                    ' Copies from the bottom upward so that each row is read before it is
                    ' overwritten.
                    For i = 20 To j + 1 Step -1
                        For c = 0 To SPDCOLUM(dataType) - 1
                            .Item(c, i).value = .Item(c, i - 1).value
                            .Item(c, i).Style.BackColor = igtocolorWithArea(c, i, tableColor_saturation, dataType)
                        Next
                    Next
                    For c = 0 To SPDCOLUM(dataType) - 1
                        .Item(c, j).value = 0
                        .Item(c, j).Style.BackColor = igtocolorWithArea(c, j, tableColor_saturation, dataType)
                    Next
                End If
            Next
            refreshDisable = False
            cell_color_flag = True
            .CurrentCell = Nothing
            .ClearSelection()
            For j = 0 To 20
                Select_Row(j) = False
            Next
            For i = 0 To SPDCOLUM(dataType) - 1
                Select_Col(i) = False
            Next
            chartForm_PictureBox5_Refresh()
        End With
    End Sub
    ''' <summary>
    ''' For each flagged row, pulls the rows below it up by one, together with their Select_Row
    ''' flags, then zeros row 20 and clears its flag.
    ''' </summary>
    Private Sub DeleteLineToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteLineToolStripMenuItem.Click
        Dim i, j, c
        With DataGridViewUserControl1
            saveFlag = False
            saveUndoBuffer()
            refreshDisable = True

            For j = 0 To 20
ReLoop:
                If (Select_Row(j) = True) Then
                    For i = j To 19
                        For c = 0 To SPDCOLUM(dataType) - 1
                            .Item(c, i).value = .Item(c, i + 1).value
                            .Item(c, i).Style.BackColor = igtocolorWithArea(c, i, tableColor_saturation, dataType)
                        Next
                        Select_Row(i) = Select_Row(i + 1)
                    Next

                    ' Here i is 20: the For loop leaves i one past 19, and when j is 20 the loop
                    ' body never runs.
                    For c = 0 To SPDCOLUM(dataType) - 1
                        .Item(c, i).value = 0
                        .Item(c, i).Style.BackColor = igtocolorWithArea(c, i, tableColor_saturation, dataType)
                    Next
                    Select_Row(i) = False
                    ' Re-examines the same index, because the row just moved into it may also be
                    ' flagged. Example: with rows 3 and 4 flagged, both are deleted. Each pass
                    ' clears one flag, so the loop ends.
                    GoTo ReLoop
                End If
            Next
            refreshDisable = False
            cell_color_flag = True
            .CurrentCell = Nothing
            .ClearSelection()
            For j = 0 To 20
                Select_Row(j) = False
            Next
            For i = 0 To SPDCOLUM(dataType) - 1
                Select_Col(i) = False
            Next
            chartForm_PictureBox5_Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Works like the line insertion but on columns: every column from the flagged one to the right
    ''' shifts right, the last column is discarded, and the flagged column is zeroed. Column flags
    ''' are not shifted.
    ''' </summary>
    Private Sub InsertColumnToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles InsertColumnToolStripMenuItem.Click
        Dim i, j, c
        With DataGridViewUserControl1
            saveFlag = False
            saveUndoBuffer()
            refreshDisable = True
            For j = 0 To SPDCOLUM(dataType) - 1
                If Select_Col(j) = True Then
                    Select_Col(j) = False
                    ' Copies from the rightmost column leftward so that no column is overwritten
                    ' before it is read.
                    For i = SPDCOLUM(dataType) - 1 To j + 1 Step -1
                        For c = 0 To 20
                            .Item(i, c).value = .Item(i - 1, c).value
                            .Item(i, c).Style.BackColor = igtocolorWithArea(i, c, tableColor_saturation, dataType)
                        Next
                    Next
                    For c = 0 To 20
                        .Item(j, c).value = 0
                        .Item(j, c).Style.BackColor = igtocolorWithArea(j, c, tableColor_saturation, dataType)
                    Next
                End If
            Next
            refreshDisable = False
            cell_color_flag = True
            .CurrentCell = Nothing
            .ClearSelection()
            For c = 0 To 20
                Select_Row(c) = False
            Next
            For c = 0 To SPDCOLUM(dataType) - 1
                Select_Col(c) = False
            Next
            chartForm_PictureBox5_Refresh()
        End With
    End Sub
End Class
