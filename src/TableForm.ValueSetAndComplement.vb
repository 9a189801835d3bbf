' Gives the table editor its value-setting, fill, rounding and live-tracking behaviour. A typed
' value is applied through ValueSet and kept in a short history shared by the combo box and two
' menus. Three fill commands interpolate linearly inside the selection's bounding box: from its
' corners, down each column, or across each row. Every editing command clears saveFlag, calls
' saveUndoBuffer before writing, holds refreshDisable True while cells change, then sets
' cell_color_flag and refreshes the chart once. Timer1_Tick reads that flag together with r_old
' and t_old to decide when the whole grid must be recoloured around the cell that Form1's nowrpm
' and nowtps point to.
Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the combo box text through ValueSet, and only on success records it as a history
    ''' entry at the top of the combo box and both menus. The history holds at most eight entries,
    ''' and the three lists stay index-aligned.
    ''' </summary>
    Private Sub ValuesetToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValuesetToolStripButton.Click
        Dim decVal As Decimal
        Dim Index As Integer
        Dim item_menu As System.Windows.Forms.ToolStripMenuItem

        ' Only text that Decimal.TryParse accepts reaches ValueSet. The parsed decVal is
        ' discarded, and the original text is passed on.
        If ((ValueSetToolStripComboBox.Text <> "") And (Decimal.TryParse(ValueSetToolStripComboBox.Text, decVal))) Then
            ' The history changes only when ValueSet reports success, so a rejected value is never
            ' remembered.
            If ValueSet(ValueSetToolStripComboBox.Text) = True Then
                Index = -1
                ' A start index of -1 searches the whole list. A match means the text is already
                ' in the history and nothing is added, but "1.0" and "1" still count as different
                ' entries.
                Index = ValueSetToolStripComboBox.FindStringExact(ValueSetToolStripComboBox.Text, Index)
                If (Index = -1) Then
                    ValueSetToolStripComboBox.Items.Insert(0, ValueSetToolStripComboBox.Text)
                    ' Each menu gets its own ToolStripMenuItem, because adding one item to a
                    ' second collection would remove it from the first.
                    item_menu = New ToolStripMenuItem
                    item_menu.Text = ValueSetToolStripComboBox.Text
                    SetValueToolStripMenuItem.DropDownItems.Insert(0, item_menu)
                    ' Both new entries route to ValuSetToolStripMenuItem_Click, which applies the
                    ' clicked item's own text.
                    AddHandler item_menu.Click, AddressOf ValuSetToolStripMenuItem_Click
                    item_menu = New ToolStripMenuItem
                    item_menu.Text = ValueSetToolStripComboBox.Text
                    ChangeValueToolStripMenuItem.DropDownItems.Insert(0, item_menu)
                    AddHandler item_menu.Click, AddressOf ValuSetToolStripMenuItem_Click
                    ' The count reaches nine only right after an insert into a full list of eight.
                    ' Removing index 8 from all three lists drops the oldest entry and keeps their
                    ' positions matched.
                    If (ValueSetToolStripComboBox.Items.Count = 9) Then
                        ValueSetToolStripComboBox.Items.RemoveAt(8)
                        SetValueToolStripMenuItem.DropDownItems.RemoveAt(8)
                        ChangeValueToolStripMenuItem.DropDownItems.RemoveAt(8)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also runs when an entry is chosen in the combo box. ValueSet's result is ignored here, so
    ''' reapplying a value never reorders the history.
    ''' </summary>
    Private Sub ValuSetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueSetToolStripComboBox.SelectedIndexChanged
        Dim decVal As Decimal
        ' A history entry applies its own text; the combo box applies the value picked in it.
        Dim valText As String = If(TypeOf sender Is ToolStripMenuItem, CType(sender, ToolStripMenuItem).Text, ValueSetToolStripComboBox.Text)

        If ((valText <> "") And (Decimal.TryParse(valText, decVal))) Then
            ValueSet(valText)
        End If
    End Sub

    ''' <summary>
    ''' Bilinear fill of the selection's bounding box from its four corner cells, which are read
    ''' from the grid even when not selected and are never changed. With no cell selected it
    ''' does nothing.
    ''' </summary>
    Private Sub ComplementCornerToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_y2 As Integer
        Dim index_y As Integer
        Dim index_x2 As Integer
        Dim index_x As Integer
        Dim index As Object
        Dim index_table_x, index_table_y As Integer
        Dim table As DataGridView
        Dim val_minus_0, val_minus_1, val_plus_0, val_plus_1, val_minus, val_plus, val_result As Decimal

        ' Everything below reads SelectedCells.Item(0), so an empty selection must leave before
        ' the undo snapshot is taken; no undo entry is recorded in that case.
        If DataGridViewUserControl1.SelectedCells.Count = 0 Then Exit Sub

        saveFlag = False '値がかわったので保存済みじゃない
        ' The snapshot is taken before any cell is written, so undo restores the values from
        ' before the fill.
        saveUndoBuffer()
        refreshDisable = True

        table = DataGridViewUserControl1
        ' The bounding box starts at the first selected cell and is widened by the loop below.
        index_y = table.SelectedCells.Item(0).RowIndex
        index_x = table.SelectedCells.Item(0).ColumnIndex
        index_y2 = index_y
        index_x2 = index_x

        ' The loop takes the minimum and maximum row and column over the selection. For example,
        ' cells at column 2 row 5 and column 4 row 3 give columns 2 to 4 and rows 3 to 5.
        ' Unselected cells inside the box are never written.
        For index = 1 To (table.SelectedCells.Count - 1)
            If table.SelectedCells.Item(index).RowIndex < index_y Then
                index_y = table.SelectedCells.Item(index).RowIndex
            End If
            If table.SelectedCells.Item(index).ColumnIndex < index_x Then
                index_x = table.SelectedCells.Item(index).ColumnIndex
            End If
            If table.SelectedCells.Item(index).RowIndex > index_y2 Then
                index_y2 = table.SelectedCells.Item(index).RowIndex
            End If
            If table.SelectedCells.Item(index).ColumnIndex > index_x2 Then
                index_x2 = table.SelectedCells.Item(index).ColumnIndex
            End If
        Next

        ' The corners are read before any write, so a corner whose value cannot convert to Decimal
        ' throws before the grid changes. The undo snapshot has already been saved by then.
        val_minus_0 = table.Item(index_x, index_y).Value
        val_minus_1 = table.Item(index_x2, index_y).Value
        val_plus_0 = table.Item(index_x, index_y2).Value
        val_plus_1 = table.Item(index_x2, index_y2).Value

        For index = 0 To (table.SelectedCells.Count - 1)
            index_table_y = table.SelectedCells.Item(index).RowIndex
            index_table_x = table.SelectedCells.Item(index).ColumnIndex

            ' The empty branches skip the four corner cells, so they stay as the fixed anchors of
            ' the fill.
            If (index_table_y = index_y And index_table_x = index_x) Then
            ElseIf (index_table_y = index_y And index_table_x = index_x2) Then
            ElseIf (index_table_y = index_y2 And index_table_x = index_x) Then
            ElseIf (index_table_y = index_y2 And index_table_x = index_x2) Then
            Else
                ' A one-column box has no horizontal span, so the edge values are used directly
                ' and division by zero is avoided.
                If index_x = index_x2 Then
                    val_minus = val_minus_0
                    val_plus = val_plus_0
                Else
                    ' Interpolates along the top and bottom rows. With a top-left of 10, a
                    ' top-right of 20 and columns 2 to 4, column 3 gets val_minus = 10/2*1+10 =
                    ' 15.
                    val_minus = ((val_minus_1 - val_minus_0) / (index_x2 - index_x)) * (index_table_x - index_x) + val_minus_0
                    val_plus = ((val_plus_1 - val_plus_0) / (index_x2 - index_x)) * (index_table_x - index_x) + val_plus_0
                End If
                ' A one-row box has no vertical span, so the top-row value is used as it is.
                If index_y = index_y2 Then
                    val_result = val_minus
                Else
                    ' Blends the two row results by the cell's row. With val_minus 15, val_plus 25
                    ' and rows 3 to 5, row 4 gives 10/2*1+15 = 20.
                    val_result = ((val_plus - val_minus) / (index_y2 - index_y)) * (index_table_y - index_y) + val_minus
                End If

                ' Quantises to steps of one over MAP_POINTADJUST_COMPLEMENT(dataType). The value
                ' is multiplied, rounded to an Integer by Convert.ToInt32 (ties go to even), then
                ' divided. With a factor of 10, 12.34 becomes 123.4, then 123, then 12.3.
                table.SelectedCells.Item(index).Value = Convert.ToInt32(val_result * MAP_POINTADJUST_COMPLEMENT(dataType)) / MAP_POINTADJUST_COMPLEMENT(dataType)

                ' Recolours the cell from its new value as it is written.
                table.SelectedCells.Item(index).Style.BackColor = igtocolorWithArea(table.SelectedCells.Item(index).ColumnIndex, table.SelectedCells.Item(index).RowIndex, tableColor_saturation, dataType)
            End If
        Next
        refreshDisable = False
        ' On a connected, non-monitoring tick, this flag makes Timer1_Tick repaint the whole grid.
        ' While disconnected, it instead makes the tick skip its repaint and keeps the colours set
        ' here.
        cell_color_flag = True

        ' The chart is refreshed once, after all writes, instead of once per cell.
        chartForm_PictureBox5_Refresh()
    End Sub

    ''' <summary>
    ''' Fills each selected cell by interpolating vertically between its own column's values in the
    ''' bounding box's top and bottom rows. Those endpoint cells are read even when not selected,
    ''' and cells in either edge row are left unchanged.
    ''' </summary>
    Private Sub ComplementRpmToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_y2 As Integer
        Dim index_y As Integer
        Dim index_x2 As Integer
        Dim index_x As Integer
        Dim index As Object
        Dim index_table_x, index_table_y As Integer
        Dim table As DataGridView
        Dim val_rpm_min, val_rpm_max, val As Decimal

        If DataGridViewUserControl1.SelectedCells.Count = 0 Then Exit Sub

        saveFlag = False '値がかわったので保存済みじゃない
        saveUndoBuffer()
        refreshDisable = True

        table = DataGridViewUserControl1
        index_y = table.SelectedCells.Item(0).RowIndex
        index_x = table.SelectedCells.Item(0).ColumnIndex
        index_y2 = index_y
        index_x2 = index_x

        For index = 1 To (table.SelectedCells.Count - 1)
            If table.SelectedCells.Item(index).RowIndex < index_y Then
                index_y = table.SelectedCells.Item(index).RowIndex
            End If
            If table.SelectedCells.Item(index).ColumnIndex < index_x Then
                index_x = table.SelectedCells.Item(index).ColumnIndex
            End If
            If table.SelectedCells.Item(index).RowIndex > index_y2 Then
                index_y2 = table.SelectedCells.Item(index).RowIndex
            End If
            If table.SelectedCells.Item(index).ColumnIndex > index_x2 Then
                index_x2 = table.SelectedCells.Item(index).ColumnIndex
            End If
        Next

        For index = 0 To (table.SelectedCells.Count - 1)
            index_table_x = table.SelectedCells.Item(index).ColumnIndex
            index_table_y = table.SelectedCells.Item(index).RowIndex

            ' The endpoints are read fresh for each cell's column, so every column interpolates
            ' between its own edge values.
            val_rpm_min = table.Item(index_table_x, index_y).Value
            val_rpm_max = table.Item(index_table_x, index_y2).Value
            ' Cells in the top or bottom row are skipped. In a one-row box every cell is skipped,
            ' so the division below never sees a zero span.
            If (index_table_y = index_y) Then
            ElseIf (index_table_y = index_y2) Then
            Else
                ' With 100 at the top, 200 at the bottom and rows 0 to 4, row 1 gets 100/4*1+100 =
                ' 125.
                val = ((val_rpm_max - val_rpm_min) / (index_y2 - index_y)) * (index_table_y - index_y) + val_rpm_min

                ' When the scaled value rounds to zero, the cell receives Convert.ToInt32(val), an
                ' Integer, instead of the scaled-and-divided quotient.
                If (Convert.ToInt32(val * MAP_POINTADJUST_COMPLEMENT(dataType))) = 0 Then
                    table.SelectedCells.Item(index).Value = Convert.ToInt32(val)
                Else
                    table.SelectedCells.Item(index).Value = Convert.ToInt32(val * MAP_POINTADJUST_COMPLEMENT(dataType)) / MAP_POINTADJUST_COMPLEMENT(dataType)
                End If

                table.SelectedCells.Item(index).Style.BackColor = igtocolorWithArea(table.SelectedCells.Item(index).ColumnIndex, table.SelectedCells.Item(index).RowIndex, tableColor_saturation, dataType)
            End If
        Next
        refreshDisable = False
        cell_color_flag = True

        chartForm_PictureBox5_Refresh()
    End Sub

    ''' <summary>
    ''' Mirrors the vertical fill horizontally. Each selected cell is interpolated between its own
    ''' row's values in the bounding box's leftmost and rightmost columns, and cells in those two
    ''' columns stay unchanged.
    ''' </summary>
    Private Sub ComplementTpsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_y2 As Integer
        Dim index_y As Integer
        Dim index_x2 As Integer
        Dim index_x As Integer
        Dim index As Object
        Dim index_table_x, index_table_y As Integer
        Dim table As DataGridView
        Dim val_rpm_min, val_rpm_max, val As Decimal

        If DataGridViewUserControl1.SelectedCells.Count = 0 Then Exit Sub

        saveFlag = False '値がかわったので保存済みじゃない
        saveUndoBuffer()
        refreshDisable = True

        table = DataGridViewUserControl1
        index_y = table.SelectedCells.Item(0).RowIndex
        index_x = table.SelectedCells.Item(0).ColumnIndex
        index_y2 = index_y
        index_x2 = index_x

        For index = 1 To (table.SelectedCells.Count - 1)
            If table.SelectedCells.Item(index).RowIndex < index_y Then
                index_y = table.SelectedCells.Item(index).RowIndex
            End If
            If table.SelectedCells.Item(index).ColumnIndex < index_x Then
                index_x = table.SelectedCells.Item(index).ColumnIndex
            End If
            If table.SelectedCells.Item(index).RowIndex > index_y2 Then
                index_y2 = table.SelectedCells.Item(index).RowIndex
            End If
            If table.SelectedCells.Item(index).ColumnIndex > index_x2 Then
                index_x2 = table.SelectedCells.Item(index).ColumnIndex
            End If
        Next

        For index = 0 To (table.SelectedCells.Count - 1)
            index_table_x = table.SelectedCells.Item(index).ColumnIndex
            index_table_y = table.SelectedCells.Item(index).RowIndex

            ' Despite the variable names, these are the left and right endpoints of the cell's own
            ' row.
            val_rpm_min = table.Item(index_x, index_table_y).Value
            val_rpm_max = table.Item(index_x2, index_table_y).Value
            ' In a one-column box every cell lands in these empty branches, so the division below
            ' never sees a zero span.
            If (index_table_x = index_x) Then
            ElseIf (index_table_x = index_x2) Then
            Else
                ' With 10 on the left, 30 on the right and columns 0 to 4, column 3 gets 20/4*3+10
                ' = 25.
                val = ((val_rpm_max - val_rpm_min) / (index_x2 - index_x)) * (index_table_x - index_x) + val_rpm_min

                If (Convert.ToInt32(val * MAP_POINTADJUST_COMPLEMENT(dataType))) = 0 Then
                    table.SelectedCells.Item(index).Value = Convert.ToInt32(val)
                Else
                    table.SelectedCells.Item(index).Value = Convert.ToInt32(val * MAP_POINTADJUST_COMPLEMENT(dataType)) / MAP_POINTADJUST_COMPLEMENT(dataType)
                End If

                table.SelectedCells.Item(index).Style.BackColor = igtocolorWithArea(table.SelectedCells.Item(index).ColumnIndex, table.SelectedCells.Item(index).RowIndex, tableColor_saturation, dataType)
            End If
        Next
        refreshDisable = False
        cell_color_flag = True

        chartForm_PictureBox5_Refresh()
    End Sub

    ''' <summary>
    ''' Rounds every selected cell outside idleArea to a whole number and clamps it to the range
    ''' VALUE_MIN to VALUE_MAX for dataType. There is no empty-selection exit, so an undo snapshot
    ''' and the flag updates happen even when nothing is selected.
    ''' </summary>
    Private Sub RoundToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim val, val_min, val_max As Decimal
        Dim index As Object
        Dim table As DataGridView

        val_min = VALUE_MIN(dataType)
        val_max = VALUE_MAX(dataType)

        table = DataGridViewUserControl1

        saveFlag = False '値がかわったので保存済みじゃない
        saveUndoBuffer()
        refreshDisable = True

        For index = 0 To (table.SelectedCells.Count - 1)
            ' Cells for which idleArea returns True are left untouched.
            If idleArea(table.SelectedCells.Item(index).ColumnIndex, table.SelectedCells.Item(index).RowIndex, dataType) = True Then

            Else
                ' CDec throws on a cell value that is not numeric. Cells earlier in the selection
                ' have already been changed when that happens.
                val = CDec(table.SelectedCells.Item(index).Value)
                ' Math.Round on a Decimal rounds ties to even, so 2.5 becomes 2 and 3.5 becomes 4.
                table.SelectedCells.Item(index).Value = Math.Round(val)
                table.SelectedCells.Item(index).Style.BackColor = igtocolorWithArea(table.SelectedCells.Item(index).ColumnIndex, table.SelectedCells.Item(index).RowIndex, tableColor_saturation, dataType)

                ' Clamping comes after rounding, so a bound that is not a whole number is written
                ' exactly as given.
                If table.SelectedCells.Item(index).Value > val_max Then
                    table.SelectedCells.Item(index).Value = val_max
                End If
                If table.SelectedCells.Item(index).Value < val_min Then
                    table.SelectedCells.Item(index).Value = val_min
                End If
                ' The colour is computed again so that it matches the value left after clamping.
                table.SelectedCells.Item(index).Style.BackColor = igtocolorWithArea(table.SelectedCells.Item(index).ColumnIndex, table.SelectedCells.Item(index).RowIndex, tableColor_saturation, dataType)
            End If
        Next
        refreshDisable = False
        cell_color_flag = True

        chartForm_PictureBox5_Refresh()
    End Sub

    ''' <summary>
    ''' On each tick while Form1.commOK is True, maps nowrpm and nowtps to a cell. In monitor mode
    ''' it accumulates a reading there and colours the grid by sample count. Otherwise it highlights
    ''' that cell's row and column only when the cell moved or cell_color_flag is set. When
    ''' disconnected, it restores the plain colours once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim val As Decimal
        Dim index_table_x, index_table_y As Integer
        Dim index_x, index_y As Integer

        If Form1.commOK = True Then
            ' Adding half a step before the integer division rounds to the nearest column. With a
            ' step of 500, a nowrpm of 1300 gives 1550 \ 500 = 3.
            index_table_x = CInt((Form1.nowrpm + SPDRESOLUTION(dataType) / 2) \ SPDRESOLUTION(dataType))
            ' The row is nowtps rounded to the nearest 50, counted down from the last row. A
            ' nowtps of 0 gives row 20, 60 gives 20 - 85\50 = 19, and 1000 gives row 0.
            index_table_y = 20 - (Form1.nowtps + 25) \ 50
            ' Clamps to the grid, which has SPDCOLUM(dataType) columns and rows 0 to 20.
            If index_table_x > SPDCOLUM(dataType) - 1 Then index_table_x = SPDCOLUM(dataType) - 1
            If index_table_x < 0 Then index_table_x = 0
            If index_table_y > 20 Then index_table_y = 20
            If index_table_y < 0 Then index_table_y = 0

            If monitor_flag = True Then
                'RPMのモニタリング 
                If dataType = 1 Then
                    val = Form1.nowECUInjecterOn * 0.5
                ElseIf dataType = 2 Then
                    val = Form1.nowECUIgniter / 10
                    If val >= 90 Then
                        val = 0
                    End If
                ElseIf dataType = 3 Then
                    val = Form1.nowECUDwell / 10
                    If val >= 90 Then
                        val = 0
                    End If
                End If
                ' Clamps the reading into the range that dataType allows before any use.
                If val > VALUE_MAX(dataType) Then
                    val = VALUE_MAX(dataType)
                End If
                If val < VALUE_MIN(dataType) Then
                    val = VALUE_MIN(dataType)
                End If
                ' A sample is added only when it is positive and nowrpm lies strictly within 100
                ' of the column's nominal value, index times step. With a step of 500 and column
                ' 3, that means 1401 to 1599.
                If (val > 0 And Form1.nowrpm < index_table_x * SPDRESOLUTION(dataType) + 100 And Form1.nowrpm > index_table_x * SPDRESOLUTION(dataType) - 100) Then
                    ' monitor_count and monitor_total keep a running count and sum per cell. The
                    ' cell text becomes the mean truncated to one decimal with the count on a
                    ' second line: a total of 25.37 over 2 samples shows "12.6" and "(2)".
                    monitor_count(index_table_x, index_table_y) = monitor_count(index_table_x, index_table_y) + 1
                    monitor_total(index_table_x, index_table_y) = monitor_total(index_table_x, index_table_y) + val
                    DataGridViewUserControl1.Item(index_table_x, index_table_y).Value = (Math.Truncate(monitor_total(index_table_x, index_table_y) / monitor_count(index_table_x, index_table_y) * 10) / 10).ToString("F1") & vbLf & "(" & monitor_count(index_table_x, index_table_y) & ")"
                    DataGridViewUserControl1.SuspendLayout()
                    chartForm_PictureBox5_Refresh()
                End If
                ' The order matters because later writes overwrite earlier ones. The whole grid is
                ' first coloured by sample count, then the current row and column get
                ' statusColor_saturation, and last the current cell gets nowColor_saturation.
                For index_x = 0 To SPDCOLUM(dataType) - 1
                    For index_y = 0 To 20
                        DataGridViewUserControl1.Item(index_x, index_y).Style.BackColor = counttocolor(monitor_count(index_x, index_y), tableColor_saturation)
                    Next
                Next
                For index_x = 0 To SPDCOLUM(dataType) - 1
                    If index_x = index_table_x Then
                        DataGridViewUserControl1.Columns(index_x).HeaderCell.Style.BackColor = RunHeaderColor(dataType)
                    Else
                        DataGridViewUserControl1.Columns(index_x).HeaderCell.Style.BackColor = HeaderColor(dataType)
                    End If
                    DataGridViewUserControl1.Item(index_x, index_table_y).Style.BackColor = counttocolor(monitor_count(index_x, index_table_y), statusColor_saturation)
                Next
                For index_y = 0 To 20
                    If index_y = index_table_y Then
                        DataGridViewUserControl1.Rows(index_y).HeaderCell.Style.BackColor = RunHeaderColor(dataType)
                    Else
                        DataGridViewUserControl1.Rows(index_y).HeaderCell.Style.BackColor = HeaderColor(dataType)
                    End If
                    DataGridViewUserControl1.Item(index_table_x, index_y).Style.BackColor = counttocolor(monitor_count(index_table_x, index_y), statusColor_saturation)
                Next
                DataGridViewUserControl1.Item(index_table_x, index_table_y).Style.BackColor = counttocolor(monitor_count(index_table_x, index_table_y), nowColor_saturation)
                DataGridViewUserControl1.ResumeLayout()
                ' Mono's grid does not repaint on a style change.
                DataGridViewUserControl1.Invalidate()

                'ステータスを表示
                Dim location_x As Integer = DataGridViewUserControl1.Location.X + DataGridViewUserControl1.RowHeadersWidth
                ' label1 and label2 are one-pixel lines placed in form coordinates, starting just
                ' past the grid's row header and column header.
                Dim location_y As Integer = DataGridViewUserControl1.Location.Y + DataGridViewUserControl1.ColumnHeadersHeight
                Dim label_width As Integer = DataGridViewUserControl1.Width - location_x
                Dim rect As Rectangle = DataGridViewUserControl1.GetCellDisplayRectangle(index_table_x, index_table_y, False)
                ' y_rate is the position of nowtps within its 50-wide step, from 0 to 49. The line
                ' sits that fraction of a cell up from the cell's bottom: a nowtps of 60 gives 35,
                ' which is 70% up.
                Dim y_rate As Integer = (Form1.nowtps + 25) Mod 50
                Dim y As Double = (rect.Y + rect.Height) - rect.Height * y_rate / 50
                ' Keeps the horizontal line between the column header and the grid's bottom edge.
                If y < DataGridViewUserControl1.ColumnHeadersHeight Then
                    y = DataGridViewUserControl1.ColumnHeadersHeight
                End If
                If y > DataGridViewUserControl1.Height Then
                    y = DataGridViewUserControl1.Height
                End If
                ' Adding the grid's Location.Y converts the grid-relative y into a position on the
                ' form.
                label1.Location = New System.Drawing.Point(location_x, y + DataGridViewUserControl1.Location.Y)
                label1.Size = New System.Drawing.Size(label_width, 1)
                label1.BackColor = Color.White

                Dim x_rate As Double = ((Form1.nowrpm + SPDRESOLUTION(dataType) / 2) Mod SPDRESOLUTION(dataType))
                Dim x As Double = rect.X + rect.Width * x_rate / SPDRESOLUTION(dataType)
                If x < DataGridViewUserControl1.RowHeadersWidth Then
                    x = DataGridViewUserControl1.RowHeadersWidth
                End If
                If x > DataGridViewUserControl1.Width Then
                    x = DataGridViewUserControl1.Width
                End If
                ' The vertical line runs from below the column header to the bottom of the grid.
                label2.Location = New System.Drawing.Point(x, location_y)
                label2.Size = New System.Drawing.Size(1, DataGridViewUserControl1.Height - location_y)

                ' The vertical line turns white while rpm is within 100 of the column's own rpm,
                ' the same window the readings are accumulated in, black otherwise.
                If Form1.nowrpm < index_table_x * SPDRESOLUTION(dataType) + 100 And Form1.nowrpm > index_table_x * SPDRESOLUTION(dataType) - 100 Then
                    label2.BackColor = Color.White
                Else
                    label2.BackColor = Color.Black
                End If

            Else
                ' r_old and t_old hold the last highlighted cell. The full repaint runs only when
                ' the cell changed or an edit set cell_color_flag.
                If index_table_x <> r_old Or index_table_y <> t_old Or cell_color_flag = True Then
                    DataGridViewUserControl1.SuspendLayout()
                    For index_x = 0 To SPDCOLUM(dataType) - 1
                        For index_y = 0 To 20
                            DataGridViewUserControl1.Item(index_x, index_y).Style.BackColor = igtocolorWithArea(index_x, index_y, tableColor_saturation, dataType)
                        Next
                    Next
                    For index_x = 0 To SPDCOLUM(dataType) - 1
                        If index_x = index_table_x Then
                            DataGridViewUserControl1.Columns(index_x).HeaderCell.Style.BackColor = RunHeaderColor(dataType)
                        Else
                            DataGridViewUserControl1.Columns(index_x).HeaderCell.Style.BackColor = HeaderColor(dataType)
                        End If
                        DataGridViewUserControl1.Item(index_x, index_table_y).Style.BackColor = igtocolorWithArea(index_x, index_table_y, statusColor_saturation, dataType)
                    Next
                    For index_y = 0 To 20
                        If index_y = index_table_y Then
                            DataGridViewUserControl1.Rows(index_y).HeaderCell.Style.BackColor = RunHeaderColor(dataType)
                        Else
                            DataGridViewUserControl1.Rows(index_y).HeaderCell.Style.BackColor = HeaderColor(dataType)
                        End If
                        DataGridViewUserControl1.Item(index_table_x, index_y).Style.BackColor = igtocolorWithArea(index_table_x, index_y, statusColor_saturation, dataType)
                    Next
                    DataGridViewUserControl1.Item(index_table_x, index_table_y).Style.BackColor = igtocolorWithArea(index_table_x, index_table_y, nowColor_saturation, dataType)
                    DataGridViewUserControl1.ResumeLayout()
                    DataGridViewUserControl1.Invalidate()
                    r_old = index_table_x
                    t_old = index_table_y
                End If
            End If
            ' The flag is cleared after each connected tick, so an edit triggers just one repaint.
            cell_color_flag = False
        Else
            ' While disconnected, the flag means the plain colours are already shown. The first
            ' tick repaints and sets it, and later ticks exit at once.
            If cell_color_flag = True Then Exit Sub
            '通信していないときは色を表示しない
            For index_x = 0 To SPDCOLUM(dataType) - 1
                For index_y = 0 To 20
                    DataGridViewUserControl1.Item(index_x, index_y).Style.BackColor = igtocolorWithArea(index_x, index_y, tableColor_saturation, dataType)
                Next
            Next
            For index_x = 0 To SPDCOLUM(dataType) - 1
                DataGridViewUserControl1.Columns(index_x).HeaderCell.Style.BackColor = HeaderColor(dataType)
            Next
            For index_y = 0 To 20
                DataGridViewUserControl1.Rows(index_y).HeaderCell.Style.BackColor = HeaderColor(dataType)
            Next
            DataGridViewUserControl1.Invalidate()
            ' Marks the plain colours as done, so later disconnected ticks exit early until a
            ' connected tick clears the flag.
            cell_color_flag = True
        End If
    End Sub

End Class
